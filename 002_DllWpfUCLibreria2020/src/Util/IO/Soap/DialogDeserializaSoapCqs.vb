Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Soap
''' <summary>
''' Lets the user pick a SOAP file and loads an object from it into the instance. ExecuteTrabajo
''' runs OpenShowDialog, which needs ObjetoQueSeDeserializa set beforehand and shows an open-file
''' dialog built from the base class's title, extension and filter. It stores the dialog result in
''' ResultadoDialogo and, when the user accepts, hands the chosen file, the current object and
''' Codificacion to DeserializaSoap, then keeps the object that comes back. Missing data on either
''' side raises an exception carrying that object's ToInforme text.
''' </summary>
Public Class DialogDeserializaSoapCqs
    Inherits DialogSoapBase

    ''' <summary>
    ''' Reads and writes the base class's ObjetoQueSeSerializa, so both names always refer to the
    ''' same object.
    ''' </summary>
    Public Property ObjetoQueSeDeserializa As Object
        Get
            Return Me.ObjetoQueSeSerializa
        End Get
        Set(value As Object)
            Me.ObjetoQueSeSerializa = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
    Public Shared Function CreateNew() As DialogDeserializaSoapCqs
        Dim resultado As DialogDeserializaSoapCqs = New DialogDeserializaSoapCqs()
        Return resultado
    End Function

    Protected Function OpenShowDialog() As Boolean?
        Dim resultadoShowDialog As Boolean? = False

        ' A null object is rejected before any dialog opens, because its type is needed to
        ' deserialize.
        If Me.ObjetoQueSeDeserializa Is Nothing Then
            Dim msg As String
            Using unStringWriterMsg As New StringWriter
                unStringWriterMsg.WriteLine("Proceso [OpenShowDialog]")
                unStringWriterMsg.WriteLine("Problema -  El objeto que se serializa tiene un valor Null")
                unStringWriterMsg.WriteLine("Problema -  Necesito conocer el TYPE del objeto que se deserializa")
                unStringWriterMsg.Flush()
                msg = unStringWriterMsg.ToString()
            End Using
            Throw New ArgumentNullException(NameOf(ObjetoQueSeDeserializa), msg)
        End If

        Using nombreFicheroDialog As New NombreDeFicheroOpenFileDialog2021
            ' Empty or blank settings fall back to a load-specific title and the ".Soap"
            ' extension.
            If String.IsNullOrWhiteSpace(Me.DefaultTituloVentanaFileDialog) Then
                nombreFicheroDialog.DefaultTituloVentanaFileDialog = "Escoge un fichero para deserializar un objeto (load) en formato soap"
            Else
                nombreFicheroDialog.DefaultTituloVentanaFileDialog = Me.DefaultTituloVentanaFileDialog
            End If
            If String.IsNullOrWhiteSpace(Me.DefaultExtension) Then
                nombreFicheroDialog.DefaultExtension = ".Soap"
            Else
                nombreFicheroDialog.DefaultExtension = Me.DefaultExtension
            End If
            nombreFicheroDialog.FiltroFileDialog = GenerarTextoFiltro()
            resultadoShowDialog = nombreFicheroDialog.ShowDialog()

            ' The dialog result is stored before any work, so it is available even when a later
            ' step throws; cancelling returns False or Nothing without raising.
            Me.ResultadoDialogo = resultadoShowDialog
            If resultadoShowDialog = True Then
                ' This check runs only after the user accepted a file, so incomplete settings
                ' still show the dialog first.
                If Me.CanExecute Then
                    Using deserializador As New DeserializaSoap(nombreFicheroDialog.NombreFicheroFileInfo)
                        deserializador.ObjetoQueSeDeserializa = Me.ObjetoQueSeDeserializa
                        deserializador.Codificacion = Me.Codificacion
                        If deserializador.CanExecute Then
                            deserializador.ExecuteTrabajo()
                            ' The deserialized object replaces the one that only supplied the
                            ' type.
                            Me.ObjetoQueSeDeserializa = deserializador.ObjetoQueSeDeserializa
                        Else
                            Dim msg As String
                            Using unStringWriterMsg As New StringWriter
                                unStringWriterMsg.WriteLine("[DeserializaSoap] Falta algún dato para realizar la deserialización ")
                                unStringWriterMsg.WriteLine(deserializador.ToInforme)
                                unStringWriterMsg.Flush()
                                msg = unStringWriterMsg.ToString()
                            End Using
                            Throw New Exception(msg)
                        End If
                    End Using
                Else
                    Dim msg As String
                    Using unStringWriterMsg As New StringWriter
                        unStringWriterMsg.WriteLine("[NombreDeFicheroOpenFileDialog2021] Falta algún dato para realizar la deserialización ")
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
    ''' <summary>
    ''' The Boolean? result is discarded here; callers read ResultadoDialogo instead.
    ''' </summary>
    Public Overrides Sub ExecuteTrabajo()
        OpenShowDialog()
    End Sub
    ''' <summary>
    ''' No own resources; the base is disposed with True whatever the argument, and only on the
    ''' first call.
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
