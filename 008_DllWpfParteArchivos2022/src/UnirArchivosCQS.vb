' Joins the numbered parts of a previously split file back into one file, and can check the result
' against an MD5 value read from an INI memento named after the split process. A constructor fixes
' three things: the folder that holds the parts, part zero, and the output folder. ExecuteTrabajo
' then passes them to UnirTrozos, which validates them and appends parts 0, 1, 2… to the output
' until the next index is missing. While it runs, UnirTrozos reports progress, writes a log and
' leaves its outcome in TaskStatus, IsBusy and the two validation results. When checking is on,
' the recovered file is hashed through the NombreFicheroOriginalRecuperadoFI setter, and the
' original hash and its flag are loaded by LoadMementoProcesoPartir. Reset clears the state, and
' every constructor runs it before filling in the paths.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Dll_Wpf_UC_Libreria_2020.Util.Dialog
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Task

''' <summary>
''' Holds the configuration and the results of one join. The three path properties have no setters
''' and Reset sets them to Nothing, so the usual pattern is one instance per join, built with the
''' constructor that matches the inputs at hand.
''' </summary>
Public Class UnirArchivosCQS
    Inherits VariablesTaskBase

    ''' <summary>
    ''' Pongo una constante para que me indique si se debe o no generar el fichero Log
    ''' </summary>
    Const ESCRIBO_EL_INFORME_LOG = True
    ''' <summary>
    ''' GetCurrentMethod here runs inside this class's constructor code, so DeclaringType is always
    ''' UnirArchivosCQS and the log name is "InformeLog" followed by that class name, even for a
    ''' derived instance.
    ''' </summary>
    ReadOnly NOMBRE_FICHERO_LOG As String = "InformeLog" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

    ''' <summary>
    ''' UnirTrozos creates this at the start of each run, either as a real log or as the
    ''' LogSencillo2020Null object, so the many WriteEntry calls need no checks. Every exit path of
    ''' that method closes and disposes it.
    ''' </summary>
    Dim LogProceso As ILogSencillo2020

    ''' <summary>
    ''' Si esta propiedad vale TRUE se escribe el Log del proceso en curso
    ''' </summary>
    ''' <returns></returns>
    Public Property SeEscribeElLog As Boolean = ESCRIBO_EL_INFORME_LOG

#Region "Variables que se usan para las propiedades públicas de la clase"
    ''' <summary>
    ''' Only the constructors assign this field, and Reset and Dispose set it to Nothing. UnirTrozos
    ''' receives it through ExecuteTrabajo as the folder where the joined file is written, and
    ''' creates the folder if it does not exist.
    ''' </summary>
    Dim campoDirectorioDondeSeMontaElFicheroDI As DirectoryInfo

    ''' <summary>
    ''' Directorio donde se va a montar el fichero original
    ''' </summary>
    Public ReadOnly Property DirectorioDondeSeMontaElFicheroDI As DirectoryInfo
        Get
            Return campoDirectorioDondeSeMontaElFicheroDI
        End Get
    End Property

    ''' <summary>
    ''' UnirTrozos does not search this folder for parts; it uses part zero's own Directory. The
    ''' field matters to the memento methods, which build the INI file names from it, and to
    ''' constructors 2 and 3, which search it for a part.
    ''' </summary>
    Dim campoDirectorioConLosFicherosMultipartDI As DirectoryInfo

    ''' <summary>
    ''' Directorio donde están los [ficheros multipart]
    ''' </summary>
    Public ReadOnly Property DirectorioConLosFicherosMultipartDI As DirectoryInfo
        Get
            Return campoDirectorioConLosFicherosMultipartDI
        End Get
    End Property

    ''' <summary>
    ''' Must exist and have a length above zero, or UnirTrozos faults. Only its name is used to
    ''' derive the original file name, and its Directory is the folder where the numbered parts are
    ''' looked up.
    ''' </summary>
    Dim campoNombreFichero00MultipartFI As FileInfo

    ''' <summary>
    ''' Fichero cero, el que tiene todos los cero de todas las partes, el primer fichero multipart
    ''' </summary>
    Public ReadOnly Property NombreFichero00MultipartFI As FileInfo
        Get
            Return campoNombreFichero00MultipartFI
        End Get
    End Property

    ''' <summary>
    ''' Setting a new path does more than store it: the setter also computes the file's MD5 right
    ''' away, so the file must already exist on disk when it is assigned.
    ''' </summary>
    Public Property NombreFicheroOriginalRecuperadoFI As FileInfo
        Get
            Return campoFicheroOriginalRecuperadoFI
        End Get
        Set(value As FileInfo)
            ' Assigning Nothing is ignored, so the previous file and its hash both stay in place.
            If value Is Nothing Then Exit Property
            ' The full paths are compared after ToUpper, so "C:\A.TXT" and "c:\a.txt" count as the
            ' same file and the hash is not computed again. That is why UnirTrozos sets the field
            ' to Nothing before it assigns the property.
            If campoFicheroOriginalRecuperadoFI Is Nothing OrElse Not String.Equals(campoFicheroOriginalRecuperadoFI.FullName.ToUpper, value.FullName.ToUpper) Then
                campoFicheroOriginalRecuperadoFI = value
                ' Reading Result blocks the calling thread until the hash is ready. If the hashing
                ' task fails, Result throws an AggregateException, and the field below then keeps
                ' its old value.
                Dim Resultado As System.Threading.Tasks.Task(Of String) = ParteArchivosFuncionesComunes.CalculoHasAsync(value)
                campoValorHashMd5FicheroOriginalRecuperado = Resultado.Result
            End If
        End Set
    End Property

    Dim campoFicheroOriginalRecuperadoFI As FileInfo

    ''' <summary>
    ''' Filled by the property setter, or by the fallback in UnirTrozos when it is still empty after
    ''' the setter ran. Reset sets it to String.Empty, and ToInforme treats null, empty and white
    ''' space the same way.
    ''' </summary>
    Dim campoValorHashMd5FicheroOriginalRecuperado As String

    ''' <summary>
    ''' Private, and filled only by LoadMementoProcesoPartir from the split process's INI file. When
    ''' the key is missing, the value is String.Empty.
    ''' </summary>
    Private ReadOnly Property ValorHashMd5FicheroOriginal As String
        Get
            Return campoValorHashMd5FicheroOriginal
        End Get
    End Property
    Dim campoValorHashMd5FicheroOriginal As String

    ''' <summary>
    ''' Set only by LoadMementoProcesoPartir. Reset does not touch the field behind it, so it keeps
    ''' whatever the last memento load gave it.
    ''' </summary>
    Public ReadOnly Property SeHaCalculadoElValorHashFicheroOriginal As Boolean
        Get
            Return campoSeHaCalculadoElValorHashFicheroOriginal
        End Get
    End Property
    Dim campoSeHaCalculadoElValorHashFicheroOriginal As Boolean


    ''' <summary>
    ''' This is the value UnirTrozos compares, ignoring case, with the original hash when checking
    ''' is on.
    ''' </summary>
    Public ReadOnly Property ValorHashMd5FicheroOriginalRecuperado As String
        Get
            Return campoValorHashMd5FicheroOriginalRecuperado
        End Get
    End Property

    ''' <summary>
    ''' Esta propiedad indica si se tiene que comprobar  o no el fichero recuperado 
    ''' utilizando el MD5 <br/>
    ''' Por defecto está definida a [FALSO]
    ''' </summary>
    ''' <returns></returns>
    Public Property SeCompruebaElFicheroRecuperado As Boolean = False

    ''' <summary>
    ''' Devuelve el estado de la comprobación del fichero original <br/>
    ''' si todo ha ido bien valdrá TRUE
    ''' </summary>
    ''' <returns></returns>
    Public Property ResultadoComprobacionFicheroRecuperadoValidacion As ValidationResult

