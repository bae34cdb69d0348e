' Serializes any object to indented XML text in memory and then writes that text to the file named
' by the inherited file-name base, exposing the work as a command. A caller sets
' ObjetoQueSeSerializa and optionally Codificacion, may check CanExecute, then calls
' ExecuteTrabajo, which runs Save. Save builds the XML through the shared
' ExecuteCreacionCadenaXml, keeps it in CadenaXml, hands it to FileSaveTxtCqs2021 for the disk
' write, and finally raises TareaFinalizada. Serialization failures are rethrown with a long
' diagnostic message built by AuxMontarTextoExcepcion, and the original exception is kept as the
' inner exception.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Namespace Util.IO.Xml
    Public Class FileSerializaXmlCqs2021
        Inherits NomFic.NombreDeFichero2020
        Implements ICommandSencilla

#Region "métodos de Evento Notificador de que he acaba una tarea"
        ''' <summary>
        ''' Raised only after the XML has been written to disk without an exception, so listeners
        ''' can treat it as a success signal.
        ''' </summary>
        Public Event TareaFinalizada As EventHandler(Of EventArgs)

        Protected Sub OnTareaFinalizada(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TareaFinalizada(sender, e)
        End Sub
        Protected Sub OnTareaFinalizada()
            RaiseEvent TareaFinalizada(Me, New EventArgs())
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Defaults to UTF-8. It is used both for the XML declaration and bytes and for the text
        ''' file written to disk.
        ''' </summary>
        Property Codificacion As System.Text.Encoding = System.Text.UTF8Encoding.UTF8
        Property ObjetoQueSeSerializa As Object = Nothing
        ''' <summary>
        ''' Holds the text of the last serialization. It is set before the disk write, so it keeps
        ''' the XML even when that write throws.
        ''' </summary>
        Private campoCadenaXml As String
        ReadOnly Property CadenaXml As String
            Get
                Return campoCadenaXml
            End Get
        End Property
#End Region

#Region "Constructores"
        Protected Sub New()
        End Sub
        ''' <summary>
        ''' Uses the protected parameterless constructor, so no file name is passed here. CanExecute
        ''' stays False until NombreFicheroFileInfo is not Nothing.
        ''' </summary>
        Public Shared Function CreateNew() As FileSerializaXmlCqs2021
            Return (New FileSerializaXmlCqs2021())
        End Function
        Public Sub New(paramNombreFicheroFileInfo As FileInfo)
            MyBase.New(paramNombreFicheroFileInfo)
        End Sub
        Public Sub New(paramObjNombreFichero As NomFic.NombreDeFichero2020)
            MyBase.New(paramObjNombreFichero)
        End Sub

#End Region

#Region "Méthodos útiles"
        Private Sub Save()

            Try
                ' If Codificacion has been set to Nothing, serialization falls back to UTF-8, but
                ' the file writer below still receives the Nothing value.
                campoCadenaXml = ExecuteCreacionCadenaXml(ObjetoQueSeSerializa, If(Codificacion, System.Text.Encoding.UTF8))

                'Paso el texto en memoria (variable) al disco 
                Using ElFile As New FileSaveTxtCqs2021(NombreFicheroFileInfo)
                    ElFile.Codificacion = Codificacion
                    ElFile.TextoQueSeGrabaEnDisco = campoCadenaXml
                    ElFile.ExecuteTrabajo()
                End Using

                ' Not reached when serialization or the write throws, because the exception is
                ' rethrown unchanged by the Catch below.
                OnTareaFinalizada()
            Catch ex As Exception
                Throw
            End Try


        End Sub

#End Region


#Region "Métodos de Shared"
        Private Shared Function ExecuteCreacionCadenaXml(paramObjetoQueSeSerializa As Object) As String
            Return ExecuteCreacionCadenaXml(paramObjetoQueSeSerializa, System.Text.Encoding.UTF8)
        End Function
        Private Shared Function ExecuteCreacionCadenaXml(paramObjetoQueSeSerializa As Object, paramCodificacion As System.Text.Encoding) As String
            ' The null check runs before the Try, so a Nothing object gives a plain
            ' ArgumentNullException and is not wrapped by the handlers below.
            AuxArgumentNullException(paramObjetoQueSeSerializa)
            Try
                Dim Resultado As String
                Using ElmemorySteam As New MemoryStream
                    ' The serializer is built from the runtime type of the object, not a declared
                    ' type, so derived classes serialize with their own members.
                    Dim Serializer As New System.Xml.Serialization.XmlSerializer(paramObjetoQueSeSerializa.GetType)
                    ' The XmlWriter must be disposed before reading back, because disposal flushes
                    ' its buffered output into the MemoryStream. XmlWriterSettings leaves
                    ' CloseOutput False, so the stream stays open for the read.
                    Using ElXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ElmemorySteam, New System.Xml.XmlWriterSettings With {.Encoding = paramCodificacion, .Indent = True})
                        Serializer.Serialize(ElXmlWriter, paramObjetoQueSeSerializa)
                    End Using
                    ' After writing, the position sits at the end of the stream. Without
                    ' rewinding, ReadToEnd would return an empty string.
                    ElmemorySteam.Seek(0, SeekOrigin.Begin)

                    ' Reads with the same encoding used to write, so the bytes decode back to the
                    ' same text the XmlWriter produced.
                    Using ElReader As New StreamReader(ElmemorySteam, paramCodificacion)
                        Resultado = ElReader.ReadToEnd
                    End Using

                End Using
                Return Resultado
            Catch ex As System.Runtime.Serialization.SerializationException
                Dim CadenaA As String
                Using VarStringwriter As New StringWriter()
                    VarStringwriter.WriteLine("")
                    VarStringwriter.WriteLine("System.Runtime.Serialization.SerializationException")
                    VarStringwriter.WriteLine("Falla el proceso de Serialización.")
                    VarStringwriter.Flush()
                    CadenaA = VarStringwriter.ToString
                End Using
                Dim CadenaB As String = AuxMontarTextoExcepcion(paramObjetoQueSeSerializa, ex, CadenaA)
                ' Rewraps the failure with a readable description of the object type and the
                ' original message, keeping the source exception as InnerException.
                Throw New SerializationException(CadenaB, ex)

            Catch ex As Exception
                Dim CadenaA As String
                Using VarStringwriter As New StringWriter()
                    VarStringwriter.WriteLine("")
                    VarStringwriter.WriteLine("system.Exception")
                    VarStringwriter.WriteLine("Error no previsto")
                    VarStringwriter.WriteLine("Falla el proceso de serialización Xml de un objeto en un fichero del disco.")
                    VarStringwriter.Flush()
                    CadenaA = VarStringwriter.ToString
                End Using
                Dim CadenaB As String = AuxMontarTextoExcepcion(paramObjetoQueSeSerializa, ex, CadenaA)
                ' Every other failure is rethrown as a general Exception with the same kind of
                ' report, so callers cannot catch the original type directly, only inspect
                ' InnerException.
                Throw New System.Exception(CadenaB, ex)
            End Try
        End Function
        Private Shared Sub ExecuteSaveCadenaXml(paramNombreFicheroFileInfo As FileInfo, paramCadenaXml As String, paramCodificacion As System.Text.Encoding)
            'Guardo el string en disco
            Try
                Using ElFile As New FileSaveTxtCqs2021(paramNombreFicheroFileInfo)
                    ElFile.Codificacion = paramCodificacion
                    ElFile.TextoQueSeGrabaEnDisco = paramCadenaXml
                    ElFile.ExecuteTrabajo()
                End Using
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Private Shared Sub AuxArgumentNullException(paramObjetoQueSeSerializa As Object)
            If paramObjetoQueSeSerializa Is Nothing Then
                Dim CadenaB As String = AuxMontarTextoExcepcion(Nothing, Nothing, Nothing)
                ' AuxMontarTextoExcepcion is called with every argument Nothing, so the message
                ' says the object is null and has no system-error block.
                Throw New ArgumentNullException(NameOf(paramObjetoQueSeSerializa), CadenaB)
            End If
        End Sub

        ''' <summary>
        ''' Builds a multi-line report from the module and type found by reflection on this method,
        ''' the fixed word "Save", the object's type, an optional extra text and the exception's
        ''' type and message. Any argument may be Nothing, and its section is then skipped or
        ''' replaced by the null notice.
        ''' </summary>
        Private Shared Function AuxMontarTextoExcepcion(paramObjetoQueSeSerializa As Object, paramExcepcion As Exception, paramMensajeAuxiliar As String) As String
            Dim ElTextoResultado As String = String.Empty
            Using VarStringwriter As New StringWriter()
                VarStringwriter.Write("ERROR EN:")
                VarStringwriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                VarStringwriter.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                VarStringwriter.Write(">{0}", "Save")
                VarStringwriter.WriteLine(".")
                VarStringwriter.WriteLine("Problema detectado: ")
                VarStringwriter.WriteLine("Falla el proceso de Serialización (Xml).")
                VarStringwriter.WriteLine("Valores de las variables importantes:")
                If paramObjetoQueSeSerializa Is Nothing Then
                    VarStringwriter.WriteLine("El [objeto] que se va a serializar tiene un valor Null.")
                Else
                    VarStringwriter.WriteLine(
                    "Objeto [Type]     : [{0}] ",
                    paramObjetoQueSeSerializa.GetType()
                    )
                End If
                If String.IsNullOrWhiteSpace(paramMensajeAuxiliar) Then
                Else
                    VarStringwriter.WriteLine(paramMensajeAuxiliar)
                End If
                If paramExcepcion IsNot Nothing Then
                    VarStringwriter.WriteLine("++++")
                    VarStringwriter.WriteLine("Mensaje de error del sistema:")
                    VarStringwriter.WriteLine("GetType: [{0}]", paramExcepcion.GetType().ToString())
                    VarStringwriter.WriteLine("Message: [{0}]", paramExcepcion.Message)
                End If
                VarStringwriter.WriteLine("++++")
                VarStringwriter.WriteLine("La operación de serialización Xml no puede realizarse ")
                VarStringwriter.WriteLine(" /Eof")
                VarStringwriter.Flush()
                ElTextoResultado = VarStringwriter.ToString()
            End Using
            Return ElTextoResultado
        End Function

#End Region


#Region "Método de ICommand"
        Public Event CanExecuteChanged As EventHandler
        ''' <summary>
        ''' Starts True, so a first call that returns False counts as a change and raises
        ''' CanExecuteChanged.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Returns True only when the file name, the object and the encoding are all set. It raises
        ''' CanExecuteChanged only when the result differs from the previous call. For example,
        ''' calls returning False, False, then True raise the event on the first and third calls
        ''' only.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
            Dim SeEjecuta As Boolean = False

            If Me.NombreFicheroFileInfo IsNot Nothing AndAlso
                ObjetoQueSeSerializa IsNot Nothing AndAlso
                Codificacion IsNot Nothing Then

                SeEjecuta = True
            Else
                SeEjecuta = False
            End If
            If Not Object.Equals(campoCanExecuteAnterior, SeEjecuta) Then
                campoCanExecuteAnterior = SeEjecuta
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return SeEjecuta
        End Function

        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            Save()
        End Sub
#End Region

#Region "IDisposable Support"
        ''' <summary>
        ''' Acts only once, guarded by IsDisposed. When called from Dispose, it drops the references
        ''' to the encoding and the object before letting the base class finish.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.IsDisposed Then
                If paramQuienMeLLama Then
                    ' libera otros objetos gestionados
                    If Codificacion IsNot Nothing Then
                        Codificacion = Nothing
                    End If
                    If ObjetoQueSeSerializa IsNot Nothing Then
                        ObjetoQueSeSerializa = Nothing
                    End If
                End If
                MyBase.Dispose(True)
            End If
        End Sub

#End Region

    End Class
End Namespace
