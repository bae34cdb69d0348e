' Shows a standard open-file dialog configured from the inherited settings and stores the chosen
' path back into the inherited file name. Title and default extension fall back to fixed texts
' when blank, the filter comes from the base class, and any current name preselects the dialog.
' Failures are rethrown as a plain Exception whose message records where it happened and the file
' name in use.
Option Strict On

Namespace Util.NomFic

    Public Class NombreDeFicheroOpenFileDialog2021
        Inherits NombreDeFicheroFileDialogBASE2021

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Visualizar el diálogo en pantalla
        ''' </summary>
        Public Function ShowDialog() As Nullable(Of Boolean)
            Try
                Dim dialog As New Microsoft.Win32.OpenFileDialog

                If String.IsNullOrWhiteSpace(
                                            Me.DefaultTituloVentanaFileDialog) Then
                    dialog.Title = "Leer [Open] un documento."
                Else
                    dialog.Title = Me.DefaultTituloVentanaFileDialog
                End If


                If String.IsNullOrWhiteSpace(Me.DefaultExtension) Then
                    dialog.DefaultExt = ".Txt"
                Else
                    dialog.DefaultExt = Me.DefaultExtension
                End If
                dialog.Filter = MyBase.GenerarTextoFiltro

                ' An empty instance leaves FileName unset, so the dialog opens without a
                ' preselected file.
                If Not Me.IsEmpty Then
                    dialog.FileName = Me.NombreCompletoFicheroString
                End If

                Dim result As Boolean? = dialog.ShowDialog()

                ' The nullable comparison is true only when the dialog is accepted; cancel gives
                ' False and Nothing compares as Nothing, so in both cases the stored name stays as
                ' it was.
                If result = True Then
                    Me.NombreCompletoFicheroString = dialog.FileName
                End If

                Return result

            Catch ex As Exception

                Using sw As New System.IO.StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine(".")
                    sw.WriteLine($"MENSAJE DEL CONTROL: ")

                    sw.WriteLine("Falla el proceso de obtener un nombre de fichero usando un dialogo [OpenFileDialog] ")
                    sw.WriteLine("Nombre de fichero : [{0}] ", Me.NombreCompletoFicheroString)

                    sw.WriteLine($"Mensaje de error del sistema:")

                    sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    sw.WriteLine("Message: [{0}]", ex.Message)
                    sw.WriteLine("/Eof")
                    Throw New Exception(sw.ToString, ex)

                End Using

            End Try


        End Function


#Region "IDisposable Support"

        ''' <summary>
        ''' Returns at once when already disposed; otherwise the base always receives True, whatever
        ''' value arrived.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.IsDisposed Then Return

            If Not Me.IsDisposed Then

                MyBase.Dispose(paramQuienMeLLama:=True)

            End If


        End Sub
#End Region

    End Class

End Namespace
