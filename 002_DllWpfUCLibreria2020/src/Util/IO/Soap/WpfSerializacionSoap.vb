Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap

Namespace Util.IO.Soap

    ''' <summary>
    ''' Obsolete makes the compiler warn at every use of this class and names the replacements. The
    ''' class wraps the WPF Open and Save file dialogs around a SoapFormatter. Each dialog method
    ''' reports its outcome in two ways: through the HaHabidoErrores and TextoDelError properties,
    ''' and by rethrowing a wrapped exception when something fails.
    ''' </summary>
    <Obsolete("Usar [SerializaSoap] o bien [DeserializaSoap]")>
    Friend Class WpfSerializacionSoap : Implements IDisposable

        'Declarar un campo que soporte el almacenamiento de una propiedad
        Private campoObjetoQueSeSerializa As Object = Nothing

        '--- PROPIEDADES PUBLICAS
        Public ReadOnly Property NombreFicheroSaveFileDialog As String = String.Empty
        ''' <summary>
        ''' Both public constructor paths seed this with the same object given for serialization.
        ''' OpenFileDialog clears it to Nothing before showing the dialog, so after a cancel or a
        ''' failure it reads Nothing rather than an earlier value.
        ''' </summary>
        Public ReadOnly Property ObjetoQueSeDeserializa As Object = Nothing
        Public ReadOnly Property NombreFicheroOpenFileDialog As String = String.Empty
        ''' <summary>
        ''' This is True both on a user cancel, which raises no exception, and on any caught
        ''' failure. Callers therefore have to check it even when no exception reached them.
        ''' </summary>
        Public ReadOnly Property HaHabidoErrores As Boolean = False
        ''' <summary>
        ''' It holds either a short cancel or null message, or the multi-line report built in a
        ''' Catch block. The same report text is also the Message of the exception that is rethrown.
        ''' </summary>
        Public ReadOnly Property TextoDelError As String = String.Empty

        ''' <summary>
        ''' Both dialogs read this. When it is not blank or whitespace, it replaces their default
        ''' title, prefixed with " [soap] ".
        ''' </summary>
        Private campoTituloVentanaFileDialog As String

        ''' <summary>
        ''' The getter is Private, so outside code can assign the object but never read it back.
        ''' Only SaveFileDialog and Dispose read it.
        ''' </summary>
        Public Property ObjetoQueSeSerializa As Object
            Private Get
                Return campoObjetoQueSeSerializa
            End Get
            Set(value As Object)
                campoObjetoQueSeSerializa = value
            End Set
        End Property

        'Cambia el titulo de la ventana [SaveFileDialog] sin el prefijo de soap para que sea corto
        Public WriteOnly Property TituloVentanaFileDialog As String
            Set(value As String)
                campoTituloVentanaFileDialog = value
            End Set
        End Property

        '--- CONSTRUCTORES (3)
        '1. Contructor predeterminado se debe llamar desde fuera pasando la variable como parametro en [Create]
        Protected Sub New()
            'No hace nada
        End Sub

        '2. Solo crear como [Objeto] asignando a la propiedad [ObjetoQueSeSerializa]
        'EN formato Soap
        Public Shared Function Create(ByVal paramObjetoQueSeSerializaEnDisco As Object) As WpfSerializacionSoap
            ' This calls the Protected parameterless constructor. The initializer can set the
            ' _ObjetoQueSeDeserializa backing field directly because it runs inside the class,
            ' leaving the instance in the same state as the one-argument constructor.
            Return New WpfSerializacionSoap With {
                .ObjetoQueSeSerializa = paramObjetoQueSeSerializaEnDisco,
                ._ObjetoQueSeDeserializa = paramObjetoQueSeSerializaEnDisco
            }
        End Function

        '3. Asignando la variable [Object] para guardar en disco
        'EN formato Soap
        Public Sub New(ByVal paramObjetoQueSeSerializaEnDisco As Object)
            ' This is Object's constructor, not the Protected New() of this class.
            MyBase.New()
            Me.ObjetoQueSeSerializa = paramObjetoQueSeSerializaEnDisco
            Me._ObjetoQueSeDeserializa = paramObjetoQueSeSerializaEnDisco
        End Sub

        '--- PROPIEDADES [GET]
        'Muestra un dialogo para abrir un archivo Soap en Disco
        Public Sub OpenFileDialog()
            '- Variable de excepciones
            Dim GestionExc As Exception = Nothing

            ' The name and error state are reset first, so any error text written below belongs to
            ' this call. The placeholder name appears in error messages when a failure occurs
            ' before a file was chosen.
            Me._NombreFicheroOpenFileDialog = "[SoapOpenFileDialog] Nombre sin asignar "
            Me._HaHabidoErrores = False
            Me._TextoDelError = String.Empty
            Me._ObjetoQueSeDeserializa = Nothing

            Try
                '- Objetos a usar
                Dim MiOpenFileDialog As New Microsoft.Win32.OpenFileDialog With {
                    .Title = "Leer [Load] un Objeto en formato Soap",
                    .DefaultExt = ".soap",
                    .Filter = "Soap documentos|*.soap|Xml documentos|*.xml|All Files|*.*"
                }
                ' The custom title overrides the default title set just above.
                If Not String.IsNullOrWhiteSpace(Me.campoTituloVentanaFileDialog) Then MiOpenFileDialog.Title = " [soap] " & Me.campoTituloVentanaFileDialog

                ' ShowDialog returns a Nullable Boolean. A Nothing result compares to Nothing,
                ' which If treats as False, so it takes the cancel branch like False does.
                If MiOpenFileDialog.ShowDialog() = True Then
                    ' The name is stored before the file is opened so the error reports below can
                    ' include it.
                    Me._NombreFicheroOpenFileDialog = MiOpenFileDialog.FileName
                    ' Using closes the stream even when Deserialize throws, before the Catch
                    ' blocks run.
                    Using fs As New FileStream(MiOpenFileDialog.FileName, FileMode.Open, FileAccess.Read)
                        ' The formatter consults the assigned Binder to turn type names read from
                        ' the file into types while deserializing.
                        Dim sf As New SoapFormatter With {.Binder = New SoapTiposPermitidosBinder}
                        Me._ObjetoQueSeDeserializa = sf.Deserialize(fs)
                    End Using
                Else
                    ' A cancel is recorded as an error but throws nothing, and
                    ' ObjetoQueSeDeserializa stays Nothing.
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = "[SoapOpenFileDialog] Proceso cancelado por el usuario"
                End If

            Catch exFN As FileNotFoundException
                ' The catches run from most specific to least. An exception thrown inside one
                ' Catch is not caught by the later sibling Catch blocks, so each rethrow leaves
                ' the method.
                GestionExc = exFN
                Using swError As New StringWriter
                    swError.Write("ERROR EN:")
                    ' GetCurrentMethod runs inside this method, so the header reads like "ERROR
                    ' EN:>module file name>WpfSerializacionSoap>OpenFileDialog.".
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    swError.WriteLine(".")
                    swError.WriteLine("MENSAJE DEL CONTROL: ")
                    swError.WriteLine("El archivo no existe en el disco, no se puede abrir ")
                    swError.WriteLine("Nombre de fichero : [{0}] ", Me._NombreFicheroOpenFileDialog)
                    swError.WriteLine("MENSAJE DEL SISTEMA: ")
                    swError.WriteLine(GestionExc.Message)
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = swError.ToString
                    ' The exception is rethrown as the same type, with the original kept as
                    ' InnerException, so callers that catch FileNotFoundException still match.
                    Throw New FileNotFoundException(swError.ToString, GestionExc)
                End Using

            Catch exSe As System.Runtime.Serialization.SerializationException
                GestionExc = exSe
                Using swError As New StringWriter
                    swError.Write("ERROR EN:")
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    swError.WriteLine(".")
                    swError.WriteLine("MENSAJE DEL CONTROL: ")
                    swError.WriteLine("Falla el proceso de deserialización ")
                    swError.WriteLine("Nombre de fichero : [{0}] ", Me._NombreFicheroOpenFileDialog)
                    swError.WriteLine("MENSAJE DEL SISTEMA: ")
                    swError.WriteLine(GestionExc.Message)
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = swError.ToString
                    ' This keeps the SerializationException type so callers can tell format errors
                    ' apart from I/O errors.
                    Throw New System.Runtime.Serialization.SerializationException(swError.ToString, GestionExc)
                End Using

            Catch ex As Exception
                GestionExc = ex
                Using swError As New StringWriter
                    swError.Write("ERROR EN:")
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    swError.WriteLine(".")
                    swError.WriteLine("MENSAJE DEL CONTROL: ")
                    swError.WriteLine("Falla el proceso de LEER [Load] el contenido de  un fichero de texto que contiene un objeto formateado Soap en disco usando un [OpenFileDialog] ")
                    swError.WriteLine("Nombre de fichero : [{0}] ", Me._NombreFicheroOpenFileDialog)
                    swError.WriteLine("MENSAJE DEL SISTEMA: ")
                    swError.WriteLine(GestionExc.Message)
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = swError.ToString
                    ' Every other failure becomes a plain Exception. Its original type survives
                    ' only as InnerException.
                    Throw New Exception(swError.ToString, GestionExc)
                End Using

            End Try
        End Sub

        ''' <summary>
        ''' This mirrors OpenFileDialog but writes ObjetoQueSeSerializa to the chosen file with
        ''' FileMode.Create.
        ''' </summary>
        Public Sub SaveFileDialog()
            ' The null check comes before the state reset. The error set here therefore survives,
            ' and the previous file name is left unchanged.
            If Me.ObjetoQueSeSerializa Is Nothing Then
                Me._HaHabidoErrores = True
                Me._TextoDelError = "[SoapSaveFileDialog] Objeto a serializar con valor [Null] "
                Exit Sub
            End If

            Me._NombreFicheroSaveFileDialog = "[SoapSaveFileDialog] Nombre sin asignar"
            Me._HaHabidoErrores = False
            Me._TextoDelError = String.Empty

            ' The stream is declared outside Try so the Finally block can close it. Here this
            ' replaces the Using block that the load path relies on.
            Dim fs As FileStream = Nothing

            Try
                '- Objetos a usar
                Dim MiSaveFileDialog As New Microsoft.Win32.SaveFileDialog With {
                    .Title = "Guardar [Save] un Objeto en formato Soap",
                    .DefaultExt = ".soap",
                    .Filter = "Soap documentos|*.soap|Xml documentos|*.xml|All Files|*.*"
                }
                If Not String.IsNullOrWhiteSpace(Me.campoTituloVentanaFileDialog) Then MiSaveFileDialog.Title = " [soap] " & Me.campoTituloVentanaFileDialog
                If MiSaveFileDialog.ShowDialog() = True Then
                    Me._NombreFicheroSaveFileDialog = MiSaveFileDialog.FileName
                    ' FileMode.Create truncates an existing file of that name. If serialization
                    ' then fails, a partial or empty file remains.
                    fs = New FileStream(MiSaveFileDialog.FileName, FileMode.Create)
                    Dim sf As New SoapFormatter
                    sf.Serialize(fs, Me.ObjetoQueSeSerializa)
                Else
                    ' As in the load path, a cancel sets the error flag without throwing.
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = "[SoapSaveFileDialog] proceso cancelado por el usuario"
                End If

            Catch exSe As System.Runtime.Serialization.SerializationException
                Using swError As New StringWriter
                    swError.Write("ERROR EN:")
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    swError.WriteLine(".")
                    swError.WriteLine("MENSAJE DEL CONTROL: ")
                    swError.WriteLine("Falla el proceso de serialización Soap")
                    swError.WriteLine("Nombre de fichero : [{0}] ", Me._NombreFicheroSaveFileDialog)
                    swError.WriteLine("MENSAJE DEL SISTEMA: ")
                    swError.WriteLine(exSe.Message)
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = swError.ToString
                End Using
                ' The throw comes after the Using block has disposed the writer. The message is
                ' taken from _TextoDelError, which holds the same text.
                Throw New System.Runtime.Serialization.SerializationException(Me._TextoDelError, exSe)

            Catch ex As Exception
                Using swError As New StringWriter
                    swError.Write("ERROR EN:")
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                    swError.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    swError.WriteLine(".")
                    swError.WriteLine("MENSAJE DEL CONTROL: ")
                    swError.WriteLine("Falla el proceso de GUARDAR [Save] el contenido de un objeto en formato Soap en disco usando un [OpenFileDialog] ")
                    swError.WriteLine("Nombre de fichero : [{0}] ", Me._NombreFicheroSaveFileDialog)
                    swError.WriteLine("MENSAJE DEL SISTEMA: ")
                    swError.WriteLine(ex.Message)
                    swError.WriteLine("/Eof")
                    swError.Flush()
                    Me._HaHabidoErrores = True
                    Me._TextoDelError = swError.ToString
                End Using
                ' Non-serialization failures, such as an access error from the FileStream
                ' constructor, are rethrown as plain Exception with the original as
                ' InnerException.
                Throw New Exception(Me._TextoDelError, ex)

            Finally
                ' Finally runs after a Catch rethrows, so the file is closed whether or not the
                ' exception propagates. fs is Nothing when the dialog was cancelled or the stream
                ' was never created.
                If fs IsNot Nothing Then fs.Dispose()
            End Try

        End Sub

#Region "DISPOSABLE"

        ''' <summary>
        ''' SuppressFinalize runs after cleanup so the runtime skips finalization for this instance.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' This guard makes every Dispose call after the first do nothing.
        ''' </summary>
        Private campoDisposedValue As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' The flag is set before any cleanup, so a re-entrant call returns at once. The object
        ''' references are released only when the argument is True, while the string and flag fields
        ''' are reset in both cases.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                Me.campoDisposedValue = True

                If paramQuienMeLLama Then
                    ' This assigns through the property's public setter, which writes
                    ' campoObjetoQueSeSerializa.
                    If Me.ObjetoQueSeSerializa IsNot Nothing Then Me.ObjetoQueSeSerializa = Nothing
                    If Me._ObjetoQueSeDeserializa IsNot Nothing Then Me._ObjetoQueSeDeserializa = Nothing
                End If
                Me._NombreFicheroSaveFileDialog = Nothing
                Me._NombreFicheroOpenFileDialog = Nothing
                ' After disposal, HaHabidoErrores reads False and both text properties read
                ' Nothing. IsDisposed is the only property that shows the instance was disposed.
                Me._HaHabidoErrores = False
                Me._TextoDelError = Nothing
            End If
        End Sub
#End Region

    End Class
End Namespace
