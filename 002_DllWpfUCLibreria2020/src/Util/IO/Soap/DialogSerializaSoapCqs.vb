Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Soap
''' <summary>
''' Lets the user pick a file and saves ObjetoQueSeSerializa to it in SOAP format. ExecuteTrabajo
''' runs SaveShowDialog, which rejects a null object and opens a save-file dialog configured from
''' the base class's title, extension and filter text. It records the result in ResultadoDialogo
''' and, when the user accepts and CanExecute holds, passes the chosen file, Codificacion and the
''' object to SerializaSoap. If either this instance or the serializer lacks data, an exception is
''' thrown with its ToInforme report.
''' </summary>
Public Class DialogSerializaSoapCqs
    Inherits DialogSoapBase

    Public Sub New()
        MyBase.New()
    End Sub
    Public Shared Function CreateNew() As DialogSerializaSoapCqs
        Dim resultado As DialogSerializaSoapCqs = New DialogSerializaSoapCqs()
        Return resultado
    End Function

    ''' <summary>
    ''' Returns the dialog result: True after a successful save, False or Nothing when the user
    ''' cancels, in which case nothing is written.
    ''' </summary>
    Protected Function SaveShowDialog() As Boolean?
        Dim resultadoShowDialog As Boolean? = False
        ' Checked before the dialog opens, so the user is never asked for a file when there is
        ' nothing to save.
        If Me.ObjetoQueSeSerializa Is Nothing Then
            Dim msg As String
            Using unStringWriterMsg As New StringWriter
                unStringWriterMsg.WriteLine("Proceso [SaveShowDialog]")
                unStringWriterMsg.WriteLine("Problema -  El objeto que se serializa tiene un valor Null")
                unStringWriterMsg.Flush()
                msg = unStringWriterMsg.ToString()
            End Using
            Throw New ArgumentNullException(NameOf(ObjetoQueSeSerializa), msg)
        End If
        Using nombreFicheroDialog As New NombreDeFicheroSaveFileDialog2021
            If String.IsNullOrWhiteSpace(Me.DefaultTituloVentanaFileDialog) Then
                nombreFicheroDialog.DefaultTituloVentanaFileDialog = "Escoge un fichero para serializar un objeto (save) en formato soap"
            Else
                nombreFicheroDialog.DefaultTituloVentanaFileDialog = Me.DefaultTituloVentanaFileDialog
            End If
            ' A blank extension setting falls back to ".Soap", just as a blank title falls back to
            ' a save-specific text.
            If String.IsNullOrWhiteSpace(Me.DefaultExtension) Then
                nombreFicheroDialog.DefaultExtension = ".Soap"
            Else
                nombreFicheroDialog.DefaultExtension = Me.DefaultExtension
            End If
            nombreFicheroDialog.FiltroFileDialog = GenerarTextoFiltro()
            resultadoShowDialog = nombreFicheroDialog.ShowDialog()
            ' Stored before serializing, so ResultadoDialogo reflects the user's choice even if
            ' the save then throws.
            Me.ResultadoDialogo = resultadoShowDialog
            If resultadoShowDialog = True Then
                If Me.CanExecute Then
                    Using serializador As New SerializaSoap(nombreFicheroDialog.NombreFicheroFileInfo)
                        serializador.Codificacion = Me.Codificacion
                        serializador.ObjetoQueSeSerializa = Me.ObjetoQueSeSerializa
                        ' The serializer's own CanExecute decides whether the copied settings are
                        ' enough; otherwise its ToInforme text goes into the exception message.
                        If serializador.CanExecute Then
                            serializador.ExecuteTrabajo()
                        Else
                            Dim msg As String
                            Using unStringWriterMsg As New StringWriter
                                unStringWriterMsg.WriteLine("[SerializaSoap] Falta algún dato para realizar la serialización ")
                                unStringWriterMsg.WriteLine(serializador.ToInforme)
                                unStringWriterMsg.Flush()
                                msg = unStringWriterMsg.ToString()
                            End Using
                            Throw New Exception(msg)
                        End If
                    End Using
                Else
                    Dim msg As String
                    Using unStringWriterMsg As New StringWriter
                        unStringWriterMsg.WriteLine("[nombreFicheroDialog] Falta algún dato para realizar la serialización ")
                        unStringWriterMsg.WriteLine(nombreFicheroDialog.ToInforme)
                        unStringWriterMsg.Flush()
                        msg = unStringWriterMsg.ToString()
                    End Using
                    Throw New Exception(msg)
                End If

            End If
        End Using
        Return resultadoShowDialog
    End Function
    Public Overrides Sub ExecuteTrabajo()
        SaveShowDialog()
    End Sub
    ''' <summary>
    ''' Nothing of its own to release; forwards True to the base only while not yet disposed.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace
