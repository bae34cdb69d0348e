Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization


Namespace Util.Log

    ''' <summary>
    ''' Log sencillo en un fichero de texto. Al crearlo, si el fichero ya existe se copia con la
    ''' extensión ".bak" y se empieza uno nuevo; cada entrada queda escrita en el momento.
    ''' </summary>
    Public Class LogSencillo2020
        Implements ILogSencillo2020, IDisposable

        Private Const EXTENSION_POR_DEFECTO As String = "LandavelLog"
        Private campoEscritor As System.IO.StreamWriter
        Private campoUltimaEscritura As System.Threading.Tasks.Task = System.Threading.Tasks.Task.CompletedTask
        Private ReadOnly campoCandado As New Object

        Public Property ZClienteQueEjecutaEsteLog As String Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog

        ''' <summary>
        ''' Un nombre sin ruta va a la carpeta DatosPrograma junto a esta librería
        ''' (NombreFicheroGeneradorCqs2021), con la extensión de los logs.
        ''' </summary>
        Public Sub New(ByVal paramNombreFichero As String)
            Me.New(GenerarNombreFichero(paramNombreFichero))
        End Sub

        Public Sub New(ByVal paramFicheroLog As System.IO.FileInfo)
            Dim nombreLog As New NomFic.NombreDeFichero2020(paramFicheroLog)
            Dim nombreBak As NomFic.NombreDeFichero2020 = Nothing
            Dim copiaRealizada As Boolean = False
            Try
                System.IO.Directory.CreateDirectory(paramFicheroLog.DirectoryName)
                If System.IO.File.Exists(paramFicheroLog.FullName) Then
                    nombreBak = New NomFic.NombreDeFichero2020(New System.IO.FileInfo(NomFic.UtilExtension.CambiarLaExtension(nombreLog, "bak")))
                    System.IO.File.Copy(paramFicheroLog.FullName, nombreBak.FullName, True)
                    copiaRealizada = True
                End If
                campoEscritor = New System.IO.StreamWriter(paramFicheroLog.FullName, False, System.Text.Encoding.UTF8) With {.AutoFlush = True}
            Catch ex As Exception
                Throw New LogSencillo2020Exception(nombreLog, nombreBak, copiaRealizada, EXTENSION_POR_DEFECTO, campoEscritor, "No se puede crear el fichero del log", ex)
            End Try
        End Sub

        Private Shared Function GenerarNombreFichero(ByVal paramNombreFichero As String) As System.IO.FileInfo
            Using generador As NomFic.NombreFicheroGeneradorCqs2021 = NomFic.NombreFicheroGeneradorCqs2021.Create(paramNombreFichero, EXTENSION_POR_DEFECTO)
                generador.ExecuteTrabajo()
                Return generador.NombreFicheroFileInfo
            End Using
        End Function

        Private Sub Escribir(ByVal paramTexto As String)
            SyncLock campoCandado
                If campoEscritor IsNot Nothing Then campoEscritor.WriteLine(paramTexto)
            End SyncLock
        End Sub

        Public Sub WriteEntry(ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
            Escribir(paramTextoDelEvento)
        End Sub

        Public Sub WriteEntry(ByVal paramFormato As String, ByVal ParamArray ParamArgs As Object()) Implements ILogSencillo2020.WriteEntry
            Escribir(String.Format(System.Globalization.CultureInfo.CurrentCulture, paramFormato, ParamArgs))
        End Sub

        ''' <summary>
        ''' La localización es "Clase | Método" del llamador.
        ''' </summary>
        Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramFormato As String, ByVal ParamArray paramArgs As Object()) Implements ILogSencillo2020.WriteEntry
            Dim llamador As System.Reflection.MethodBase = New StackFrame(1).GetMethod
            WriteEntry(New LineaLog2020(paramEntryType, $"{llamador.DeclaringType.Name} | {llamador.Name}", String.Format(System.Globalization.CultureInfo.CurrentCulture, paramFormato, paramArgs)))
        End Sub

        Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
            WriteEntry(New LineaLog2020(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento))
        End Sub

        Public Sub WriteEntryAsyncrono(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntryAsyncrono
            WriteEntryAsyncrono(New LineaLog2020(paramEntryType, paramLocalizacionDelEvento, paramTextoDelEvento))
        End Sub

        ''' <summary>
        ''' La localización es el nombre del fichero fuente del llamador, sin extensión.
        ''' </summary>
        Public Sub WriteEntryInfo(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo
            WriteEntry(MyEventLogEntryType.Information, System.IO.Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora), paramTextoDelEvento)
        End Sub

        Public Sub WriteEntryError(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError
            WriteEntry(MyEventLogEntryType.Error, System.IO.Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora), paramTextoDelEvento)
        End Sub

        Public Sub WriteEntryWarning(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning
            WriteEntry(MyEventLogEntryType.Warning, System.IO.Path.GetFileNameWithoutExtension(paramRutaCompletaClaseLlamadora), paramTextoDelEvento)
        End Sub

        Public Sub WriteEntry(ByVal paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry
            Escribir(paramLineaLog.ToString)
        End Sub

        ''' <summary>
        ''' Las entradas asíncronas se escriben en orden, una tras otra; Close espera a la última.
        ''' </summary>
        Public Sub WriteEntryAsyncrono(ByVal paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntryAsyncrono
            SyncLock campoCandado
                campoUltimaEscritura = campoUltimaEscritura.ContinueWith(Sub(t) WriteEntry(paramLineaLog))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Cierra el fichero; las entradas posteriores ya no se escriben.
        ''' </summary>
        Public Sub Close() Implements ILogSencillo2020.Close
            campoUltimaEscritura.Wait()
            SyncLock campoCandado
                If campoEscritor IsNot Nothing Then campoEscritor.Dispose()
                campoEscritor = Nothing
            End SyncLock
        End Sub

        Public Sub Dispose() Implements ILogSencillo2020.Dispose, IDisposable.Dispose
            Close()
        End Sub

    End Class


    ''' <summary>
    ''' Clase para crear las excepciones del Log
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class LogSencillo2020Exception
        Inherits Exception

        ''' <summary>
        ''' Keeps this initial text unless the seven-argument constructor runs; that constructor
        ''' assigns whatever it receives, so Nothing or an empty string replaces it too.
        ''' </summary>
        Public Property ExtensionPorDefecto As String = "LandavelLog"
        ''' <summary>
        ''' Starts as NombreDeFichero2020.CreateNew and is replaced only when the seven-argument
        ''' constructor receives a log name that is not Nothing.
        ''' </summary>
        Public Property NombreDeFicheroLogUsado As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020 = Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020.CreateNew
        ''' <summary>
        ''' Same rule as NombreDeFicheroLogUsado: a Nothing backup name leaves the initial value in
        ''' place.
        ''' </summary>
        Public Property NombreCompletoFicheroBack As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020 = Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020.CreateNew
        ''' <summary>
        ''' False unless the seven-argument constructor sets it. This class adds nothing to
        ''' SerializationInfo, so after deserialization all four properties hold their initial
        ''' values again.
        ''' </summary>
        Public Property SemaforoCopiaSeguridadRealizada As Boolean

        ''' <summary>
        ''' Devuelve un string con un mensaje descriptivo del error producido en la clase LogSencillo2020Exception
        ''' </summary>
        ''' <param name="paramNombreFicheroLog"></param>
        ''' <param name="paramNombreFicheroBak"></param>
        ''' <param name="paramSemaforoCopiaSeguridadRealizada"></param>
        ''' <param name="paramExtensionPorDefecto"></param>
        ''' <param name="paramObjetoEscritor"></param>
        ''' <param name="paramMessageDeError"></param>
        ''' <param name="paramExcepcion">Es siempre el Inner Exception asi que puede estar vacío</param>
        ''' <returns></returns>
        Private Shared Function ComponerMensajeERROR(ByVal paramNombreFicheroLog As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020, ByVal paramNombreFicheroBak As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020, ByVal paramSemaforoCopiaSeguridadRealizada As Boolean, ByVal paramExtensionPorDefecto As String, ByVal paramObjetoEscritor As System.IO.StreamWriter, ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception) As String
            ' Builds the whole Message text. It is Shared because the constructors call it inside
            ' MyBase.New, before any instance member can be used. Sections are split by "----"
            ' lines and the text ends with "/ Eof".
            Using Sw As System.IO.StringWriter = New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                Sw.WriteLine("----")
                ' GetCurrentMethod is this Shared function, so the name printed is always
                ' LogSencillo2020Exception, even when a derived type is thrown.
                Sw.WriteLine("Error [{0}]", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name)
                ' Local time in the full "F" pattern of the current culture, taken when the
                ' exception is constructed.
                Sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                Sw.WriteLine("Se ha producido un error en el proceso escribir el LOG")
                Sw.WriteLine("----")

                'Valores de trabajo
                Sw.WriteLine("Valores de trabajo de la clase")
                ' Each file name has three outcomes: Nothing, IsEmpty or its FullName. IsEmpty is
                ' tested first, so FullName is read only from a name that is not empty.
                If paramNombreFicheroLog Is Nothing Then
                    Sw.WriteLine("Nombre Fichero LOG [{0}]", " Tiene un valor NULL")
                Else
                    If paramNombreFicheroLog.IsEmpty Then
                        Sw.WriteLine("Nombre Fichero LOG [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                    Else
                        Sw.WriteLine("Nombre Fichero LOG [{0}]", paramNombreFicheroLog.FullName)
                    End If
                End If
                If paramNombreFicheroBak Is Nothing Then
                    Sw.WriteLine("Nombre Fichero BAK [{0}]", " Tiene un valor NULL")
                Else
                    If paramNombreFicheroBak.IsEmpty Then
                        Sw.WriteLine("Nombre Fichero BAK [{0}]", "Esta declarado pero su variable interna FileInfo tiene un valor NULL")
                    Else
                        Sw.WriteLine("Nombre Fichero BAK [{0}]", paramNombreFicheroBak.FullName)
                    End If
                End If
                Sw.WriteLine("Semáforo Copia Seguridad [{0}]", paramSemaforoCopiaSeguridadRealizada)
                ' Printed as received; Nothing and an empty string both leave the brackets empty.
                Sw.WriteLine("Extension Por Defecto    [{0}]", paramExtensionPorDefecto)
                ' Only whether a writer exists is reported; the writer itself is not read or
                ' touched.
                If paramObjetoEscritor Is Nothing Then
                    Sw.WriteLine("El Objeto StreamWriter   [{0}]", "En NULL")
                Else
                    Sw.WriteLine("El Objeto StreamWriter   [{0}]", "Si esta creado")
                End If
                Sw.WriteLine("----")

                'Mensaje de error del usuario controlado por una PreCondición
                If Not String.IsNullOrWhiteSpace(paramMessageDeError) Then
                    Sw.WriteLine("Mensaje de error:")
                    Sw.WriteLine(paramMessageDeError)
                Else
                    Sw.WriteLine("Sin mensaje de error del usuario")
                End If
                Sw.WriteLine("----")

                'Mensaje Exception si alguien ha llamado a esta clase con el parametro Excepcion con valor distinto a NULO
                If paramExcepcion IsNot Nothing Then
                    Sw.WriteLine("Mensaje de error del sistema (InnerException):")
                    If paramExcepcion.GetType Is Nothing Then
                        Sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        Sw.WriteLine("GetType: [{0}]", paramExcepcion.GetType.ToString)
                    End If

                    ' Only the type and Message are written; its stack trace and its own
                    ' InnerException are not part of the text.
                    Sw.WriteLine("Message del sistema:")
                    Sw.WriteLine("{0}", paramExcepcion.Message)
                Else
                    Sw.WriteLine("Sin mensaje de error del sistema (InnerException)")
                End If
                Sw.WriteLine("/ Eof")
                Sw.Flush()

                'Devolver resultado
                Return Sw.ToString
            End Using
        End Function


        ''' <summary>
        ''' Crea el nuevo tipo de excepción.
        ''' (Protegido) No se puede crear el tipo sin añadir un mensaje
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            ' Only the fixed message is set; every property keeps its initial value.
            MyBase.New("Se ha producido un error en el proceso escribir el LOG")
        End Sub

        ''' <summary>
        ''' Excepción lanzada en el controlador.
        ''' </summary>
        Public Sub New(ByVal paramNombreFicheroLog As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020, ByVal paramNombreFicheroBak As Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFichero2020, ByVal paramSemaforoCopiaSeguridadRealizada As Boolean, ByVal paramExtensionPorDefecto As String, ByVal paramObjetoEscritor As System.IO.StreamWriter,
                       ByVal paramMessageDeError As String, ByVal paramExcepcion As Exception)
            ' MyBase.New must come first, so the message is composed from the arguments before
            ' they are stored below. paramExcepcion only appears as text: it is not passed to the
            ' base constructor, so InnerException stays Nothing.
            MyBase.New(ComponerMensajeERROR(paramNombreFicheroLog, paramNombreFicheroBak, paramSemaforoCopiaSeguridadRealizada, paramExtensionPorDefecto, paramObjetoEscritor, paramMessageDeError, paramExcepcion))

            'Guardamos los valores de trabajo
            If paramNombreFicheroLog IsNot Nothing Then Me.NombreDeFicheroLogUsado = paramNombreFicheroLog.Clone
            If paramNombreFicheroBak IsNot Nothing Then Me.NombreCompletoFicheroBack = paramNombreFicheroBak.Clone
            Me.SemaforoCopiaSeguridadRealizada = paramSemaforoCopiaSeguridadRealizada
            ' Assigned without any check, so Nothing or an empty string replaces the initial
            ' extension.
            Me.ExtensionPorDefecto = paramExtensionPorDefecto
        End Sub

        ''' <summary>
        ''' Excepción lanzada en el controlador.
        ''' </summary>
        Public Sub New(ByVal paramInnerException As Exception)
            ' paramInnerException must not be Nothing: its Message is read here and would throw
            ' NullReferenceException before this exception exists. Its Message appears twice in
            ' the text, as the user message and as the system message. All properties keep their
            ' initial values.
            MyBase.New(ComponerMensajeERROR(Nothing, Nothing, False, String.Empty, Nothing, paramInnerException.Message, paramInnerException))
        End Sub

        ''' <summary>
        ''' Constructor para la deserialización.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            ' Restores only what the base Exception stored.
            MyBase.New(info, context)
        End Sub


    End Class


    ''' <summary>
    ''' Clase con todas las firmas NULL.
    ''' Sirven para poder realizar pruebas de clases que invocan a Log2020
    ''' sin necesidad de encimar cada vez que se invoca el Log2020 para
    ''' no tener que esperar por el ancho de banda de red
    ''' Además las entradas de log REALES aparecen el el dataGrid , con esta clase NO,
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class LogSencillo2020Null
        Implements ILogSencillo2020, IDisposable

        ''' <summary>
        ''' El nombre del cliente (Fichero) que ejecuta esta clase y que tiene que escribir en el LOG
        ''' </summary>
        Public Property ZClienteQueEjecutaEsteLog As String Implements ILogSencillo2020.ZClienteQueEjecutaEsteLog


        ''' <summary>
        ''' Every ILogSencillo2020 member of this class returns without doing anything, so the calls
        ''' can be made in any order, with any arguments, and after Dispose.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada neutra en el objeto log
        ''' </summary>
        ''' <param name="paramTextoDelEvento">Texto a escribir.</param>
        ''' <remarks></remarks>
        Public Sub WriteEntry(ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada en el objeto log
        ''' </summary>
        ''' <param name="paramEntryType">Tipo de la entrada en el Log</param>
        ''' <param name="paramFormato">Formatoa a usar en la entrada</param>
        ''' <param name="paramArgs">Argumentos que se integraran en el formato.</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (INFO,WARNING,ERROR) se escribirá el mensaje
        ''' con el formato paramFormato y los argumentos paramArgs.
        ''' A continuación del texto con el mensaje se escribirá el "Nombre de la Clase | Nombre del Método"
        ''' del llamador.
        ''' </remarks>
        Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramFormato As String, ByVal ParamArray paramArgs As Object()) Implements ILogSencillo2020.WriteEntry
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada neutra en el objeto log
        ''' </summary>
        ''' <param name="paramFormato">Formato a usar.</param>
        ''' <param name="ParamArgs">Argumentos</param>
        ''' <remarks></remarks>
        Public Sub WriteEntry(ByVal paramFormato As String, ByVal ParamArray ParamArgs As Object()) Implements ILogSencillo2020.WriteEntry
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada en el objeto log
        ''' </summary>
        ''' <param name="paramEntryType">Tipo de la entrada en el Log</param>
        ''' <param name="paramLocalizacionDelEvento">Nombre de la clase | Nombre del método que genera la entrada en el Log.</param>
        ''' <param name="paramTextoDelEvento">Texto a escribir.</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (INFO,WARNING,ERROR) se escribirá el mensaje.
        ''' Para el caso de versión RELEASE se añadirán dos tabuladores (\t\t) con el nombre de la clase
        ''' y el nombre del método, para facilitar la lectura del Log, y debajo el mensaje a grabar.
        ''' Para el caso de versión DEBUG se añadirán:
        ''' -Fecha/Hora local formato 'F'
        ''' -Fecha/Hora UTC formato 'F'
        ''' -Localización
        ''' -Mensaje.
        ''' </remarks>
        Public Sub WriteEntry(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntry
        End Sub


        ''' <summary>
        ''' Escribir una nueva entrada en el objeto log. Escritura asíncrona
        ''' </summary>
        ''' <param name="paramEntryType">Tipo de la entrada en el Log</param>
        ''' <param name="paramLocalizacionDelEvento">Nombre de la clase | Nombre del método que genera la entrada en el Log.</param>
        ''' <param name="paramTextoDelEvento">Texto a escribir.</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (INFO,WARNING,ERROR) se escribirá el mensaje.
        ''' Para el caso de versión RELEASE se añadirán dos tabuladores (\t\t) con el nombre de la clase
        ''' y el nombre del método, para facilitar la lectura del Log, y debajo el mensaje a grabar.
        ''' Para el caso de versión DEBUG se añadirán:
        ''' -Fecha/Hora local formato 'F'
        ''' -Fecha/Hora UTC formato 'F'
        ''' -Localización
        ''' -Mensaje.
        ''' </remarks>
        Public Sub WriteEntryAsyncrono(ByVal paramEntryType As MyEventLogEntryType, ByVal paramLocalizacionDelEvento As String, ByVal paramTextoDelEvento As String) Implements ILogSencillo2020.WriteEntryAsyncrono
        End Sub


        ''' <summary>
        ''' Escribir una nueva entrada con un evento de INFORMACIÓN
        ''' </summary>
        ''' <param name="paramTextoDelEvento">Texto a escribir</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (INFO) se escribirá el mensaje.
        ''' Para el caso de versión RELEASE se añadirán dos tabuladores (\t\t) con el nombre de la clase
        ''' y el nombre del método, para facilitar la lectura del Log, y debajo el mensaje a grabar.
        ''' Para el caso de versión DEBUG se añadirán:
        ''' -Fecha/Hora local formato 'F'
        ''' -Fecha/Hora UTC formato 'F'
        ''' -Localización
        ''' -Mensaje.
        ''' </remarks>
        Public Sub WriteEntryInfo(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryInfo
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada con un evento de ERROR
        ''' </summary>
        ''' <param name="paramTextoDelEvento">Texto a escribir</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (ERROR) se escribirá el mensaje.
        ''' Para el caso de versión RELEASE se añadirán dos tabuladores (\t\t) con el nombre de la clase
        ''' y el nombre del método, para facilitar la lectura del Log, y debajo el mensaje a grabar.
        ''' Para el caso de versión DEBUG se añadirán:
        ''' -Fecha/Hora local formato 'F'
        ''' -Fecha/Hora UTC formato 'F'
        ''' -Localización
        ''' -Mensaje.
        ''' </remarks>
        Public Sub WriteEntryError(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryError
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada con un evento de WARNING
        ''' </summary>
        ''' <param name="paramTextoDelEvento">Texto a escribir</param>
        ''' <remarks>
        ''' Se añadira una línea vacía entre la última entrada y el principio de ésta.
        ''' A continuación de la etiqueta del entryType (WARNING) se escribirá el mensaje.
        ''' Para el caso de versión RELEASE se añadirán dos tabuladores (\t\t) con el nombre de la clase
        ''' y el nombre del método, para facilitar la lectura del Log, y debajo el mensaje a grabar.
        ''' Para el caso de versión DEBUG se añadirán:
        ''' -Fecha/Hora local formato 'F'
        ''' -Fecha/Hora UTC formato 'F'
        ''' -Localización
        ''' -Mensaje.
        ''' </remarks>
        Public Sub WriteEntryWarning(ByVal paramTextoDelEvento As String, <CallerFilePath()> Optional ByVal paramRutaCompletaClaseLlamadora As String = Nothing) Implements ILogSencillo2020.WriteEntryWarning
        End Sub

        ''' <summary>
        ''' Escribir una nueva entrada con una línea de Log2020
        ''' </summary>
        ''' <param name="paramLineaLog">Línea a escribir</param>
        Public Overridable Sub WriteEntry(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntry
        End Sub


        ''' <summary>
        ''' Escribir de forma Asincrona una nueva entrada con una línea de Log2020
        ''' </summary>
        ''' <param name="paramLineaLog">Línea a escribir</param>
        Public Overridable Sub WriteEntryAsyncrono(paramLineaLog As LineaLog2020) Implements ILogSencillo2020.WriteEntryAsyncrono
        End Sub


        ''' <summary>
        ''' Liberar recursos del Log.
        ''' Debería hacerse cargo de realizar todas las operaciones de borrado de este objeto
        ''' Cierreanbre de ficheros y flush del buffer (Guaradar en fichero).
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Close() Implements ILogSencillo2020.Close
        End Sub

#Region "IDisposable Support"
        ''' <summary>
        ''' Only clears ZClienteQueEjecutaEsteLog. The flag is ignored and nothing else is held, so
        ''' repeated calls do the same thing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ZClienteQueEjecutaEsteLog = Nothing
        End Sub

        ''' <summary>
        ''' Liberar recursos del Log.
        ''' Debería hacerse cargo de realizar todas las operaciones de borrado de este objeto
        ''' Cierreanbre de ficheros y flush del buffer (Guaradar en fichero).
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            System.GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' The ILogSencillo2020.Dispose route reaches the same cleanup as IDisposable.Dispose but
        ''' does not call GC.SuppressFinalize.
        ''' </summary>
        Private Sub ILogSencillo2020_Dispose() Implements ILogSencillo2020.Dispose
            Dispose(True)
        End Sub
#End Region

    End Class



End Namespace