#End Region

#Region "Nombres de los elementos registrados, para guardar el memento (como informes en archivos INI)"

    ''' <summary>
    ''' These four keys are written by SaveMementoProcesoUnir in the section named after this class.
    ''' The part zero key stores only the file name, while the other three store full paths.
    ''' </summary>
    Const DIRECTORIO_DONDE_SE_MONTA_EL_fICHERO = "DirectorioDondeSeMontaElFichero"
    Const DIRECTORIO_CON_LOS_FICHEROS_MULTIPART = "DirectorioConLosFicherosMultipartDI"
    Const NOMBRE_FICHERO_0000_MULTIPART = "NombreFichero0000Multipart"
    Const NOMBRE_FICHERO_ORIGINAL_RECUPERADO = "FicheroOriginalRecuperado"

    ''' <summary>
    ''' The recovered hash is written by SaveMementoProcesoUnir. The last two keys are only read, by
    ''' LoadMementoProcesoPartir, from the INI file of the split process in the section named after
    ''' PartirArchivosCQS.
    ''' </summary>
    Const VALOR_MD5_FICHERO_RECUPERADO = "ValorHashMd5FicheroOriginalRecuperado"
    Const VALOR_MD5_FICHERO_ORIGINAL = "ValorHashMd5FicheroOriginal"
    Const SE_CALCULA_VALOR_HASH_FICHERO_ORIGINAL = "SeCalculaElValorHashFicheroOriginal"

#End Region

    ''' <summary>
    ''' Constructor de la clase que configura algunos valores de trabajo <br/>
    ''' Este constructor solo se puede usar desde this New (está declarado protected) <br/>
    ''' </summary>
    Protected Sub New()
        ' The base constructor runs first, so Reset's call to MyBase.Reset acts on a base object
        ' that is already built. Reset then sets every field of this class to its empty value.
        Call MyBase.New()

        Reset()

    End Sub

    ''' <summary>
    ''' Returns an instance with all paths set to Nothing. It is only useful as a placeholder:
    ''' ExecuteTrabajo on it ends at once as Faulted, because the output folder is Nothing.
    ''' </summary>
    Public Shared Function CreateNew() As UnirArchivosCQS
        Return New UnirArchivosCQS
    End Function

    ''' <summary>
    ''' Constructor de la class-< br/>
    ''' </summary>
    ''' <param name="paramObjPartirArchivos">Objeto de la clase [UnirArchivosCQS]</param>
    Public Sub New(paramObjPartirArchivos As UnirArchivosCQS)
        ' The source's two folders, its part zero and its recovered file must all be non-null,
        ' because FullName is read from each one. The copies are new Info objects built from the
        ' same paths.
        Me.New()

        campoDirectorioDondeSeMontaElFicheroDI = New DirectoryInfo(paramObjPartirArchivos.campoDirectorioDondeSeMontaElFicheroDI.FullName)
        campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramObjPartirArchivos.campoDirectorioConLosFicherosMultipartDI.FullName)
        campoNombreFichero00MultipartFI = New FileInfo(paramObjPartirArchivos.campoNombreFichero00MultipartFI.FullName)

        campoFicheroOriginalRecuperadoFI = New FileInfo(paramObjPartirArchivos.campoFicheroOriginalRecuperadoFI.FullName)

        ' Only the two hash strings are copied as well. The hash flag,
        ' SeCompruebaElFicheroRecuperado and SeEscribeElLog keep the values given by Reset and the
        ' initializers, not the source's values.
        campoValorHashMd5FicheroOriginalRecuperado = paramObjPartirArchivos.campoValorHashMd5FicheroOriginalRecuperado

        campoValorHashMd5FicheroOriginal = paramObjPartirArchivos.campoValorHashMd5FicheroOriginal

    End Sub

    ''' <summary>
    ''' Constructor de la clase - 1ª <br/>
    ''' El objetivo es poder generar un fichero
    ''' </summary>
    ''' <param name="paramDirectorioDondeSeMontaElFicheroDI">Directorio donde se va a montar el fichero</param>
    ''' <param name="paramNombreFichero00MultipartFI">Fichero que contiene los ceros del proceso multipart</param>
    Public Sub New(paramDirectorioDondeSeMontaElFicheroDI As DirectoryInfo, paramNombreFichero00MultipartFI As FileInfo)
        Me.New()

        ' The output folder need not exist yet; UnirTrozos creates it when the run starts.
        campoDirectorioDondeSeMontaElFicheroDI = New DirectoryInfo(paramDirectorioDondeSeMontaElFicheroDI.FullName)

        campoNombreFichero00MultipartFI = New FileInfo(paramNombreFichero00MultipartFI.FullName)

        ' The parts folder is always part zero's own folder, so parts kept elsewhere cannot be
        ' named with this constructor.
        campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramNombreFichero00MultipartFI.Directory.FullName)

    End Sub

    ''' <summary>
    ''' Constructor de la Class - 2ª <br/>
    ''' Este constructor obliga a que la carpeta de entrada solo tenga "un grupo de multiparts" <br/>
    ''' de <u>UN SOLO</u> fichero
    ''' </summary>
    ''' <param name="paramDirectorioDondeSeMontaElFicheroDI"></param>
    ''' <param name="paramDirectorioConLosFicherosMultipartDI"></param>
    Public Sub New(paramDirectorioDondeSeMontaElFicheroDI As DirectoryInfo, paramDirectorioConLosFicherosMultipartDI As DirectoryInfo)

        Me.New()

        campoDirectorioDondeSeMontaElFicheroDI = New DirectoryInfo(paramDirectorioDondeSeMontaElFicheroDI.FullName)

        campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramDirectorioConLosFicherosMultipartDI.FullName)


        '''' Como hay varios NombreFichero00Multipart, me quedo con el primero
        campoNombreFichero00MultipartFI = Nothing
        ' The first file whose extension equals ExtensionMultipart, ignoring case, is taken in the
        ' order EnumerateFiles yields them, so it may be any part of the group. That still works
        ' because the original name is derived by cutting a fixed-length suffix, and the join
        ' always restarts from index 0.
        For Each item In paramDirectorioConLosFicherosMultipartDI.EnumerateFiles
            If String.Equals(item.Extension.ToUpper, ParteArchivosFuncionesComunes.ExtensionMultipart.ToUpper) Then
                campoNombreFichero00MultipartFI = item
                Exit For
            End If
        Next

        ' A folder with no matching file fails here, during construction, instead of later in
        ' UnirTrozos.
        If campoNombreFichero00MultipartFI Is Nothing Then
            Throw New System.IO.FileNotFoundException(String.Format(" PROBLEMA - No he encontrado ningún fichero [Multipart] en el directorio [{0}]", paramDirectorioConLosFicherosMultipartDI.FullName))
        End If


    End Sub

    ''' <summary>
    ''' Constructor de la Class - 3ª <br/>
    ''' Este constructor obliga a que la carpeta de entrada solo tenga "un grupo de multiparts" <br/>
    ''' de <u>UN SOLO</u> fichero
    ''' </summary>
    ''' <param name="paramDirectorioConLosFicherosMultipartDI"></param>
    Public Sub New(paramDirectorioConLosFicherosMultipartDI As DirectoryInfo)

        Me.New()

        campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramDirectorioConLosFicherosMultipartDI.FullName)

        ' With this constructor the joined file is written into the same folder that holds the
        ' parts.
        campoDirectorioDondeSeMontaElFicheroDI = New DirectoryInfo(paramDirectorioConLosFicherosMultipartDI.FullName)

        '''' Como hay varios NombreFichero00Multipart, me quedo con el primero
        campoNombreFichero00MultipartFI = Nothing
        For Each item In paramDirectorioConLosFicherosMultipartDI.EnumerateFiles
            If String.Equals(item.Extension.ToUpper, ParteArchivosFuncionesComunes.ExtensionMultipart.ToUpper) Then
                campoNombreFichero00MultipartFI = item
                Exit For
            End If
        Next

        If campoNombreFichero00MultipartFI Is Nothing Then
            Throw New System.IO.FileNotFoundException(String.Format(" PROBLEMA - No he encontrado ningún fichero [Multipart] en el directorio [{0}]", paramDirectorioConLosFicherosMultipartDI.FullName))
        End If


    End Sub

    ''' <summary>
    ''' Constructor de la clase - 4ª <br/>
    ''' El objetivo es tener un constructor que me saque el directorio <br/>
    ''' donde se va a montar el fichero por el directorio donde han sido creados<br/>
    ''' los fichero Multiparts
    ''' </summary>
    ''' <param name="paramNombreFichero00MultipartFI"></param>
    Public Sub New(paramNombreFichero00MultipartFI As FileInfo)

        Me.New()

        ' Part zero decides both folders. Its directory becomes the source of the parts and also
        ' the place where the joined file is written.
        campoNombreFichero00MultipartFI = New FileInfo(paramNombreFichero00MultipartFI.FullName)

        campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(campoNombreFichero00MultipartFI.Directory.FullName)

        campoDirectorioDondeSeMontaElFicheroDI = New DirectoryInfo(campoNombreFichero00MultipartFI.Directory.FullName)


    End Sub

    ''' <summary>
    ''' Función que me saca a partir de un proceso multipart <br/>
    ''' el nombre del fichero original
    ''' </summary>
    ''' <param name="paramNombreFicheroMultipartFI"></param>
    ''' <returns></returns>
    Protected Shared Function ExtraerNombreFicheroOriginalDeUnaParteMultipart(paramNombreFicheroMultipartFI As FileInfo) As FileInfo
        ' Derives the original name from a part name in four steps. First it drops the extension,
        ' then it cuts as many trailing characters as PatronCeros has, whatever those characters
        ' are. Next it turns each SeparadorExtension back into a dot, and finally it removes a dot
        ' left at the end. Every part of one group therefore gives the same result.
        Dim nombreTemporal As String = System.IO.Path.GetFileNameWithoutExtension(paramNombreFicheroMultipartFI.FullName)

        '''' Quito los [ceros]
        nombreTemporal = nombreTemporal.Substring(0, nombreTemporal.Length - ParteArchivosFuncionesComunes.PatronCeros.Length)

        '''' Cambio separadores
        nombreTemporal = nombreTemporal.Replace(ParteArchivosFuncionesComunes.SeparadorExtension, ".")

        ' A stem that ends in the separator, as with an original that had no extension, would
        ' otherwise produce a name with a trailing dot.
        If nombreTemporal.EndsWith(".") Then nombreTemporal = nombreTemporal.Substring(0, nombreTemporal.Length - 1)

        ' The name has no folder, so the FileInfo resolves against the current directory. Callers
        ' use only its Name and combine that with the output folder.
        Dim resultado As New FileInfo(nombreTemporal)

        Return resultado

    End Function

    ''' <summary>
    ''' Clears the paths, the hashes and the check options, but leaves the hash flag and the log
    ''' object as they are. Because the paths have no setters, an instance that has been reset
    ''' cannot be run again usefully.
    ''' </summary>
    Public Overloads Sub Reset()
        Call MyBase.Reset()

        SeEscribeElLog = True

        '''' Borramos los campos
        campoDirectorioDondeSeMontaElFicheroDI = Nothing
        campoDirectorioConLosFicherosMultipartDI = Nothing
        campoNombreFichero00MultipartFI = Nothing
        campoFicheroOriginalRecuperadoFI = Nothing
        campoValorHashMd5FicheroOriginalRecuperado = String.Empty
        campoValorHashMd5FicheroOriginal = String.Empty

        SeCompruebaElFicheroRecuperado = False

        ' The check result starts as valid, so it reads as success until a run completes and
        ' replaces it.
        ResultadoComprobacionFicheroRecuperadoValidacion = ValidationResult.ValidResult


    End Sub

    ''' <summary>
    ''' Same as CreateNew: a fresh instance whose paths are all Nothing.
    ''' </summary>
    Public Shared Function Empty() As UnirArchivosCQS
        Return UnirArchivosCQS.CreateNew

    End Function

    ''' <summary>
    ''' Muestra informes del estado de los valores internos de la clase. <br/>
    ''' Se suele usar para depurar, o para generar los TXT de seguimiento / control
    ''' </summary>
    ''' <returns></returns>
    Public Function ToInforme() As String
        ' Builds a plain text dump of the paths and hashes, which UnirTrozos embeds in every error
        ' report. Each null or blank value is printed as a readable message instead of throwing.
        Dim Resultado As String

        Using sw As New StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("----")
            sw.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
            sw.WriteLine("Datos de esta clase")
            sw.WriteLine("------------------------------------")

            Dim TamañoCampoEntrada As Integer = 45
            ' This builds the pattern " - {0,-45} : [{1}]". Each label is also padded with dots to
            ' 45 characters. For example, "Directorio donde se monta el fichero " has 37
            ' characters and gets 8 dots, so all the colons line up in one column.
            Dim CampoConDatos As String = " - {0,-" & TamañoCampoEntrada.ToString & "} : [{1}]"

            '''' Directorio donde se monta el fichero
            If campoDirectorioDondeSeMontaElFicheroDI Is Nothing Then
                sw.WriteLine(CampoConDatos, "Directorio donde se monta el fichero ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor Null")
            Else
                sw.WriteLine(CampoConDatos, "Directorio donde se monta el fichero ".PadRight(TamañoCampoEntrada, "."c), campoDirectorioDondeSeMontaElFicheroDI.FullName)
            End If

            '''' Directorio con los ficheros Multipart
            If campoDirectorioConLosFicherosMultipartDI Is Nothing Then
                sw.WriteLine(CampoConDatos, "Directorio con los ficheros Multipart ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor Null")
            Else
                sw.WriteLine(CampoConDatos, "Directorio con los ficheros Multipart ".PadRight(TamañoCampoEntrada, "."c), campoDirectorioConLosFicherosMultipartDI.FullName)
            End If

            '''' Nombre fichero 0000 Multipart
            If campoNombreFichero00MultipartFI Is Nothing Then
                sw.WriteLine(CampoConDatos, "Nombre fichero 0000 Multipart ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor Null")
            Else
                ' The two folders are printed with their full path, while part zero and the
                ' recovered file are printed by name only.
                sw.WriteLine(CampoConDatos, "Nombre fichero 0000 Multipart ".PadRight(TamañoCampoEntrada, "."c), campoNombreFichero00MultipartFI.Name)
            End If

            '''' Fichero original recuperado
            If campoFicheroOriginalRecuperadoFI Is Nothing Then
                sw.WriteLine(CampoConDatos, "Fichero original recuperado ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor Null")
            Else
                sw.WriteLine(CampoConDatos, "Fichero original recuperado ".PadRight(TamañoCampoEntrada, "."c), campoFicheroOriginalRecuperadoFI.Name)
            End If


            If String.IsNullOrWhiteSpace(campoValorHashMd5FicheroOriginalRecuperado) Then
                sw.WriteLine(CampoConDatos, "Valor Hash Md5 fichero Original recuperado ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor [Null], [Empty] o [WhiteSpace]")
            Else
                sw.WriteLine(CampoConDatos, "Valor Hash Md5 fichero Original recuperado ".PadRight(TamañoCampoEntrada, "."c), campoValorHashMd5FicheroOriginalRecuperado)
            End If


            '''' Valor Hash Md5 del fichero original
            If String.IsNullOrWhiteSpace(campoValorHashMd5FicheroOriginal) Then
                sw.WriteLine(CampoConDatos, "Valor Hash Md5 fichero Original ".PadRight(TamañoCampoEntrada, "."c), "Tiene un valor [Null], [Empty] o [WhiteSpace]")
            Else
                sw.WriteLine(CampoConDatos, "Valor Hash Md5 fichero Original ".PadRight(TamañoCampoEntrada, "."c), campoValorHashMd5FicheroOriginal)
            End If


            sw.Flush()

            Resultado = sw.ToString()

        End Using

        Return Resultado

    End Function


    ''' <summary>
    ''' Función que une ficheros (previamente partidos en trozos) en un fichero único,
    ''' cuyo nombre es el fichero original
    ''' </summary>
    ''' <param name="paramDirectorioDondeSeMontaElFicheroDI">Directorio de salida, donde van a parar los ficheros generados</param>
    ''' <param name="paramNombreFichero00MultipartFI">Nombre del fichero que se va generar</param>
    Protected Overridable Sub UnirTrozos(paramDirectorioDondeSeMontaElFicheroDI As DirectoryInfo, paramNombreFichero00MultipartFI As FileInfo)
        ' Runs the whole join. It first checks the inputs: the output folder must not be Nothing,
        ' and part zero must not be Nothing, must exist and must not be empty; each failure writes
        ' a report, sets Faulted and returns. Then it appends the numbered parts to the output
        ' file, optionally checks the MD5 and writes a summary. Cancellation and exceptions also
        ' leave a report in ResultadoValidacion and set TaskStatus.
        Dim ResultadoTxtTrabajo As String


        ' The null log object keeps every later WriteEntry call valid when logging is turned off.
        If SeEscribeElLog Then
            LogProceso = New LogSencillo2020(NOMBRE_FICHERO_LOG)
            LogProceso.ZClienteQueEjecutaEsteLog = String.Format("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        Else
            LogProceso = New LogSencillo2020Null
        End If
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry(" Este proceso une (todos) los trozos (ficheros multipart) en los que (previamente) ")
        LogProceso.WriteEntry(" se ha partido un fichero en un fichero nuevo, idéntico al original")
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry("--------")

        '''' Inicializamos la propiedad [ResultadoValidacion]
        ResultadoValidacion = New ValidationResult(True, "Finalizado sin problemas")

        '''' Inicializo la propiedad [TaskStatus]
        TaskStatus = TaskStatus.Created

        '''' Inicializo la propiedad [IsBusy]
        IsBusy = True


        ' The output folder is checked before part zero, so when both are Nothing only this error
        ' is reported.
        If paramDirectorioDondeSeMontaElFicheroDI Is Nothing Then

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                sw.WriteLine("----")

                sw.WriteLine("Valores de trabajo de la clase")
                sw.WriteLine(Me.ToInforme())

                sw.WriteLine("----")

                sw.WriteLine("Datos del error")
                sw.WriteLine("El directorio donde se va a montar el fichero tiene un valor [Null]")

                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()
                ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                TaskStatus = TaskStatus.Faulted
                IsBusy = False
                LogProceso.Close()
                LogProceso.Dispose()
                ' This early return skips the Close and Dispose at the end of the method, which is
                ' why the log is closed just above. The Using block still disposes the writer.
                Exit Sub

            End Using

        ElseIf Not paramDirectorioDondeSeMontaElFicheroDI.Exists Then
            ' A missing output folder is created before part zero is checked, so it remains on
            ' disk even when one of the checks below fails. Refresh updates the cached Exists
            ' value.
            paramDirectorioDondeSeMontaElFicheroDI.Create()
            paramDirectorioDondeSeMontaElFicheroDI.Refresh()

        End If


        ' Part zero is checked in three steps: Nothing, then not on disk, then zero bytes. Each
        ' step has its own message but follows the same fault path.
        If paramNombreFichero00MultipartFI Is Nothing Then

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                sw.WriteLine("----")

                sw.WriteLine("Valores de trabajo de la clase")
                sw.WriteLine(Me.ToInforme())

                sw.WriteLine("----")

                sw.WriteLine("Datos del error")
                sw.WriteLine("El nombre de fichero (Completo) del primer archivo [Multipart] tiene un valor [Null]")

                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()
                ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                TaskStatus = TaskStatus.Faulted
                IsBusy = False
                LogProceso.Close()
                LogProceso.Dispose()
                Exit Sub

            End Using

        ElseIf Not paramNombreFichero00MultipartFI.Exists Then

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                sw.WriteLine("----")

                sw.WriteLine("Valores de trabajo de la clase")
                sw.WriteLine(Me.ToInforme())

                sw.WriteLine("----")

                sw.WriteLine("Datos del error")
                sw.WriteLine("El nombre de fichero (Completo) del primer archivo [Multipart] no existe en el disco")

                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()
                ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                TaskStatus = TaskStatus.Faulted
                IsBusy = False
                LogProceso.Close()
                LogProceso.Dispose()
                Exit Sub

            End Using


        ElseIf paramNombreFichero00MultipartFI.Length = 0 Then

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                sw.WriteLine("----")

                sw.WriteLine("Valores de trabajo de la clase")
                sw.WriteLine(Me.ToInforme())

                sw.WriteLine("----")

                sw.WriteLine("Datos del error")
                sw.WriteLine("El nombre de fichero (Completo) del primer archivo [Multipart] esta vacío")

                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()
                ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                TaskStatus = TaskStatus.Faulted
                IsBusy = False
                LogProceso.Close()
                LogProceso.Dispose()
                Exit Sub

            End Using

        Else

            '''' NO HAY PROBLEMAS 
            '''' esta preparada la clase para trabajar (parece que hay fichero y directorio)

            '''' Inicializo la propiedad [TaskStatus]
            TaskStatus = TaskStatus.WaitingForActivation

            '''' Inicializo la propiedad [IsBusy]
            IsBusy = True

            '''' Establezco como tamaño del bloque unos ciertos Bytes
            Dim TamañoBuffer As Integer = ParteArchivosFuncionesComunes.TamañoBuffer

            ' Starts at -1 so the first increment inside the loop asks for part 0. The counter
            ' doubles as the progress value.
            Dim contadorNumeroTrozos As Integer = -1

            '''' Array de Bytes para guardar los valores de cada trozo
            Dim trozo(0 To TamañoBuffer - 1) As Byte

            Dim ResultadoComprobacion As Boolean

            Dim numeroBytesLeidos As Integer = 0

            Dim NumeroTotalDeFicherosMultipart As Integer


            ' Every failure inside this block, including exceptions raised by
            ' LoadMementoProcesoPartir, ends in the Catch below as Faulted with a full report.
            Try

                '''' Si me han marcado para ser cancelado
                If TokenCancelacion <> Nothing AndAlso TokenCancelacion.IsCancellationRequested Then
                    TaskStatus = TaskStatus.Canceled
                    IsBusy = False
                    ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                    ' Exit Try jumps past the rest of the block to the shared closing steps at the
                    ' end of the method.
                    Exit Try
                Else

                    '''' Inicio del proceso de unión
                    TaskStatus = Threading.Tasks.TaskStatus.Running
                    IsBusy = True

                    '''' Preparo la generación del nombre Multipart, a partir del nombre original
                    Dim NombreFicheroOriginalFIsalida As FileInfo = ExtraerNombreFicheroOriginalDeUnaParteMultipart(paramNombreFichero00MultipartFI)
                    ' Only the derived name is kept and combined with the output folder. For
                    ' example, a part in D:\parts with output folder E:\out writes E:\out plus the
                    ' original file name, whatever folder the part is in.
                    Dim NombreFicheroOriginalFIEntrada As New FileInfo(System.IO.Path.Combine(paramDirectorioDondeSeMontaElFicheroDI.FullName, NombreFicheroOriginalFIsalida.Name))

                    Dim directorio As DirectoryInfo = paramNombreFichero00MultipartFI.Directory

                    ' Counts every file in part zero's folder that matches *.multipart, not only
                    ' this group's parts. With two groups in one folder, the progress total is
                    ' their combined count.
                    NumeroTotalDeFicherosMultipart = directorio.GetFiles("*.multipart").Count

                    '''' Inicializo el contador de ProgresBar
                    campoPorcentajeTareaRealizada = 0

                    ' Progress runs from the part index up to this count. With three parts alone
                    ' in the folder, the values reported are 0, 1, 2, then 3 when the missing part
                    ' 3 is probed, then 3 again after the join.
                    campoPorcentajeValor100x100Trabajo = NumeroTotalDeFicherosMultipart

                    ' FileMode.Create truncates an existing file of the same name, so a rerun
                    ' overwrites the previous result. The whole loop writes through this single
                    ' stream.
                    Using fileStream As New FileStream(NombreFicheroOriginalFIEntrada.FullName, FileMode.Create, FileAccess.Write)

                        Dim esFinFichero As Boolean = False

                        While Not (esFinFichero)

                            '''' Si me han marcado para ser cancelado
                            If TokenCancelacion <> Nothing AndAlso TokenCancelacion.IsCancellationRequested Then
                                TaskStatus = TaskStatus.Canceled
                                IsBusy = False
                                ResultadoValidacion = New ValidationResult(False, "Tarea cancelada por el usuario")
                                ' Leaving here also ends the output stream's Using block. The part
                                ' of the file written so far stays on disk, and the check result
                                ' is left unchanged.
                                Exit Try
                            End If

                            contadorNumeroTrozos += 1

                            '''' Generamos el nombre del fichero que se va a procesar
                            Dim NombreFicheroMultipartAProcesarFI As FileInfo = ParteArchivosFuncionesComunes.GenerarNombreFicheroDeUnaParteMultipart(directorio, NombreFicheroOriginalFIEntrada, contadorNumeroTrozos)


                            '''' Mostramos el proceso
                            Dim Identificador As String = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $" [{contadorNumeroTrozos,6:N0}] - Tratando [{NombreFicheroMultipartAProcesarFI.Name}] ")
                            ' The same ProcentajeEvent object is filled and reported for every
                            ' part, so a receiver that keeps a reference sees it change.
                            campoPorcentajeTareaRealizada = contadorNumeroTrozos
                            If Progress IsNot Nothing Then
                                ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                                ProcentajeEvent.ValorParcial = campoPorcentajeTareaRealizada
                                ProcentajeEvent.Identificador = Identificador
                                Progress.Report(ProcentajeEvent)
                            End If

                            ' The 25 ms pause below comes once per part. For example, 400 parts
                            ' add at least 10 seconds to the join whatever their size.
                            LogProceso.WriteEntryInfo(Identificador)

                            '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                            Threading.Thread.Sleep(25)

                            '''' Refresca la existencia del fichero en el disco duro
                            NombreFicheroMultipartAProcesarFI.Refresh()

                            '''' Gestión de las lecturas y escritura
                            If NombreFicheroMultipartAProcesarFI.Exists Then

                                '''' Creamos el flujo de lectura
                                Using fs As New FileStream(NombreFicheroMultipartAProcesarFI.FullName, FileMode.Open, FileAccess.Read)

                                    '''' Leo el [primer bloque] de Bytes
                                    numeroBytesLeidos = fs.Read(trozo, 0, TamañoBuffer)


                                    '''' Paso todos los bloques
                                    Do While numeroBytesLeidos > 0

                                        '''' Lo grabo en el fichero
                                        fileStream.Write(trozo, 0, numeroBytesLeidos)

                                        '''' Leo el [siguiente bloque] de Bytes
                                        numeroBytesLeidos = fs.Read(trozo, 0, TamañoBuffer)

                                    Loop

                                    '''' Cerramos este proceso ********************

                                End Using

                            Else
                                ' The first missing index ends the join. A gap in the numbering
                                ' therefore silently drops every later part, and if part 0 itself
                                ' is absent the output file is empty.
                                esFinFichero = True
                            End If


                        End While


                    End Using

                    '''' Copiamos el valor al campo Publico
                    If SeCompruebaElFicheroRecuperado = False Then
                        ' The field is set directly, so no hash is computed and the recovered hash
                        ' keeps its earlier value, which is empty after Reset.
                        campoFicheroOriginalRecuperadoFI = NombreFicheroOriginalFIEntrada

                        '''' Aquí hay que poner un mensaje al cliente 
                        Dim Identificador As String = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $"No se realiza el proceso de comprobación del fichero recuperado")
                        If Progress IsNot Nothing Then
                            ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                            ' The partial value is set to the total so that the progress bar shows
                            ' the work as complete.
                            ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                            ProcentajeEvent.Identificador = Identificador
                            Progress.Report(ProcentajeEvent)
                        End If
                        LogProceso.WriteEntryInfo(Identificador)
                        '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                        Threading.Thread.Sleep(25)

                    Else
                        '''' Comprobación del valor de Hash del fichero recuperado
                        '''' Aquí hay que poner un mensaje al cliente 
                        Dim Identificador As String = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $"Inicio del proceso de comprobación del fichero recuperado")
                        If Progress IsNot Nothing Then
                            ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                            ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                            ProcentajeEvent.Identificador = Identificador
                            Progress.Report(ProcentajeEvent)
                        End If
                        LogProceso.WriteEntryInfo(Identificador)
                        '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                        Threading.Thread.Sleep(25)


                        ' Assigning through the property, not the field, is what computes the MD5
                        ' of the file just written. It must come before LoadMementoProcesoPartir,
                        ' because that method builds the INI name from this property. The field
                        ' is cleared first so the setter hashes again even when the path equals
                        ' the one from an earlier run on the same instance.
                        campoFicheroOriginalRecuperadoFI = Nothing
                        NombreFicheroOriginalRecuperadoFI = NombreFicheroOriginalFIEntrada

                        '''' Cargo el Memento
                        LoadMementoProcesoPartir()

                        ' When the memento says no hash was computed during the split, the
                        ' comparison is skipped and only a message is reported.
                        If SeHaCalculadoElValorHashFicheroOriginal = False Then
                            '''' Aquí hay que poner un mensaje al cliente 
                            Identificador = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $"No se calculo el Hash del fichero original.  No se puede realizar la comprobación")
                            If Progress IsNot Nothing Then
                                ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                                ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                                ProcentajeEvent.Identificador = Identificador
                                Progress.Report(ProcentajeEvent)
                            End If
                            LogProceso.WriteEntryInfo(Identificador)
                            System.Threading.Thread.Sleep(25)

                        Else

                            ' The flag can be True while the stored hash is blank, for example
                            ' when the INI lacks that key. This is reported as a problem but is
                            ' not a fault.
                            If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginal) Then
                                Identificador = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $" PROBLEMA, no es un error - Valor MD5 del fichero original no recuperado")
                                If Progress IsNot Nothing Then
                                    ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                                    ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                                    ProcentajeEvent.Identificador = Identificador
                                    Progress.Report(ProcentajeEvent)
                                End If
                                LogProceso.WriteEntryInfo(Identificador)
                                '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                                Threading.Thread.Sleep(25)

                            Else

                                ' The setter normally filled the recovered hash already. This
                                ' computes it again only if it is still blank, for instance when
                                ' hashing returned an empty string.
                                If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginalRecuperado) Then

                                    Dim Resultado As System.Threading.Tasks.Task(Of String) = ParteArchivosFuncionesComunes.CalculoHasAsync(NombreFicheroOriginalFIEntrada)
                                    campoValorHashMd5FicheroOriginalRecuperado = Resultado.Result

                                End If ' If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginalRecuperado) Then

                                ' A recovered hash that is still blank after two attempts is
                                ' treated as a fault, and no comparison is made.
                                If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginalRecuperado) Then
                                    '''' boom, problemas graves

                                    Using sw As New StringWriter(CultureInfo.CurrentCulture)

                                        sw.WriteLine("----")
                                        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                                        sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                                        sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                                        sw.WriteLine("----")

                                        sw.WriteLine("Valores de trabajo de la clase")
                                        sw.WriteLine(Me.ToInforme())

                                        sw.WriteLine("----")

                                        sw.WriteLine("Datos del error")
                                        sw.WriteLine("ERROR en un control paranoico")
                                        sw.WriteLine("ERROR, no de pudo hacer el calculo del MD5 del fichero recuperado")
                                        sw.WriteLine("Es un problema de programación, no debe ocurrir")

                                        sw.WriteLine("/ Eof")
                                        sw.Flush()

                                        '''' Marcamos que ha habido problemas y los dejamos reflejados
                                        ResultadoTxtTrabajo = sw.ToString()
                                        ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                                        LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                                        TaskStatus = TaskStatus.Faulted
                                        IsBusy = False
                                        Exit Try

                                    End Using


                                Else

                                    '''' Leemos el que teníamos en el Memento
                                    If String.Equals(ValorHashMd5FicheroOriginal.ToUpper, ValorHashMd5FicheroOriginalRecuperado.ToUpper) Then
                                        ' The hashes are compared after ToUpper, so a hexadecimal
                                        ' digest in upper case matches the same digest in lower
                                        ' case.
                                        Identificador = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $" CORRECTO - Los valores MD5 de los ficheros coinciden. Son oficialmente iguales")
                                        If Progress IsNot Nothing Then
                                            ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                                            ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                                            ProcentajeEvent.Identificador = Identificador
                                            Progress.Report(ProcentajeEvent)
                                        End If
                                        LogProceso.WriteEntryInfo(Identificador)
                                        '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                                        Threading.Thread.Sleep(25)
                                    Else
                                        Identificador = ComponerMensajeParaErrorContent(True, Nothing, "uniendo archivo", Nothing, $" PROBLEMA GORDO - Los valores MD5 de los ficheros NO coinciden. son DIFERENTES")
                                        If Progress IsNot Nothing Then
                                            ProcentajeEvent.Valor100Por100 = campoPorcentajeValor100x100Trabajo
                                            ProcentajeEvent.ValorParcial = campoPorcentajeValor100x100Trabajo
                                            ProcentajeEvent.Identificador = Identificador
                                            Progress.Report(ProcentajeEvent)
                                        End If
                                        LogProceso.WriteEntryInfo(Identificador)
                                        '''' Ponemos en estudio el proceso para que el trabajo de la UI pueda hacerse de forma más fluida
                                        Threading.Thread.Sleep(25)
                                    End If
                                End If  ' If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginalRecuperado) Then

                            End If

                        End If '  If SeHaCalculadoElValorHashFicheroOriginal = False Then

                    End If


                    ' This summary is built on every run that completes, whether or not checking
                    ' was on. It becomes the text of both validation results and is also written
                    ' to the log.
                    ResultadoTxtTrabajo = String.Empty

                    Using sw As New StringWriter(CultureInfo.CurrentCulture)

                        ' ResultadoComprobacion records whether the comparison could be made and
                        ' the hashes matched. It turns False when checking is off, a hash is
                        ' missing, or both hashes exist but differ.
                        ResultadoComprobacion = True

                        sw.WriteLine(" ")
                        sw.WriteLine(" ")

                        sw.WriteLine("------------------------------------")
                        sw.WriteLine("Información del proceso")
                        sw.WriteLine("------------------------------------")

                        sw.WriteLine("Valores recogidos de las propiedades de la clase")


                        ' These lines only record whether a cancellation token and a progress
                        ' receiver were supplied for this run.
                        If TokenCancelacion = Nothing Then
                            sw.WriteLine("Valor del Token de Cancelación ....... [{0}] ", "Tiene un valor NULL")
                        Else
                            sw.WriteLine("Valor del Token de Cancelación ....... [{0}] ", "Esta definido - posiblemente se trabaje como un hilo")
                        End If

                        If Progress Is Nothing Then
                            sw.WriteLine("Valor de la interfaz Progress ........ [{0}] ", "Tiene un valor NULL")
                        Else
                            sw.WriteLine("Valor de la interfaz Progress ........ [{0}] ", "Esta definida - posiblemente se trabaje como un hilo")
                        End If

                        sw.WriteLine("Comprobar MD5 del fichero recuperado . [{0}] ", SeCompruebaElFicheroRecuperado)
                        sw.WriteLine("Se escribe el fichero Log ............ [{0}] ", SeEscribeElLog)

                        sw.WriteLine("------------------------------------")

                        sw.WriteLine("Valores pasados por parámetro")
                        sw.WriteLine("Nombre del fichero Multipart (cero) .. [{0}] ", paramNombreFichero00MultipartFI.Name)
                        sw.WriteLine("Directorio donde se monta el fichero.. [{0}] ", paramDirectorioDondeSeMontaElFicheroDI.FullName)

                        sw.WriteLine("------------------------------------")

                        sw.WriteLine("Valores calculados")

                        ' The recovered file property is set in both branches above, so it is not
                        ' Nothing here.
                        sw.WriteLine("Nombre del fichero recuperado ........ [{0}] ", NombreFicheroOriginalRecuperadoFI.Name)
                        sw.WriteLine("Nombre Completo fichero............... [{0}] ", NombreFicheroOriginalRecuperadoFI.FullName)

                        If SeCompruebaElFicheroRecuperado = False Then
                            sw.WriteLine("Comprobación valores Hash Md5 ........ [{0}] ", SeCompruebaElFicheroRecuperado)
                            sw.WriteLine("No se realiza la comprobación de igualdad del fichero recuperado ")
                            ' Turning checking off counts as a failed comparison, so
                            ' ResultadoComprobacionFicheroRecuperadoValidacion is invalid even
                            ' when the join itself succeeded.
                            ResultadoComprobacion = False
                        Else

                            If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginal) Then
                                sw.WriteLine("Valor Hash Md5 Fichero Original ...... [{0}] ", "Valor NULL, no ha sido posible recuperarlo")
                                ResultadoComprobacion = False
                            Else
                                sw.WriteLine("Valor Hash Md5 Fichero Original ...... [{0}] ", ValorHashMd5FicheroOriginal)
                            End If

                            If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginalRecuperado) Then
                                sw.WriteLine("Valor Hash Md5 Fichero recuperado .... [{0}] ", "Valor NULL, no ha sido posible calcularlo")
                                ResultadoComprobacion = False
                            Else
                                sw.WriteLine("Valor Hash Md5 Fichero recuperado .... [{0}] ", ValorHashMd5FicheroOriginalRecuperado)
                            End If

                            If ResultadoComprobacion = False Then
                                sw.WriteLine("No se ha podido realizar la comprobación de valores MD5. ")
                            Else
                                ' Both hashes are known to be non-blank here, so calling ToUpper
                                ' on them cannot meet Nothing.
                                If String.Equals(ValorHashMd5FicheroOriginal.ToUpper, ValorHashMd5FicheroOriginalRecuperado.ToUpper) Then
                                    sw.WriteLine("CORRECTO - Los valores MD5 coinciden. Los ficheros son idénticos ")
                                Else
                                    '''' boom, problemas graves
                                    sw.WriteLine("PROBLEMA GORDO - Los valores MD5 NO coinciden. Los ficheros no son iguales ")
                                    ResultadoComprobacion = False
                                End If
                            End If
                        End If

                        sw.WriteLine(" ")
                        sw.WriteLine(" ")

                        sw.Flush()

                        ResultadoTxtTrabajo = sw.ToString()

                    End Using


                    '''' Resultado de la validación
                    ResultadoComprobacionFicheroRecuperadoValidacion = New ValidationResult(ResultadoComprobacion, ResultadoTxtTrabajo)

                    '''' Inicializamos la propiedad [ResultadoValidacion]
                    ResultadoValidacion = New ValidationResult(True, ResultadoTxtTrabajo)
                    ' ResultadoValidacion was set to True above even when the hashes differ or
                    ' could not be compared. Callers must read
                    ' ResultadoComprobacionFicheroRecuperadoValidacion to learn the outcome of the
                    ' check.
                    LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                    '''' Inicializo la propiedad [TaskStatus]
                    TaskStatus = TaskStatus.RanToCompletion

                    '''' Inicializo la propiedad [IsBusy]
                    IsBusy = False


                End If 'If TokenCancelacion <> Nothing AndAlso TokenCancelacion.IsCancellationRequested Then

            Catch ex As Exception

                ' Any exception after validation ends here. The report holds the exception's type
                ' and message, and a partial output file may already be on disk.
                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Problemas en el proceso de unir los ficheros [Multipart].")

                    sw.WriteLine("----")

                    sw.WriteLine("Valores de trabajo de la clase")
                    sw.WriteLine(Me.ToInforme())

                    sw.WriteLine("----")
                    sw.WriteLine("Mensaje de error del sistema:")

                    If ex Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else

                            sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        sw.WriteLine("Message: [{0}]", ex.Message)
                    End If

                    sw.WriteLine("/ Eof")
                    sw.Flush()

                    '''' Marcamos que ha habido problemas y los dejamos reflejados
                    ResultadoTxtTrabajo = sw.ToString()
                    ResultadoValidacion = New ValidationResult(False, ResultadoTxtTrabajo)
                    LogProceso.WriteEntryInfo(ResultadoTxtTrabajo)

                    TaskStatus = TaskStatus.Faulted
                    IsBusy = False

                End Using

            End Try

        End If

        ' Reached after completion, cancellation, the hash fault and the Catch alike, so the log
        ' is closed exactly once on these paths.
        IsBusy = False

        LogProceso.Close()
        LogProceso.Dispose()

    End Sub

    ''' <summary>
    ''' Esta función ejecuta (lanza) el trabajo 
    ''' </summary>
    Public Sub ExecuteTrabajo()
        ' Runs the join synchronously on the calling thread, using the paths fixed by the
        ' constructor. Running it in the background is left to the caller.
        UnirTrozos(DirectorioDondeSeMontaElFicheroDI, NombreFichero00MultipartFI)

    End Sub

    ''' <summary>
    ''' Gestiona el Memento saving (SAVE). Esta función escribe en un fichero INI los valores 
    ''' que necesito cuando el proceso de Unir se ha realizado
    ''' </summary>
    Protected Sub SaveMementoProcesoUnir()
        ' Writes the join's paths and the recovered hash to an INI file in the parts folder. All
        ' four path properties must be set, otherwise the NullReferenceException is caught and
        ' rethrown wrapped like any other error.
        Try

            Dim SubGrupoNames As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            ' The INI name is built from the parts folder, the recovered file and the tag
            ' "MementoUnirArchivos", so each recovered file gets its own memento.
            Dim nombreFicheroIni As FileInfo = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(Me.DirectorioConLosFicherosMultipartDI,
                                                               Me.NombreFicheroOriginalRecuperadoFI,
                                                               "MementoUnirArchivos",
                                                               ".ini")

            Using miIni As New Util.Ini.IniFile(nombreFicheroIni)

                '''' Directorio donde se monta el fichero
                miIni.WriteValue(SubGrupoNames, DIRECTORIO_DONDE_SE_MONTA_EL_fICHERO, DirectorioDondeSeMontaElFicheroDI.FullName)

                '''' Directorio con los ficheros Multipart
                miIni.WriteValue(SubGrupoNames, DIRECTORIO_CON_LOS_FICHEROS_MULTIPART, DirectorioConLosFicherosMultipartDI.FullName)

                '''' Nombre fichero 0000 Multipart
                miIni.WriteValue(SubGrupoNames, NOMBRE_FICHERO_0000_MULTIPART, NombreFichero00MultipartFI.Name)

                '''' Fichero original recuperado
                miIni.WriteValue(SubGrupoNames, NOMBRE_FICHERO_ORIGINAL_RECUPERADO, NombreFicheroOriginalRecuperadoFI.FullName)

                ' Only the recovered hash is saved; the original hash and its flag are not written
                ' to this file.
                miIni.WriteValue(SubGrupoNames, VALOR_MD5_FICHERO_RECUPERADO, ValorHashMd5FicheroOriginalRecuperado)

                miIni.Flush()

            End Using

        Catch ex As Exception

            Dim ResultadoTxtTrabajo As String

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

                sw.WriteLine("Problemas durante el proceso de escritura (save) del Memento en 'INI' ")

                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else

                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If


                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()

            End Using
            ' The report becomes the message of the new exception and the original is kept as
            ' InnerException, so callers receive both.
            Throw New Exception(ResultadoTxtTrabajo, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the hash flag and the original MD5 from the split process's memento. The INI name is
    ''' built from the parts folder and the recovered file, so NombreFicheroOriginalRecuperadoFI
    ''' must be set before this is called.
    ''' </summary>
    Private Sub LoadMementoProcesoPartir()
        Try

            ' The new instance is created only to obtain the PartirArchivosCQS type name, which is
            ' used as the INI section.
            Dim ObjPartricArchivosCQS As PartirArchivosCQS = PartirArchivosCQS.CreateNew
            Dim SubGrupoNames As String = ObjPartricArchivosCQS.GetType().Name
            Dim nombreFicheroIni As FileInfo = ParteArchivosFuncionesComunes.GenerarNombreFicheroParaInformes(Me.DirectorioConLosFicherosMultipartDI,
                                                                                                               Me.NombreFicheroOriginalRecuperadoFI,
                                                                                                               "MementoPartirArchivos",
                                                                                                               ".ini")

            Using miIni As New Util.Ini.IniFile(nombreFicheroIni)

                ' False and String.Empty are passed as defaults, so a missing key gives an
                ' unchecked state instead of an exception.
                campoSeHaCalculadoElValorHashFicheroOriginal = miIni.GetBoolean(SubGrupoNames, SE_CALCULA_VALOR_HASH_FICHERO_ORIGINAL, False)

                campoValorHashMd5FicheroOriginal = miIni.GetString(SubGrupoNames, VALOR_MD5_FICHERO_ORIGINAL, String.Empty)

                miIni.Flush()

            End Using

        Catch ex As Exception

            Dim ResultadoTxtTrabajo As String

            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now().ToString("F", CultureInfo.CurrentCulture))
                sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod().Name)

                sw.WriteLine("Problemas durante el proceso de Lectura(load) del Memento de 'INI' ")

                sw.WriteLine("----")
                sw.WriteLine("Mensaje de error del sistema:")

                If ex Is Nothing Then
                    sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType() Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else

                        sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                    End If
                    sw.WriteLine("Message: [{0}]", ex.Message)
                End If


                sw.WriteLine("/ Eof")
                sw.Flush()

                '''' Marcamos que ha habido problemas y los dejamos reflejados
                ResultadoTxtTrabajo = sw.ToString()

            End Using
            ' The exception is rethrown wrapped with the report. In UnirTrozos it reaches the
            ' Catch there and the run ends as Faulted.
            Throw New Exception(ResultadoTxtTrabajo, ex)

        End Try
    End Sub

#Region "IDisposable Support"

    ''' <summary>
    ''' The IsDisposed guard makes repeated calls do nothing. When called with True, this clears
    ''' every path, hash and option, then lets the base class mark the object as disposed.
    ''' </summary>
    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                '''' Libero los recursos no Administrados
                LiberarRecursosNoAdministrados()

                '''' Libero los recursos Administrados
                If campoDirectorioDondeSeMontaElFicheroDI IsNot Nothing Then
                    campoDirectorioDondeSeMontaElFicheroDI = Nothing
                End If
                If campoDirectorioConLosFicherosMultipartDI IsNot Nothing Then
                    campoDirectorioConLosFicherosMultipartDI = Nothing
                End If
                If campoNombreFichero00MultipartFI IsNot Nothing Then
                    campoNombreFichero00MultipartFI = Nothing
                End If
                If campoFicheroOriginalRecuperadoFI IsNot Nothing Then
                    campoFicheroOriginalRecuperadoFI = Nothing
                End If
                If ResultadoComprobacionFicheroRecuperadoValidacion IsNot Nothing Then
                    ResultadoComprobacionFicheroRecuperadoValidacion = Nothing
                End If

                campoValorHashMd5FicheroOriginalRecuperado = Nothing
                campoValorHashMd5FicheroOriginal = Nothing
                SeCompruebaElFicheroRecuperado = False
                SeEscribeElLog = False


                '''' Marcamos que la clase se ha liberado
                MyBase.Dispose(True)

            Else
                ' When called with False, only the routine for unmanaged resources runs, and the
                ' base Dispose is not called on this path.
                LiberarRecursosNoAdministrados()

            End If
        End If

    End Sub
    ''' <summary>
    ''' Called on both Dispose paths; its body is empty, so neither path releases anything through
    ''' it.
    ''' </summary>
    Private Sub LiberarRecursosNoAdministrados()

    End Sub
#End Region

End Class
