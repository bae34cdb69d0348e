Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Soap
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Namespace Util.IO.Soap
''' <summary>
''' Loads one object graph from a SOAP file on disk. The object goes to ObjetoQueSeDeserializa and
''' is also returned. A call can run in either order: Load() directly, or CanExecute() followed by
''' ExecuteTrabajo(). Every I/O or formatter failure is rethrown as the same exception type, with a
''' longer message and the original as InnerException.
''' </summary>
Public Class DeserializaSoap
    Inherits NombreDeFichero2020
    Implements ICommandSencilla
#Region "Propiedades"
    'Propiedad Codificación
    Public Property Codificacion As Text.Encoding = Text.Encoding.UTF8
    'Propiedad ObjetoQueSeDeserializa
    Public Property ObjetoQueSeDeserializa As Object
#End Region 'Propiedades
#Region "Constructores"
    'Constructor protected para el Patron de diseño, Static Factory Methods
    Protected Sub New()
        ' This constructor sets no file name itself; until NombreFicheroFileInfo is given a value
        ' elsewhere, CanExecute reports False whenever that property is Nothing.
        ObjetoQueSeDeserializa = Nothing
    End Sub 'New
    'Patron de diseño, Static Factory Methods
    Public Shared Function CreateNew() As DeserializaSoap
        ' Goes through the protected parameterless constructor, so the instance starts with UTF8
        ' as Codificacion and no deserialized object.
        Return New DeserializaSoap
    End Function 'CreateNew
    ''' <param name="paramNombreFicheroFileInfo">
    ''' Requiere el nombre del fichero para deserializar 
    ''' Espera un objeto del tipo FileInfo
    ''' </param>
    Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
        ' A fresh FileInfo is built from FullName rather than keeping the caller's instance.
        ' Passing Nothing fails here with a NullReferenceException, not with the
        ' ArgumentNullException that ExecuteLoadFile would give.
        NombreFicheroFileInfo = New FileInfo(paramNombreFicheroFileInfo.FullName)
        ' Clears any result, so ToInforme shows the NULL line until Load succeeds.
        ObjetoQueSeDeserializa = Nothing
    End Sub 'New
#End Region 'Constructores
#Region "Metodos Publicos"

