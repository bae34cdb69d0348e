' Writes one object graph to a disk file in Soap format with SoapFormatter, using the file name
' held in the inherited NombreDeFichero2020 state. Callers set ObjetoQueSeSerializa, directly or
' through Save with an argument, and then call Save or ExecuteTrabajo. Both paths reach the shared
' ExecuteSaveFile, which validates its inputs, creates the target folder if needed and writes the
' file. Each failure caught while writing is rethrown as the same exception type with a detailed
' Spanish report, keeping the original as inner exception. CanExecute reports readiness and raises
' CanExecuteChanged only when its answer changes.
Option Explicit On
Option Infer Off
Option Strict On


Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Text
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Soap
    Public Class SerializaSoap
        Inherits NombreDeFichero2020
        Implements ICommandSencilla


#Region "Propertis publicas"
        ''' <summary>
        ''' Defaults to UTF8. Here it is checked for Nothing before saving and printed in reports
        ''' and ToInforme, but it is not handed to SoapFormatter, which produces the stream content
        ''' itself.
        ''' </summary>
        Public Property Codificacion As Encoding = Encoding.UTF8
        ''' <summary>
        ''' The object graph that Save writes. It must be non-null, and SoapFormatter raises
        ''' SerializationException for a type it cannot serialize, which ExecuteSaveFile then wraps.
        ''' </summary>
        Public Property ObjetoQueSeSerializa As Object
#End Region


#Region "Metodos Constructores Estaticos y Singleton"
        ''' <summary>
        ''' Protected, so outside code reaches it only through CreateNew. The file name stays as the
        ''' base constructor leaves it, and CanExecute returns False until NombreFicheroFileInfo and
        ''' the object are set.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            Me.ObjetoQueSeSerializa = Nothing
        End Sub

        Public Shared Function CreateNew() As SerializaSoap
            Return New SerializaSoap()
        End Function


        ''' <summary>
        ''' Fails fast with ArgumentNullException on a null FileInfo, so every instance built this
        ''' way has a file name.
        ''' </summary>
        Public Sub New(paramNombreFicheroFileInfo As FileInfo)
            MyBase.New()

            '--- Guard Conditions. Validar Entradas

            If (paramNombreFicheroFileInfo Is Nothing) Then
                Throw New ArgumentNullException("paramNombreFicheroFileInfo", "Nombre de fichero tiene un valor Null")
            End If

            ' Builds a fresh FileInfo from the full path instead of keeping the caller's instance.
            Me.NombreFicheroFileInfo = New FileInfo(paramNombreFicheroFileInfo.FullName)
            Me.ObjetoQueSeSerializa = Nothing
        End Sub


        ''' <summary>
        ''' Takes its file name settings from another NombreDeFichero2020 through the base
        ''' constructor; only the object to serialize is reset.
        ''' </summary>
        Public Sub New(paramObjNombreFichero As NombreDeFichero2020)
            MyBase.New(paramObjNombreFichero)
            Me.ObjetoQueSeSerializa = Nothing
        End Sub

#End Region


#Region "Metodos y Funciones"

        ''' <summary>
        ''' Saves whatever state the instance holds. A missing file name, object or encoding ends in
        ''' ArgumentNullException from the validation step.
        ''' </summary>
        Public Sub Save()
            ExecuteSaveFile(Me.NombreFicheroFileInfo, Me.ObjetoQueSeSerializa, Me.Codificacion)
        End Sub


        ''' <summary>
        ''' Stores the argument before writing, so later Save() calls and CanExecute see it, even
        ''' when the write then fails.
        ''' </summary>
        Public Sub Save(paramObjetoQueSeSerializa As Object)
            Me.ObjetoQueSeSerializa = paramObjetoQueSeSerializa
            ExecuteSaveFile(Me.NombreFicheroFileInfo, paramObjetoQueSeSerializa, Me.Codificacion)
        End Sub


        ''' <summary>
        ''' Shared and stateless: it works only from its three arguments. Validation runs before the
        ''' Try block, so its ArgumentNullException reaches the caller unwrapped; everything raised
        ''' inside Try is caught and rethrown with an extended message.
        ''' </summary>
        Private Shared Sub ExecuteSaveFile(paramNombreFicheroFileInfo As FileInfo, paramObjetoQueSeSerializa As Object, paramCodificacion As Encoding)
            '--- Validar Entradas
            AuxArgumentNullException(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion)
            '--- Serializar
            Try
                Dim rutaDirectorioFinal As String
                ' For a full name such as C:\datos\copia.Soap this yields C:\datos. The folder is
                ' taken from the FileInfo, not re-read from disk.
                rutaDirectorioFinal = paramNombreFicheroFileInfo.DirectoryName

                ' Creates missing folders, including nested ones, so a new path such as
                ' C:\datos\a\b works on the first save.
                If Not (Directory.Exists(rutaDirectorioFinal)) Then
                    Directory.CreateDirectory(rutaDirectorioFinal)
                End If

                ' FileMode.Create replaces an existing file, truncating it before writing. The
                ' Using block closes the stream even when serialization throws, so a failed save
                ' can leave a partial file behind.
                Using elFich As FileStream = New FileStream(paramNombreFicheroFileInfo.FullName, FileMode.Create)
                    ' A new formatter is made for each save, so no formatter state carries over
                    ' between calls.
                    Dim serializador As New SoapFormatter()
                    serializador.Serialize(elFich, paramObjetoQueSeSerializa)
                End Using

            Catch ex As ArgumentOutOfRangeException
                ' This clause must come before the ArgumentException clause because
                ' ArgumentOutOfRangeException derives from it; in the reverse order the general
                ' clause would take it. Each handler builds its own explanatory text, starting
                ' with an empty line so it stands apart in the combined report.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("ArgumentOutOfRangeException")
                    escritorDeTexto.WriteLine("[bufferSize] es un valor negativo o es cero.")
                    escritorDeTexto.WriteLine("o bien [mode], [access] o [share] contienen un valor no válido.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                ' The combined text includes file name, object type, encoding and the original
                ' message. The original exception travels as InnerException, so its stack trace is
                ' kept.
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New ArgumentOutOfRangeException(textoAmpliadoErrores, ex)

            Catch ex As ArgumentException
                ' Catches the remaining argument errors from FileStream, such as an empty or
                ' invalid path, after the out-of-range case above has been handled.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("ArgumentException")
                    escritorDeTexto.WriteLine("Path es una cadena vacía (Empty), solo contiene espacios en blanco o uno o más caracteres no válidos.")
                    escritorDeTexto.WriteLine("o bien path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno NTFS.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New ArgumentException(textoAmpliadoErrores, ex)


            Catch ex As DirectoryNotFoundException
                ' DirectoryNotFoundException, PathTooLongException and FileNotFoundException all
                ' derive from IOException, so they are caught here, before the general IOException
                ' clause below.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.IO.DirectoryNotFoundException")
                    escritorDeTexto.WriteLine("La ruta de acceso especificada no es válida (por ejemplo, está en una unidad no asignada).")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New DirectoryNotFoundException(textoAmpliadoErrores, ex)


            Catch ex As PathTooLongException
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.IO.PathTooLongException")
                    escritorDeTexto.WriteLine("La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New PathTooLongException(textoAmpliadoErrores, ex)


            Catch ex As FileNotFoundException
                ' With FileMode.Create this case is unlikely, but the clause still keeps the
                ' FileNotFoundException type if it is raised.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("FileNotFoundException.")
                    escritorDeTexto.WriteLine("No se encuentra el archivo.")
                    escritorDeTexto.WriteLine("como cuando mode es FileMode.Truncate o FileMode.Open, y el archivo especificado por path no existe.")
                    escritorDeTexto.WriteLine("El archivo ya debe existir en estos modos.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New FileNotFoundException(textoAmpliadoErrores, ex)


            Catch ex As IOException
                ' Catches every other IOException, such as a file locked by another process, after
                ' its more specific subtypes have been handled above.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.IO.IOException")
                    escritorDeTexto.WriteLine("Se ha producido un Error de E/S, como cuando se especifica FileMode.CreateNew cuando el archivo especificado por path ya existe.")
                    escritorDeTexto.WriteLine("o bien, El sistema dispone de Windows 98 o Windows 98 Second Edition y share está establecido en FileShare.Delete.")
                    escritorDeTexto.WriteLine("o bien, Se ha cerrado la secuencia.")
                    escritorDeTexto.WriteLine("o bien, Path incluye una sintaxis no correcta o no válida para el nombre de archivo, el nombre de directorio o la etiqueta de volumen.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New IOException(textoAmpliadoErrores, ex)


            Catch ex As SecurityException
                ' Rethrown as SecurityException, so callers can tell a permission check apart from
                ' an ordinary access-denied error.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.Security.SecurityException")
                    escritorDeTexto.WriteLine("El llamador no dispone del permiso requerido.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New SecurityException(textoAmpliadoErrores, ex)


            Catch ex As UnauthorizedAccessException
                ' Raised, for example, when the target file is read-only or the folder cannot be
                ' written.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine(" System.UnauthorizedAccessException")
                    escritorDeTexto.WriteLine(" Acceso denegado.")
                    escritorDeTexto.WriteLine(" El sistema operativo no permite el objeto access solicitado para el objeto path especificado,")
                    escritorDeTexto.WriteLine(" como cuando access es Write o ReadWrite y el archivo o directorio está establecido para el acceso de solo lectura.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New UnauthorizedAccessException(textoAmpliadoErrores, ex)


            Catch ex As ObjectDisposedException
                ' ObjectDisposedException derives from InvalidOperationException, so it must be
                ' caught here, before that clause.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.ObjectDisposedException")
                    escritorDeTexto.WriteLine("Se desecha el sistema de escritura de secuencias ")
                    escritorDeTexto.WriteLine("Se produce una excepción [ObjectDisposedException] cuando se intenta obtener acceso a un miembro de")
                    escritorDeTexto.WriteLine("un objeto que implementa la interfaz IDisposable y ese objeto se ha eliminado")
                    escritorDeTexto.WriteLine("Ha llamado al método de Dispose un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                    escritorDeTexto.WriteLine("Ha llamado al método de Close un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                    escritorDeTexto.WriteLine("A menudo, Close el método proporciona la implementación pública IDisposable.Dispose de un tipo del método.")
                    escritorDeTexto.WriteLine("Ha llamado varias veces al método Dispose de un objeto. Normalmente, esto no produce una excepción.")
                    escritorDeTexto.WriteLine("Sin embargo, en función de la implementación IDisposable.Disposede un tipo, es posible que no permita varias llamadas a Dispose")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New ObjectDisposedException(textoAmpliadoErrores, ex)


            Catch ex As SerializationException
                ' SoapFormatter reports unserializable types or members with this exception; the
                ' rethrow keeps the type so callers can catch it specifically.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.Runtime.Serialization.SerializationException")
                    escritorDeTexto.WriteLine("Falla el proceso de Serialización.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New SerializationException(textoAmpliadoErrores, ex)


            Catch ex As InvalidOperationException
                ' Catches the other InvalidOperationException cases not already taken by the
                ' ObjectDisposedException clause above.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.InvalidOperationException")
                    escritorDeTexto.WriteLine("El escritor de secuencias está actualmente en uso por una operación de escritura anterior.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New InvalidOperationException(textoAmpliadoErrores, ex)


            Catch ex As NotSupportedException
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.NotSupportedException")
                    escritorDeTexto.WriteLine("Path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno distinto de NTFS.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New NotSupportedException(textoAmpliadoErrores, ex)


            Catch ex As Exception
                ' Last catch-all. It rethrows as a plain Exception, so the specific type survives
                ' only as InnerException.
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("system.Exception")
                    escritorDeTexto.WriteLine("Error no previsto")
                    escritorDeTexto.WriteLine("Falla el proceso de serialización Xml de un objeto en un fichero del disco.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, ex, textoError)
                '--- Re-lanzar la excepción
                Throw New Exception(textoAmpliadoErrores, ex)

            End Try

        End Sub


        ''' <summary>
        ''' Checks the file, the object and the encoding in that order. The parameter name reported
        ''' is the first one found null. For example, a valid FileInfo with a null object gives
        ''' ParamName paramObjetoQueSeSerializa, even if the encoding is also null.
        ''' </summary>
        Private Shared Sub AuxArgumentNullException(paramNombreFicheroFileInfo As FileInfo, paramObjetoQueSeSerializa As Object, paramCodificacion As Encoding)
            Dim validarOK As Boolean
            validarOK = ((paramNombreFicheroFileInfo IsNot Nothing) AndAlso (paramObjetoQueSeSerializa IsNot Nothing))

            validarOK = (validarOK AndAlso (paramCodificacion IsNot Nothing))

            If Not (validarOK) Then
                Dim textoError As String
                Using escritorDeTexto As StringWriter = New StringWriter
                    escritorDeTexto.WriteLine("")
                    escritorDeTexto.WriteLine("System.ArgumentNullException")
                    escritorDeTexto.WriteLine("Un objeto necesario para el trabajo, tiene un valor Null que no debe tener.")
                    escritorDeTexto.Flush() : textoError = escritorDeTexto.ToString
                End Using

                Dim textoAmpliadoErrores As String
                ' Passes Nothing as the exception, so the report leaves out the system-message
                ' section and lists only the variable values.
                textoAmpliadoErrores = AuxMontarTextoExcepcion(paramNombreFicheroFileInfo, paramObjetoQueSeSerializa, paramCodificacion, Nothing, textoError)
                '--- lanzar la excepción
                Throw New ArgumentNullException(If(paramNombreFicheroFileInfo Is Nothing, NameOf(paramNombreFicheroFileInfo),
                                                If(paramObjetoQueSeSerializa Is Nothing, NameOf(paramObjetoQueSeSerializa), NameOf(paramCodificacion))),
                                                textoAmpliadoErrores)
            End If
        End Sub


        ''' <summary>
        ''' Builds the multi-line error report that every failure path uses. Each input is printed
        ''' or noted as null on its own, so the report can be built even when validation itself has
        ''' failed.
        ''' </summary>
        Private Shared Function AuxMontarTextoExcepcion(paramNombreFicheroFileInfo As FileInfo, paramObjetoQueSeSerializa As Object, paramCodificacion As Encoding,
                                                paramExcepcion As Exception, paramMensajeAuxiliar As String) As String
            Dim rtn As String = String.Empty

            Using escritorDeTexto As StringWriter = New StringWriter
                escritorDeTexto.Write("ERROR EN:")
                ' GetCurrentMethod here returns this helper, so the module and declaring-type
                ' names are those of SerializaSoap. The public method name is written as the fixed
                ' text Save.
                escritorDeTexto.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                escritorDeTexto.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                escritorDeTexto.Write(">{0}", "Save")
                escritorDeTexto.WriteLine(".")

                escritorDeTexto.WriteLine("Problema detectado: ")
                escritorDeTexto.WriteLine("Falla el proceso de Serialización (Soap).")


                escritorDeTexto.WriteLine("Valores de las variables importantes:")
                If (paramNombreFicheroFileInfo Is Nothing) Then
                    escritorDeTexto.WriteLine("El Objeto [FileInfo] con el nombre del fichero tiene un valor Null. ")
                    escritorDeTexto.WriteLine("No es un nombre de fichero valido ")

                Else
                    escritorDeTexto.WriteLine("Nombre de fichero : [{0}] ", paramNombreFicheroFileInfo.Name)
                    escritorDeTexto.WriteLine("Ruta  del fichero : [{0}] ", paramNombreFicheroFileInfo.DirectoryName)
                End If


                If (paramObjetoQueSeSerializa Is Nothing) Then
                    escritorDeTexto.WriteLine("El [objeto] que se va a serializar tiene un valor Null.")
                Else
                    ' Only the runtime type is printed, not the object's content, so the report
                    ' stays short for large graphs.
                    escritorDeTexto.WriteLine("Objeto [Type]     : [{0}] ", paramObjetoQueSeSerializa.GetType)
                End If

                If (paramCodificacion Is Nothing) Then
                    escritorDeTexto.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
                Else
                    escritorDeTexto.WriteLine("Codificación      : [{0}] ", paramCodificacion.ToString)
                End If

                ' The handler's explanation is added only when it has visible text; blank or null
                ' text is skipped.
                If Not (String.IsNullOrWhiteSpace(paramMensajeAuxiliar)) Then escritorDeTexto.WriteLine(paramMensajeAuxiliar)
                If Not (paramExcepcion Is Nothing) Then
                    escritorDeTexto.WriteLine("Mensaje de error del sistema:")
                    '--- Nombre completo de la Excepcion producida
                    escritorDeTexto.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    '--- Mensaje de error de la excepcion
                    escritorDeTexto.WriteLine("Message: [{0}]", paramExcepcion.Message)
                End If

                escritorDeTexto.WriteLine("La operación de serialización Soap no puede realizarse ")

                escritorDeTexto.WriteLine(" /Eof")
                ' The trailing /Eof marker lets a reader of a log see where one report ends.
                escritorDeTexto.Flush() : rtn = escritorDeTexto.ToString
            End Using

            Return rtn
        End Function


        ''' <summary>
        ''' Builds a readable state summary for this assembly, using the current culture. The F
        ''' pattern gives the full long date and long time.
        ''' </summary>
        Friend Function ToInforme() As String
            Dim rtn As String

            Using escritorDeTexto As StringWriter = New StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                escritorDeTexto.WriteLine("----")
                ' Left-aligns each label in 25 characters before the colon, so the values line up;
                ' for example, Clase becomes Clase followed by 20 spaces, then : [SerializaSoap].
                Dim FormatoTexto As String = "{0,-25}: [{1}]"

                ' GetCurrentMethod is ToInforme itself, so the class name printed is
                ' SerializaSoap.
                escritorDeTexto.WriteLine(FormatoTexto, "Clase", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                escritorDeTexto.WriteLine(FormatoTexto, "- Fecha del informe", DateTime.Now.ToString("F"))

                If (Me.Codificacion Is Nothing) Then
                    escritorDeTexto.WriteLine(FormatoTexto, "- Codificación", "Tiene el valor NULL (problema)")
                Else
                    escritorDeTexto.WriteLine(FormatoTexto, "- Codificación", Me.Codificacion.ToString())
                End If

                If (Me.ObjetoQueSeSerializa Is Nothing) Then
                    escritorDeTexto.WriteLine(FormatoTexto, "- ObjetoQueSeSerializa", "Tiene el valor NULL (problema)")
                Else
                    ' Uses the object's own ToString, so the text shown depends on the serialized
                    ' type; many types just return their type name.
                    escritorDeTexto.WriteLine(FormatoTexto, "- ObjetoQueSeSerializa", Me.ObjetoQueSeSerializa.ToString())
                End If

                ' Blank as well as null counts as missing here. The name is read from the
                ' inherited NombreCompletoFicheroString rather than from NombreFicheroFileInfo.
                If (String.IsNullOrWhiteSpace(NombreCompletoFicheroString)) Then
                    escritorDeTexto.WriteLine(FormatoTexto, "- Nombre de fichero", "Tiene el valor NULL (problema)")
                Else
                    escritorDeTexto.WriteLine(FormatoTexto, "- Nombre de fichero", NombreCompletoFicheroString)
                End If

                escritorDeTexto.WriteLine("/ Eof informe")
                escritorDeTexto.Flush() : rtn = escritorDeTexto.ToString
            End Using

            Return rtn
        End Function

#End Region


#Region "Interface ICommand de conexion con la Vista."
        Public Event CanExecuteChanged As EventHandler

        Protected Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CanExecuteChanged(sender, e)
        End Sub

        Protected Sub OnCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' Starts True, matching a ready state, so the first call that finds missing data raises
        ''' CanExecuteChanged once.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Unlike the dialog base, this also requires NombreFicheroFileInfo. For example, with a
        ''' file set but no object the result is False; it differs from the stored True, so the
        ''' field becomes False and the event fires. A second call with the same state returns False
        ''' with no event.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim rtn As Boolean = True

            If (Me.NombreFicheroFileInfo Is Nothing) OrElse
               (Me.ObjetoQueSeSerializa Is Nothing) OrElse
               (Me.Codificacion Is Nothing) Then
                rtn = False
            End If

            If Not (Object.Equals(campoCanExecuteAnterior, rtn)) Then
                campoCanExecuteAnterior = rtn            '--- Recordar valor para la próxima vez
                ' Raises the event directly with Me as sender, the same as calling the
                ' parameterless OnCanExecuteChanged.
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return rtn
        End Function

        ''' <summary>
        ''' Runs Save with the current state; exceptions from validation or writing reach the
        ''' command caller.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            Me.Save()
        End Sub

#End Region


#Region "Destructor del objeto"
        ''' <summary>
        ''' References are dropped only on an explicit dispose (True), and only once, guarded by
        ''' IsDisposed; the base cleanup then runs.
        ''' </summary>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            If Not (Me.IsDisposed) Then
                If (paramQuienMeLLama) Then
                    If (Me.Codificacion IsNot Nothing) Then Me.Codificacion = Nothing
                    If (Me.ObjetoQueSeSerializa IsNot Nothing) Then Me.ObjetoQueSeSerializa = Nothing
                End If

                MyBase.Dispose(True)
            End If
        End Sub
#End Region

    End Class


End Namespace
