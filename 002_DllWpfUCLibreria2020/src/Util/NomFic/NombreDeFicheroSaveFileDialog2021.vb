' Shows a standard save-file dialog configured from the inherited settings and, when the user
' confirms, writes the chosen path into the inherited file name. Blank title and default extension
' fall back to fixed texts, the filter comes from the base class and an existing name preselects
' the dialog. Any failure is rethrown as a plain Exception carrying the method location, the file
' name, the default extension and the filter in use.
Option Strict On

Namespace Util.NomFic

    Public Class NombreDeFicheroSaveFileDialog2021
        Inherits NombreDeFicheroFileDialogBASE2021

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Visualizar el diálogo en pantalla
        ''' </summary>
        Public Function ShowDialog() As Nullable(Of Boolean)

            Try
                Dim dialog As New Microsoft.Win32.SaveFileDialog

                If String.IsNullOrWhiteSpace(
                                    Me.DefaultTituloVentanaFileDialog) Then
                    dialog.Title = "Guardar [Save] un documento"
                Else
                    dialog.Title = Me.DefaultTituloVentanaFileDialog
                End If


                ' With a blank DefaultExtension the dialog gets ".Txt", the extension it can
                ' append to a name typed without one.
                If String.IsNullOrWhiteSpace(
                                            Me.DefaultExtension) Then
                    dialog.DefaultExt = ".Txt"
                Else
                    dialog.DefaultExt = Me.DefaultExtension
                End If
                dialog.Filter = MyBase.GenerarTextoFiltro

                If Not Me.IsEmpty Then
                    dialog.FileName = Me.NombreCompletoFicheroString
                End If

                Dim result As Boolean? = dialog.ShowDialog()

                ' Only True stores the path; False from a cancel, or Nothing, leaves the previous
                ' name untouched.
                If result = True Then
                    Me.NombreCompletoFicheroString = dialog.FileName
                End If

                Return result

            Catch ex As Exception

                Dim msgError As String
                Using sw As New System.IO.StringWriter
                    sw.Write("ERROR EN:")
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    sw.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine(".")

                    sw.WriteLine($"MENSAJE DEL CONTROL: ")
                    sw.WriteLine("Falla el proceso de obtener un nombre de fichero usando un dialogo [SaveFileDialog]  ")
                    sw.WriteLine("Nombre de fichero : [{0}] ", Me.NombreCompletoFicheroString)
                    sw.WriteLine("Default Extension : [{0}] ", Me.DefaultExtension)
                    ' Default extension and filter are reported as well, since both are handed to
                    ' the dialog before it is shown.
                    sw.WriteLine("Filtro            : [{0}] ", Me.FiltroFileDialog)

                    sw.WriteLine($"Mensaje de error del sistema:")

                    sw.WriteLine("GetType: [{0}]", ex.GetType.ToString)
                    sw.WriteLine("Message: [{0}]", ex.Message)
                    sw.WriteLine("/Eof")
                    sw.Flush()
                    msgError = sw.ToString()

                End Using

                Throw New System.Exception(msgError, ex)

            End Try


        End Function

        ''' <summary>
        ''' An already disposed instance returns at once; otherwise the base is called with True
        ''' regardless of the value passed in.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Me.IsDisposed Then Return

            If Not Me.IsDisposed Then

                MyBase.Dispose(paramQuienMeLLama:=True)

            End If

        End Sub

    End Class

End Namespace