#Region "Metodos"
    ''' <returns>
    ''' Devuelve un Object
    ''' </returns>
    Public Function Load() As Object

        ' The property is assigned only when ExecuteLoadFile returns. If it throws,
        ' ObjetoQueSeDeserializa keeps whatever value it had before this call.
        ObjetoQueSeDeserializa = ExecuteLoadFile(NombreFicheroFileInfo, Codificacion)
        ' The same reference is returned and stored, so callers of ExecuteTrabajo, which discards
        ' the return value, read the result through the property.
        Return ObjetoQueSeDeserializa

    End Function 'Load

#Region "Metodos privados"
#Region "Deserializar"


    ''' <summary>
    '''  Deserializa de un fichero (xml).Deatlle = "Campo" a un objeto en SOAP formato
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">
    ''' Un [FileInfo] con el nombre deL FICHERO para deserializar.
    ''' </param>
    ''' <param name="paramCodificacion">
    ''' La [Codificación] con dn caracteres .xml se trabajara con un Text.Encoding.UTF8
    ''' </param>
    ''' <returns>
    ''' Devuelve un Object
    ''' </returns>
    Private Shared Function ExecuteLoadFile(ByVal paramNombreFicheroFileInfo As FileInfo,
                                            ByVal paramCodificacion As Text.Encoding
                                            ) As Object

        'Comprobar los valores de entrada
        'excepcion NullException
        '------------------------------------
        AuxArgumentNullException(paramNombreFicheroFileInfo,
                                 paramCodificacion)
        'Agrupamos los errores de lectura en una estructura Try
        'Los errores del lado del programador los dejamos sin tratar
        'para que el programador corrija el problema
        Try
            'comenzamos con la secuencia
            'el directorio debe exisitr
            Dim direc = paramNombreFicheroFileInfo.DirectoryName
            ' If the folder is missing it is created here. A missing folder therefore surfaces
            ' afterwards as a FileNotFoundException from the open, not as a
            ' DirectoryNotFoundException.
            If (System.IO.Directory.Exists(direc) = False) Then
                ' CreateDirectory can itself throw I/O, security or access exceptions; those are
                ' caught by the matching Catch blocks below like any other failure in the Try.
                Directory.CreateDirectory(direc)
            End If 'If
            ' FileMode.Open requires the file to exist already, and FileAccess.Read is enough for
            ' deserializing. The Using disposes the stream both when Deserialize returns and when
            ' it throws.
            Using fsFile As New FileStream(paramNombreFicheroFileInfo.FullName,
                                           FileMode.Open, FileAccess.Read)
                ' The formatter consults its Binder to resolve each type name found in the stream,
                ' so the binder decides which types are loaded. The encoding parameter is not
                ' given to the formatter; it only enters the null check and the error text.
                Dim formatoSoap As New SoapFormatter With {.Binder = New SoapTiposPermitidosBinder}
                ' Returning from inside the Using still closes the file before the value reaches
                ' Load. The result is the root object of the graph, typed as Object; the caller
                ' must cast it.
                Return formatoSoap.Deserialize(fsFile)

            End Using
            'Fin de secuencia    
        Catch ex As ArgumentOutOfRangeException
            ' ArgumentOutOfRangeException derives from ArgumentException, so this Catch must stay
            ' before the ArgumentException one or it would never be reached.
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("ArgumentOutOfRangeException")
                sw.WriteLine("[bufferSize] es un valor negativo o es cero.")
                sw.WriteLine("o bien [mode], [access] o [share] contienen un valor no válido.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            ' Each Catch follows the same pattern: build a fixed explanatory text, pass it with
            ' the file, encoding and exception to AuxMontarTextoExcepcion, then rethrow the same
            ' type.
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The (message, inner) overload is used, so the original exception and its stack trace
            ' remain available as InnerException.
            Throw New ArgumentOutOfRangeException(mensajeDetalle, ex)
        Catch ex As ArgumentException
            ' ArgumentNullException from the null check is not caught here, because
            ' AuxArgumentNullException runs before the Try block begins.
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("ArgumentException")
                sw.WriteLine("Path es una cadena vacía (Empty), solo contiene espacios en blanco o uno o más caracteres no válidos.")
                sw.WriteLine("o bien path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno NTFS.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The rethrown exception has the same type as the caught one, so callers can filter on
            ' the usual framework exception types.
            Throw New ArgumentException(mensajeDetalle, ex)
        Catch ex As DirectoryNotFoundException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.IO.DirectoryNotFoundException")
                sw.WriteLine("La ruta de acceso especificada no es válida (por ejemplo, está en una unidad no asignada).")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' With the directory created beforehand, this branch is reached mainly when the path
            ' points to an unreachable drive or location.
            Throw New DirectoryNotFoundException(mensajeDetalle, ex)
        Catch ex As PathTooLongException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.IO.PathTooLongException")
                sw.WriteLine("La ruta de acceso especificada, el nombre de archivo o ambos superan la longitud máxima definida por el sistema.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' Wraps path-length failures coming from FileInfo, Directory or FileStream.
            Throw New PathTooLongException(mensajeDetalle, ex)
        Catch ex As FileNotFoundException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("FileNotFoundException.")
                sw.WriteLine("No se encuentra el archivo.")
                sw.WriteLine("como cuando mode es FileMode.Truncate o FileMode.Open, y el archivo especificado por path no existe.")
                sw.WriteLine("El archivo ya debe existir en estos modos.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The FileInfo passed in is included in the message, so the expected name and folder
            ' appear in the rethrown text.
            Throw New FileNotFoundException(mensajeDetalle, ex)
        Catch ex As IOException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.IO.IOException")
                sw.WriteLine("Se ha producido un Error de E/S, como cuando se especifica FileMode.CreateNew cuando el archivo especificado por path ya existe.")
                sw.WriteLine("o bien, El sistema dispone de Windows 98 o Windows 98 Second Edition y share está establecido en FileShare.Delete.")
                sw.WriteLine("o bien, Se ha cerrado la secuencia.")
                sw.WriteLine("o bien, Path incluye una sintaxis no correcta o no válida para el nombre de archivo, el nombre de directorio o la etiqueta de volumen.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' Message and inner exception are preserved; the subtype of the original IOException
            ' survives only in InnerException.
            Throw New IOException(mensajeDetalle, ex)
        Catch ex As System.Security.SecurityException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.Security.SecurityException")
                sw.WriteLine("El llamador no dispone del permiso requerido.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The SecurityException(String, Exception) overload keeps the original as its inner
            ' exception.
            Throw New System.Security.SecurityException(mensajeDetalle, ex)
        Catch ex As UnauthorizedAccessException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine(" System.UnauthorizedAccessException")
                sw.WriteLine(" Acceso denegado.")
                sw.WriteLine(" El sistema operativo no permite el objeto access solicitado para el objeto path especificado,")
                sw.WriteLine(" como cuando access es Write o ReadWrite y el archivo o directorio está establecido para el acceso de solo lectura.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' Same pattern: fixed text, composed message, then the same exception type wrapping
            ' the original.
            Throw New UnauthorizedAccessException(mensajeDetalle, ex)
        Catch ex As ObjectDisposedException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.ObjectDisposedException")
                sw.WriteLine("Se desecha el sistema de escritura de secuencias ")
                sw.WriteLine("Se produce una excepción [ObjectDisposedException] cuando se intenta obtener acceso a un miembro de")
                sw.WriteLine("un objeto que implementa la interfaz IDisposable y ese objeto se ha eliminado")
                sw.WriteLine("Ha llamado al método de Dispose un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                sw.WriteLine("Ha llamado al método de Close un objeto y está intentando obtener acceso a un miembro de instancia que obtiene o establece el estado del objeto.")
                sw.WriteLine("A menudo, Close el método proporciona la implementación pública IDisposable.Dispose de un tipo del método.")
                sw.WriteLine("Ha llamado varias veces al método Dispose de un objeto. Normalmente, esto no produce una excepción.")
                sw.WriteLine("Sin embargo, en función de la implementación IDisposable.Disposede un tipo, es posible que no permita varias llamadas a Dispose")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The long fixed text above is placed into the message body by
            ' AuxMontarTextoExcepcion, between the variable values and the system message.
            Throw New ObjectDisposedException(mensajeDetalle, ex)
        Catch ex As Runtime.Serialization.SerializationException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.Runtime.Serialization.SerializationException")
                sw.WriteLine("Falla el proceso de Serialización.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The SerializationException(String, Exception) overload keeps the formatter's own
            ' message reachable through InnerException.
            Throw New Runtime.Serialization.SerializationException(mensajeDetalle, ex)
        Catch ex As InvalidOperationException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.InvalidOperationException")
                sw.WriteLine("El escritor de secuencias está actualmente en uso por una operación de escritura anterior.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' Rethrown with the composed text and the original as inner exception.
            Throw New InvalidOperationException(mensajeDetalle, ex)
        Catch ex As NotSupportedException
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.NotSupportedException")
                sw.WriteLine("Path hace referencia a un dispositivo que no es un archivo, como [con:], [com1:], [lpt1:], etc.en un entorno distinto de NTFS.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' Keeps the same exception type as the one caught, like the other branches.
            Throw New NotSupportedException(mensajeDetalle, ex)
        Catch ex As Exception
            Dim mensajeAuxiliar As String
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("system.Exception")
                sw.WriteLine("Error no previsto")
                sw.WriteLine("Falla el proceso de serialización Soap de un objeto en un fichero del disco.")
                sw.Flush()
                mensajeAuxiliar = sw.ToString()
            End Using
            Dim mensajeDetalle =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           ex,
                                           mensajeAuxiliar
                                           )
            ' The original type is replaced by a plain Exception, so callers can only tell the
            ' real cause from InnerException.
            Throw New Exception(mensajeDetalle, ex)
        End Try

    End Function 'ExecuteLoadFile

#End Region 'Deserializar

    ''' <summary>
    ''' Comprobar que los objetos para la ejecución del comando no son nulos
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo"></param>
    ''' <param name="paramCodificacion">La [Codificación] con dn caracteres .xml se trabajara con un [Text.Encoding.Unicode]</param>
    Private Shared Sub AuxArgumentNullException(ByVal paramNombreFicheroFileInfo As FileInfo,
                                                ByVal paramCodificacion As Text.Encoding
                                                )
        ' Either argument being Nothing triggers the exception; both are checked before any file
        ' access.
        If paramNombreFicheroFileInfo Is Nothing _
                OrElse paramCodificacion Is Nothing _
                Then

            Dim mensajeAuxiliar As String = ""
            Using sw = New StringWriter()
                sw.WriteLine("")
                sw.WriteLine("System.ArgumentNullException")
                sw.WriteLine("Un objeto necesario para el trabajo, tiene un valor Null que no debe tener.")
                sw.Flush()
                ' Retorna la cadena.
                mensajeAuxiliar = sw.ToString()
            End Using
            ' Nothing is passed as the exception, so the composed message has no system-message
            ' section, only the variable values and the fixed text.
            Dim mensaje =
                AuxMontarTextoExcepcion(paramNombreFicheroFileInfo,
                                           paramCodificacion,
                                           Nothing,
                                           mensajeAuxiliar
                                           )
            ' The parameter name reported is chosen in order. If both arguments are Nothing, for
            ' example, the name is paramNombreFicheroFileInfo, because the FileInfo test comes
            ' first.
            Throw New ArgumentNullException(If(paramNombreFicheroFileInfo Is Nothing,
                                               NameOf(paramNombreFicheroFileInfo),
                                               NameOf(paramCodificacion)),
                                            mensaje)
        End If
    End Sub 'AuxArgumentNullException

    ''' <summary>
    ''' Compone un mensaje de error
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo"></param>
    ''' <param name="paramCodificacion">La [Codificación] con dn caracteres .xml se trabajara con un [Text.Encoding.Unicode]</param>
    ''' <param name="paramExcepcion">La excepción</param>
    ''' <param name="paramMensajeAuxiliar"> Texto con información adicional</param>
    ''' <returns>
    ''' Devuelve un String con la información
    ''' </returns>
    Private Shared Function AuxMontarTextoExcepcion(
                                       ByVal paramNombreFicheroFileInfo As FileInfo,
                                       ByVal paramCodificacion As Text.Encoding,
                                       ByVal paramExcepcion As Exception,
                                       ByVal paramMensajeAuxiliar As String) As String
        ' Utiliza un objeto StringWriter para ensamblar 
        ' una cadena de retorno.
        Dim sRet As String = String.Empty
        ' The message is assembled line by line in one StringWriter, and ToString is read before
        ' the writer is disposed.
        Using sw = New StringWriter()

            ' The header joins the module name and the declaring type name, each preceded by ">"
            ' and read by reflection, then a fixed method label and a period.
            sw.Write("ERROR EN:")
            sw.Write(">{0}",
                   MethodBase.GetCurrentMethod().Module.Name)
            sw.Write(">{0}",
                   MethodBase.GetCurrentMethod().DeclaringType.Name)
            sw.Write(">{0}",
                   "Save")
            sw.WriteLine(".")
            ' These fixed lines appear in every message regardless of which exception led here.
            sw.WriteLine("Problema detectado: ")
            sw.WriteLine("Falla el proceso de Serialización (Soap).")
            sw.WriteLine("Valores de las variables importantes:")
            ' This branch lets the method be used from AuxArgumentNullException, where the
            ' FileInfo may be Nothing, without itself throwing.
            If paramNombreFicheroFileInfo Is Nothing Then
                sw.WriteLine("El Objeto [FileInfo] con el nombre del fichero tiene un valor Null. ")
                sw.WriteLine("No es un nombre de fichero valido ")
            Else
                ' Name and DirectoryName come from the FileInfo's path text; a path of
                ' C:\datos\a.xml, for example, prints [a.xml] and [C:\datos].
                sw.WriteLine("Nombre de fichero : [{0}] ",
                       paramNombreFicheroFileInfo.Name)
                sw.WriteLine("Ruta  del fichero : [{0}] ",
                       paramNombreFicheroFileInfo.DirectoryName)
            End If

            If paramCodificacion Is Nothing Then
                ' The encoding gets the same null guard as the FileInfo, because the null check
                ' also sends Nothing here.
                sw.WriteLine("El Objeto [Codificación] tiene un valor NULL. ")
            Else
                ' Encoding.ToString prints the runtime type name of the encoding rather than its
                ' web name.
                sw.WriteLine("Codificación      : [{0}] ",
                    paramCodificacion.ToString()
                           )
            End If
            ' Si se pasa el mensaje auxiliar.
            If Not String.IsNullOrWhiteSpace(paramMensajeAuxiliar) Then
                ' The auxiliary text already begins with an empty line, so it is set apart from
                ' the variable values above it.
                sw.WriteLine(paramMensajeAuxiliar)
            End If
            ' Mensaje de la excepción si es que la hay.
            If Not paramExcepcion Is Nothing Then
                ' Both the runtime type and the message of the original exception are printed,
                ' because the rethrown exception's own message is replaced by this text.
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("GetType: [{0}]",
                            paramExcepcion.GetType().ToString())
                sw.WriteLine("Message: [{0}]",
                            paramExcepcion.Message)
            End If
            ' The closing lines mark the end of the composed message, which helps when several
            ' messages are concatenated in a log.
            sw.WriteLine("La operación de serialización Soap no puede realizarse ")
            sw.WriteLine(" /Eof")
            sw.Flush()
            ' Retorna la cadena.
            sRet = sw.ToString()
        End Using

        ' An empty string is returned only if the Using body never assigns sRet, which requires an
        ' exception inside it.
        Return sRet
    End Function 'AuxMontarTextoExcepcion

    ''' <summary>
    ''' Builds a diagnostic dump of the instance state. It only reads properties and never touches
    ''' the file.
    ''' </summary>
    Friend Overloads Function ToInforme() As String

        ' CurrentCulture is passed so that the composite formatting below follows the current
        ' culture, matching the culture-dependent date pattern.
        Using sw As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("----")
            ' Campos
            Dim forMatoCadenaDatos = "{0,-25}: [{1}]"
            sw.WriteLine(forMatoCadenaDatos,
                         "Clase", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ' The "F" specifier gives the full long date and long time in the current culture, so
            ' the text differs between machines with different regional settings.
            sw.WriteLine(forMatoCadenaDatos,
                         "- Fecha del informe", DateTime.Now.ToString("F"))

            ' A Nothing encoding is reported rather than dereferenced; after Dispose this line
            ' always shows the problem text.
            If Codificacion Is Nothing Then
                sw.WriteLine(forMatoCadenaDatos,
                             "- Codificación", "Tiene el valor NULL (problema)")
            Else
                sw.WriteLine(forMatoCadenaDatos,
                             "- Codificación", Codificacion.ToString)
            End If


            ' ObjetoQueSeDeserializa is Nothing before a successful Load and after Dispose, so
            ' both states are reported the same way.
            If ObjetoQueSeDeserializa Is Nothing Then
                sw.WriteLine(forMatoCadenaDatos,
                                "- ObjetoQueSeDeserializa", "Tiene el valor NULL (problema)")
            Else
                ' The object's ToString is used, which for most types prints only the type name,
                ' not the content.
                sw.WriteLine(forMatoCadenaDatos,
                                "- ObjetoQueSeDeserializa", ObjetoQueSeDeserializa.ToString)
            End If

            ' Nombre de Fichero.
            If String.IsNullOrWhiteSpace(NombreCompletoFicheroString) Then
                ' The check uses IsNullOrWhiteSpace, so an empty or blank name is also reported
                ' with the NULL text.
                sw.WriteLine(forMatoCadenaDatos,
                                  "- Nombre de fichero", "Tiene el valor NULL (problema)")
            Else
                sw.WriteLine(forMatoCadenaDatos,
                                  "- Nombre de fichero", NombreCompletoFicheroString)
            End If
            ' The end marker keeps the report recognisable when several reports are written to one
            ' log.
            sw.WriteLine("/ Eof informe")
            sw.Flush()

            Return sw.ToString()
        End Using

    End Function 'ToInforme
#End Region 'Metodos privados
#End Region 'Metodos
#Region "Miembros de la interfaz ICommand"
#Region "The definition of ICanExecuteChanged"
    ''' <summary>
    ''' Raised only from CanExecute, and only when its result differs from the value it returned on
    ''' the previous call.
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler
#End Region 'The definition of ICanExecuteChanged
    ''' <summary>
    ''' Comprueba que se den las condiciones adecuadas par ser ejecutado.
    ''' </summary>
    ''' <returns></returns>
    Private campoCanExecuteAnterior As Boolean = True
    ''' <summary>
    ''' The stored previous result starts at True, and the event fires on transitions. For example,
    ''' a first call with Codificacion set to Nothing returns False, fires the event and stores
    ''' False; a second identical call returns False without firing.
    ''' </summary>
    Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
        Dim resultado As Boolean = True

        ' Only Nothing values are checked; an existing FileInfo for a missing file still counts as
        ' executable, and Load then fails with FileNotFoundException.
        If (NombreFicheroFileInfo Is Nothing) _
            OrElse (Codificacion Is Nothing) Then
            resultado = False
        End If

        ' Object.Equals compares the boxed Boolean values, so the event is raised only when the
        ' value actually changes.
        If Not Object.Equals(campoCanExecuteAnterior, resultado) Then
            campoCanExecuteAnterior = resultado
            ' The event is raised while CanExecute is still running, so a handler that calls
            ' CanExecute again sees the already updated field and does not trigger a second event.
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return resultado

    End Function 'CanExecute

    ''' <summary>
    ''' ExecuteTrabajo does not call CanExecute first. With Nothing values it reaches the null check
    ''' in ExecuteLoadFile and throws ArgumentNullException.
    ''' </summary>
    Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ' The returned object is discarded here; it remains available through
        ' ObjetoQueSeDeserializa.
        Load()
    End Sub 'ExecuteTrabajo
#End Region ' Miembros de la interfaz ICommand
#End Region 'Metodos Publicos

#Region "Dispose"

    ''' <summary>
    ''' IsDisposed makes repeated calls do nothing after the first. Clearing the two properties
    ''' means that, after Dispose, CanExecute returns False and Load throws ArgumentNullException
    ''' because of the Nothing encoding.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        'compruebo si se ha llamado desde el codigo o no (paramQuienMeLLama)
        'y compruebo que no se haya ejecutado ya este metodo (IsDisposed)
        If Not IsDisposed Then
            ' The properties are cleared only when Dispose is called from code (True), not during
            ' finalization (False).
            If (paramQuienMeLLama) Then
                'Libero recursos, tanto los propios como los de forms 

                If Not Codificacion Is Nothing Then
                    ' Setting Codificacion to Nothing is what makes later calls fail the null
                    ' check, instead of deserializing with a disposed instance.
                    Codificacion = Nothing
                End If
                If Not ObjetoQueSeDeserializa Is Nothing Then
                    ' Only the reference held by this instance is dropped; callers that received
                    ' the object from Load keep their own reference.
                    ObjetoQueSeDeserializa = Nothing
                End If

            End If

            '   --- Libera aquí recuros no gestionados, si los hubiera --- 

            'accion a realizar cuando se ejecute este método
            MyBase.Dispose(True)
        End If

    End Sub 'Dispose
#End Region 'Dispose

End Class
End Namespace
