' Splits one file on disk into numbered part files inside an output directory. It can first
' compute a hash of the original through CalculoHasAsync, and afterwards it runs a report step and
' saves an INI memento describing the split. Setting the original file and a requested part size
' recomputes, through AuxCalculoTamañoDeCadaParte, a per-part size that is a multiple of the
' shared buffer size, plus the size of the last part and the part count; ExecuteTrabajo hands
' those computed values to the split. PartirEnTrozosTask validates its inputs, reports progress
' and honours cancellation through members inherited from VariablesTaskBase, and records the
' outcome in ResultadoValidacion and TaskStatus instead of throwing; only a valid outcome leads to
' SaveMementoProcesoPartir. The constructors differ in which state they carry over and in the
' order their setters run, which decides where the size calculation takes place.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Controls

Imports Dll_Wpf_ParteArchivos2022.ParteArchivosFuncionesComunes
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Task

Public Class PartirArchivosCQS
    Inherits VariablesTaskBase

#Region " Control del Log ------------------------------------------------------------------ "

    Private Const ESCRIBO_EL_INFORME_LOG As Boolean = True
    ''' <summary>
    ''' Evaluated as an instance field initializer, so GetCurrentMethod returns this class's
    ''' constructor and the log name becomes "InformeLog" followed by this class's name;
    ''' PartirEnTrozosTask creates its logger with it when SeEscribeElLog is True.
    ''' </summary>
    Private ReadOnly NOMBRE_FICHERO_LOG As String = "InformeLog" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
    ''' <summary>
    ''' Created fresh at the start of each PartirEnTrozosTask run, either a real log or a null
    ''' logger that accepts the same calls. It is closed and disposed before that method returns,
    ''' both on the early validation exits and after the main Try.
    ''' </summary>
    Private LogProceso As ILogSencillo2020

#End Region
#Region " Campos"

    Private campoDirectorioConLosFicherosMultipartDI As DirectoryInfo
    Private campoNombreFicheroOriginalFI As FileInfo

    ''' <summary>
    ''' Filled only by the split methods: the CalculoHasAsync result when hashing is requested, and
    ''' String.Empty when it is not or when the hash step fails. Reset and Dispose set it to
    ''' Nothing.
    ''' </summary>
    Private campoHashMd5FicheroOriginal As String

    ''' <summary>
    ''' What the caller asked for. The split itself never uses it directly, only the buffer-aligned
    ''' size derived from it.
    ''' </summary>
    Private campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes As Long
    ''' <summary>
    ''' Outputs of AuxCalculoTamañoDeCadaParte: the buffer-aligned size of every part but the last,
    ''' the bytes kept in the last part (between 1 and the aligned size), and the total count
    ''' including that last part. They stay zero until both a non-empty existing file and a positive
    ''' requested size are known.
    ''' </summary>
    Private campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes As Long
    Private campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes As Long
    Private campoNumeroDePartesEnQueSeDivideElFichero As Integer

    ''' <summary>
    ''' Replaced wholesale by the split loop with the FileInfo of every part created, in index
    ''' order; until then it is empty.
    ''' </summary>
    Private campoListaFicherosMultipart As New List(Of FileInfo)

    ''' <summary>
    ''' INI keys written by SaveMementoProcesoPartir, all under a section named after this class.
    ''' </summary>
    Private Const RUTA_ORIGINAL As String = "RutaOriginal"
    Private Const FICHERO_ORIGINAL As String = "FicheroOriginal"
    Private Const SE_CALCULA_VALOR_HASH_FICHERO_ORIGINAL As String = "SeCalculaElValorHashFicheroOriginal"
    Private Const DIRECTORIO_CON_LOS_FICHEROS_MULTIPART As String = "DirectorioConLosFicherosMultipartDI"
    Private Const NOMBRE_FICHERO_0000_MULTIPART As String = "NombreFichero0000Multipart"
    Private Const VALOR_MD5_FICHERO_ORIGINAL As String = "ValorHashMd5FicheroOriginal"
    Private Const NUMERO_PARTES As String = "NumeroDePartes"
    Private Const TAMAÑO_BYTES_FICHERO_ORIGINAL As String = "TamañoTotalDeBytesDelFichero"
    Private Const TAMAÑO_BYTES_PARTE_CALCULADA As String = "TamañoBytesParteCalculada"
    Private Const TAMAÑO_BYTES_PARTE_SOBRANTE As String = "TamañoBytesParteSobrante"

#End Region

#Region " Propiedades"

    ''' <summary>
    ''' True by default here, but the long constructor's optional argument defaults to False, so
    ''' callers of that constructor who omit the argument get no log file.
    ''' </summary>
    Public Property SeEscribeElLog As Boolean = True
    ''' <summary>
    ''' When False, the split stores String.Empty as the hash, and ToInforme treats any non-blank
    ''' hash as an inconsistency.
    ''' </summary>
    Public Property SeCalculaElValorHashFicheroOriginal As Boolean = False
    ''' <summary>
    ''' Returns the internal list itself, not a copy, so changes made by a caller are seen by
    ''' ToInforme and by the memento.
    ''' </summary>
    Public ReadOnly Property ListaFicherosMultipart As List(Of FileInfo)
        Get
            Return campoListaFicherosMultipart
        End Get
    End Property

    ''' <summary>
    ''' Directorio donde se van a depositar las
    ''' partes resultado de la división de un 
    ''' fichero que se ha partido en varios trozos
    ''' </summary>
    Public Property DirectorioConLosFicherosMultipartDI() As DirectoryInfo
        Get
            Return campoDirectorioConLosFicherosMultipartDI
        End Get

        Set(value As DirectoryInfo)
            ' A Nothing value is ignored. The first non-null value is taken even if the directory
            ' does not exist yet, because the split creates it later. After that, a new value
            ' replaces the stored one only if it exists on disk and its full path differs ignoring
            ' case. A fresh DirectoryInfo is built from the path, so the caller's instance is not
            ' kept.
            If value Is Nothing Then Return
            If campoDirectorioConLosFicherosMultipartDI Is Nothing Then campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(value.FullName)
            If value IsNot Nothing AndAlso value.Exists AndAlso Not String.Equals(campoDirectorioConLosFicherosMultipartDI.FullName.ToUpper, value.FullName.ToUpper) Then campoDirectorioConLosFicherosMultipartDI = New DirectoryInfo(value.FullName)
        End Set
    End Property

    ''' <summary>
    ''' <para>Nombre con path completo</para>
    ''' <para>del fichero a dividir</para>
    ''' </summary>
    Public Property NombreFicheroOriginalFI() As FileInfo
        Get
            Return campoNombreFicheroOriginalFI
        End Get

        Set(value As FileInfo)
            ' Only an existing, non-empty file is accepted; Nothing, missing or zero-length files
            ' leave the previous value in place. Paths are compared ignoring case, so setting the
            ' same file again does not recompute anything.
            If value Is Nothing Then Return

            If value IsNot Nothing AndAlso value.Exists AndAlso value.Length > 0 Then
                If campoNombreFicheroOriginalFI Is Nothing OrElse Not String.Equals(campoNombreFicheroOriginalFI.FullName.ToUpper, value.FullName.ToUpper) Then
                    campoNombreFicheroOriginalFI = New FileInfo(value.FullName)
                    ' Recomputes the part layout only when a requested size is already set. When
                    ' the size is set afterwards, its own setter does the calculation instead.
                    If campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes > 0 Then
                        AuxCalculoTamañoDeCadaParte(campoNombreFicheroOriginalFI.Length, campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes, ParteArchivosFuncionesComunes.TamañoBuffer)
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Valor Hash Md5
    ''' </summary>
    Public ReadOnly Property ValorHashMd5FicheroOriginal() As String
        Get
            Return campoHashMd5FicheroOriginal
        End Get
    End Property

    ''' <summary>
    ''' Tamaño en bytes que solicita el cliente
    ''' como tamaño de cada parte en que se dividira
    ''' el fichero original
    ''' </summary>
    Public Property TamañoDeUnaParteSolicitadoPorElClienteEnBytes() As Long
        Get
            Return campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes
        End Get

        Set(value As Long)
            campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes = value
            ' The last-part size is cleared before validation. A rejected size (zero or negative)
            ' or a missing file therefore leaves it at zero, while the per-part size and the count
            ' keep their earlier values.
            campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes = 0

            If value <= 0 Then Return
            If NombreFicheroOriginalFI Is Nothing OrElse NombreFicheroOriginalFI.Length = 0 Then Return

            ' Example with a 10,000-byte file, a request of 2,500 and a buffer of 1,000: the
            ' aligned part size becomes 2,000, which gives five parts, and the last one also holds
            ' 2,000 bytes.
            AuxCalculoTamañoDeCadaParte(NombreFicheroOriginalFI.Length, campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes, ParteArchivosFuncionesComunes.TamañoBuffer)
        End Set
    End Property

    Friend ReadOnly Property ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes() As Long
        Get
            Return campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes
        End Get
    End Property

    Public ReadOnly Property ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes() As Long
        Get
            Return campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes
        End Get
    End Property

    Public ReadOnly Property ReadOnly_NumeroDePartesEnQueSeDivideElFichero() As Integer
        Get
            Return campoNumeroDePartesEnQueSeDivideElFichero
        End Get
    End Property

#End Region
#Region " Protected "

    ''' <summary>
    ''' Constructor protegido (Orientado a su uso solo con el Memento) 
    ''' </summary>
    Protected Sub New()
        MyBase.New
        ' The setters ignore Nothing, so these two lines leave both references at their default
        ' Nothing. The zeroing below restates the defaults of the size fields.
        DirectorioConLosFicherosMultipartDI = Nothing
        NombreFicheroOriginalFI = Nothing

        campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes = 0
        campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes = 0
        campoNumeroDePartesEnQueSeDivideElFichero = 0
    End Sub

#End Region
#Region " Constructores"

    ''' <summary>
    ''' Goes through the protected constructor, giving an instance with no paths and zero sizes.
    ''' ExecuteTrabajo on such an instance ends in the validation failure for a null directory, and
    ''' no memento is written.
    ''' </summary>
    Public Shared Function CreateNew() As PartirArchivosCQS
        Return New PartirArchivosCQS
    End Function

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New(paramRutaSalidaDI As DirectoryInfo,
                   paramNombreFicheroOriginalFI As FileInfo,
                   paramTamañoEnBytesDeCadaParte As Long)

        ' MyClass.New runs this class's protected constructor. The size is assigned last, after
        ' the file is known, so the size setter performs the calculation; if the file was
        ' rejected, the size is stored but nothing is calculated.
        MyClass.New
        DirectorioConLosFicherosMultipartDI = paramRutaSalidaDI
        NombreFicheroOriginalFI = paramNombreFicheroOriginalFI
        TamañoDeUnaParteSolicitadoPorElClienteEnBytes = paramTamañoEnBytesDeCadaParte

    End Sub

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New(paramRutaSalidaDI As DirectoryInfo,
                   paramNombreFicheroOriginalFI As FileInfo,
                   paramTamañoEnBytesDeCadaParte As Long,
                   Optional paramSeEscribeElLog As Boolean = False,
                   Optional paramSeCalculaElValorHashFicheroOriginal As Boolean = False,
                   Optional paramProgress As IProgress(Of PorcentajeRealizadoEventArgs) = Nothing,
                   Optional paramTokenCancelacion As CancellationToken = Nothing)

        ' A call with only three arguments resolves to the three-parameter overload above, so
        ' these optional defaults apply only when at least one optional argument is passed.
        ' Progress and TokenCancelacion are members inherited from the base class.
        MyClass.New(paramRutaSalidaDI, paramNombreFicheroOriginalFI, paramTamañoEnBytesDeCadaParte)
        SeEscribeElLog = paramSeEscribeElLog
        SeCalculaElValorHashFicheroOriginal = paramSeCalculaElValorHashFicheroOriginal
        Progress = paramProgress
        TokenCancelacion = paramTokenCancelacion

    End Sub

    ''' <summary>
    ''' Constructor por Memento que viene de una tarea Wpf / Mvvm
    ''' </summary>
    Public Sub New(paramPartirArchivosEntidadTask As PartirArchivosEntidadDatosProcesoTask)

        ' Calls the base constructor directly, so the fields start at their language defaults. The
        ' requested size is set before the file, so the size setter returns early and the
        ' calculation runs inside the file setter instead. Both paths are rebuilt from FullName,
        ' which requires the entity's directory and file to be non-null.
        MyBase.New()

        SeEscribeElLog = paramPartirArchivosEntidadTask.SeEscribeElLog
        SeCalculaElValorHashFicheroOriginal = paramPartirArchivosEntidadTask.SeCalculaElValorHashFicheroOriginal
        Progress = paramPartirArchivosEntidadTask.Progress
        TokenCancelacion = paramPartirArchivosEntidadTask.TokenCancelacion
        TamañoDeUnaParteSolicitadoPorElClienteEnBytes = paramPartirArchivosEntidadTask.TamañoDeUnaParteSolicitadoPorElClienteEnBytes
        DirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramPartirArchivosEntidadTask.DirectorioConLosFicherosMultipartDI.FullName())
        NombreFicheroOriginalFI = New FileInfo(paramPartirArchivosEntidadTask.NombreFicheroOriginalFI.FullName())

    End Sub

    ''' <summary>
    ''' Constructor copia
    ''' </summary>
    Public Sub New(paramObjPartirArchivos As PartirArchivosCQS)
        ' Only the paths, the requested size, the part list and the hash value are copied. The
        ' log and hash flags, progress and token are not, so the copy starts with this class's
        ' defaults for them.
        MyBase.New
        ' Builds new DirectoryInfo and FileInfo objects from the source's paths, so those paths
        ' must not be Nothing. The size is set last, so the calculation runs again against the
        ' file's current length on disk.
        DirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramObjPartirArchivos.DirectorioConLosFicherosMultipartDI.FullName)
        NombreFicheroOriginalFI = New FileInfo(paramObjPartirArchivos.NombreFicheroOriginalFI.FullName)
        TamañoDeUnaParteSolicitadoPorElClienteEnBytes = paramObjPartirArchivos.TamañoDeUnaParteSolicitadoPorElClienteEnBytes
        ' The hash string is copied as is, so a copy of an instance that has already been split
        ' reports the same hash without recalculating it.
        campoHashMd5FicheroOriginal = paramObjPartirArchivos.campoHashMd5FicheroOriginal

        ' A new list of new FileInfo objects for the same paths, so clearing or disposing either
        ' instance does not empty the other's list.
        campoListaFicherosMultipart = New List(Of FileInfo)
        If paramObjPartirArchivos.campoListaFicherosMultipart.Count > 0 Then
            For Each MiFile As FileInfo In paramObjPartirArchivos.campoListaFicherosMultipart
                campoListaFicherosMultipart.Add(New FileInfo(MiFile.FullName))
            Next
        End If

    End Sub

#End Region
#Region " Funciones Privadas / Friend"

    ''' <summary>
    ''' Derives the split layout from the file length, the requested size and the buffer size, and
    ''' stores it in the three calculated fields; it throws ArgumentException on any zero input. The
    ''' per-part size is the largest multiple of the buffer that is not above the request, or one
    ''' buffer when the request is smaller than a buffer.
    ''' </summary>
    Private Sub AuxCalculoTamañoDeCadaParte(
                                    ByRef paramTamañoTotalDelFicheroEnBytes As Long,
                                    paramTamañoDeUnaParteSolicitadoPorElClienteEnBytes As Long,
                                    paranTamañoBuffer As Long)

        If paramTamañoTotalDelFicheroEnBytes = 0 Then Throw New ArgumentException("El tamaño total de bytes no puede ser cero (hay que dividirlo en varias partes)", "paramTamañoTotalEnBytes")
        If paramTamañoDeUnaParteSolicitadoPorElClienteEnBytes = 0 Then Throw New ArgumentException("El tamaño de una parte en bytes, no puede ser cero (hay que dividirlo en varias partes)", "ptamañoUnaParteEnBytes")
        If paranTamañoBuffer = 0 Then Throw New ArgumentException("El tamaño del Buffer de grabación no puede ser cero (0)", "ptamañoBuffer")

        Dim TamañoRealDelBufferEnBytes As Long
        Dim RestoDivision As Long
        ' DivRem gives the whole number of buffers that fit in the request; the remainder is not
        ' used. With a buffer of 1,000, a request of 2,500 gives 2 and a part size of 2,000, while
        ' a request of 500 gives 0 and falls back to one buffer of 1,000.
        Dim ParedTamañoBuffer As Long = Math.DivRem(paramTamañoDeUnaParteSolicitadoPorElClienteEnBytes, paranTamañoBuffer, RestoDivision)
        If ParedTamañoBuffer = 0 Then
            TamañoRealDelBufferEnBytes = paranTamañoBuffer
        Else
            TamañoRealDelBufferEnBytes = paranTamañoBuffer * ParedTamañoBuffer
        End If

        ' Ceiling makes this count cover the whole file, so the remainder computed next is zero or
        ' negative. For 9,500 bytes and parts of 2,000: Ceiling(4.75) = 5, 5 × 2,000 = 10,000, and
        ' the remainder is −500. Convert.ToInt32 throws OverflowException if the count exceeds the
        ' Integer range.
        Dim NumeroDePartesConTamañoCalculado As Integer = Convert.ToInt32(Math.Ceiling(paramTamañoTotalDelFicheroEnBytes / TamañoRealDelBufferEnBytes))
        Dim TamañoDeTodasLasPartesEnBytes As Long = NumeroDePartesConTamañoCalculado * TamañoRealDelBufferEnBytes
        Dim TamañoDeLaUltimaParteEnBytes As Long = paramTamañoTotalDelFicheroEnBytes - TamañoDeTodasLasPartesEnBytes

        If TamañoDeLaUltimaParteEnBytes > TamañoRealDelBufferEnBytes Then Throw New ArgumentException("(1) El tamaño de la última parte debe ser menor que el tamaño de cada parte. Es un problema de programación")
        ' Steps the count down until at least one byte is left for the last part. From the −500
        ' example: count 4, 8,000 bytes, last part 1,500. When the file is an exact multiple, e.g.
        ' 10,000 bytes, the remainder of 0 also drops one step, so the last part holds a full
        ' 2,000 bytes instead of being empty.
        Do While TamañoDeLaUltimaParteEnBytes < 1
            NumeroDePartesConTamañoCalculado -= 1
            TamañoDeTodasLasPartesEnBytes = NumeroDePartesConTamañoCalculado * TamañoRealDelBufferEnBytes
            TamañoDeLaUltimaParteEnBytes = paramTamañoTotalDelFicheroEnBytes - TamañoDeTodasLasPartesEnBytes
        Loop
        If TamañoDeLaUltimaParteEnBytes > TamañoRealDelBufferEnBytes Then Throw New ArgumentException("(2) El tamaño de la última parte debe ser menor que el tamaño de cada parte. Es un problema de programación")

        TamañoDeTodasLasPartesEnBytes = NumeroDePartesConTamañoCalculado * TamañoRealDelBufferEnBytes
        ' Consistency check: the full parts plus the last part must add back to the file length
        ' exactly, otherwise the difference is reported in the exception.
        Dim TamañoSumas As Long = TamañoDeTodasLasPartesEnBytes + TamañoDeLaUltimaParteEnBytes
        If TamañoSumas <> paramTamañoTotalDelFicheroEnBytes Then
            Dim Dif As Long = paramTamañoTotalDelFicheroEnBytes - TamañoSumas
            Throw New ArgumentException(String.Format("Hay una diferencia en los cálculos de bytes de {0} bytes", Dif))
        End If

        ' The stored count includes the last part, so it equals the number of files the split
        ' creates: 4 + 1 = 5 in both examples above.
        campoNumeroDePartesEnQueSeDivideElFichero = NumeroDePartesConTamañoCalculado + 1
        campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes = TamañoRealDelBufferEnBytes
        campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes = TamañoDeLaUltimaParteEnBytes

    End Sub

    ''' <summary>
    ''' Trocea un fichero para que sea menos costoso en el traslado a través de la red o con
    ''' soportes de una capacidad de almacenamiento menor. Por ejemplo un CdRom.
    ''' Generar un fichero principal con datos relativos a composición y tamaño de las partes
    ''' utilizadas para subdividir el archivo en ficheros con un tamaño menor
    ''' 
    ''' Los ficheros resultados de la partición tendrán un formato semejante al siguiente;
    ''' 0000_NombreDelFichero.AAA
    ''' 0001_NombreDelFichero.AAA
    ''' 0002_NombreDelFichero.AAA
    ''' 
    ''' Cada uno de ellos tendrá fichero INI de propiedades
    ''' 0000_NombreDelFichero.AAA.ini
    ''' 0001_NombreDelFichero.AAA.ini
    ''' 0002_NombreDelFichero.AAA.ini
    ''' 
    ''' </summary>
    ''' <param name="paramRutaSalidaDI">Ruta de salida</param>
    ''' <param name="paramNombreFicheroOriginalFI">Fichero de entrada</param>
    ''' <param name="paramTamañoEnBytesDeCadaParte">Tamaño máximo en bytes que debe de tener cada parte </param>
    ''' <remarks> EL fichero original se divide con respecto a ese tamaño (en bytes).</remarks>
    Protected Overridable Sub PartirEnTrozos(
                        paramRutaSalidaDI As DirectoryInfo,
                        paramNombreFicheroOriginalFI As FileInfo,
                        paramTamañoEnBytesDeCadaParte As Long)

        'Valores Defensivos 1/2, valores necesarios para hacer una prueba
        If paramRutaSalidaDI Is Nothing Then Throw New ArgumentNullException("paramRutaSalidaDI", "Directorio de salida con valor NULL")
        ' Unlike PartirEnTrozosTask, this synchronous variant reports bad input by throwing. A
        ' missing output directory is created before the file checks, so it may exist even when
        ' the call then fails.
        If paramRutaSalidaDI.Exists() = False Then
            paramRutaSalidaDI.Create()
            paramRutaSalidaDI.Refresh()
        End If

        'Valores Defensivos 2/2, valores necesarios para que se pueda partir el fichero
        If paramNombreFicheroOriginalFI Is Nothing Then Throw New ArgumentNullException("paramNombreFicheroOriginalFI", "El fichero a trocear tiene un valor NULL")
        If paramNombreFicheroOriginalFI.Exists() = False Then Throw New FileNotFoundException("El fichero que se va a trocear no existe en el disco", paramNombreFicheroOriginalFI.FullName)
        ' Only zero is rejected here. With a negative size each part receives a single read block,
        ' because the byte count is already at or above the limit after the first write.
        If paramTamañoEnBytesDeCadaParte = 0 Then Throw New ArgumentException("El tamaño de cada parte no puede ser de cero (0) bytes", "paramTamañoEnBytesDeCadaParte")

        'Declaración e inicialización
        Dim BlockLectura As Integer = ParteArchivosFuncionesComunes.TamañoBuffer
        ' The part index starts at −1 because it is incremented before each part is named, so the
        ' first part gets index 0.
        Dim Contador As Integer = -1
        Dim Buffer(0 To BlockLectura - 1) As Byte
        Dim Bytes As Integer = 0
        Dim BytesSeparados As Long = 0
        Dim Finalizado As Boolean = False
        Dim LogListaFicherosDelProceso As New List(Of FileInfo)

        'Se verifica si el cliente desea calcular el valor Hash
        If SeCalculaElValorHashFicheroOriginal Then
            ' Blocks until the asynchronous hash completes; any failure surfaces from Result and
            ' leaves this method, unlike in PartirEnTrozosTask.
            Dim ValorHash As Task(Of String) = ParteArchivosFuncionesComunes.CalculoHasAsync(paramNombreFicheroOriginalFI)
            campoHashMd5FicheroOriginal = ValorHash.Result()
        Else
            campoHashMd5FicheroOriginal = String.Empty
        End If

        'Efectuar trabajo 
        Using FileStreamOrigen As New FileStream(paramNombreFicheroOriginalFI.FullName, FileMode.Open, FileAccess.Read)
            ' Each pass creates one part file. Inside it, buffer-sized blocks are copied until the
            ' part reaches the requested size or the source runs out. The size is checked after
            ' each write, so a part matches the request exactly only when that size is a whole
            ' number of full blocks, as with the calculated size that ExecuteTrabajo passes.
            Do Until Finalizado = True
                Contador += 1
                Dim FicheroActualFI As FileInfo = GenerarNombreFicheroDeUnaParteMultipart(paramRutaSalidaDI, paramNombreFicheroOriginalFI, Contador)
                LogListaFicherosDelProceso.Add(FicheroActualFI)

                'Grabar la próxima parte 
                Using WriterSalida As FileStream = New FileStream(FicheroActualFI.FullName, FileMode.Create, FileAccess.Write)
                    Bytes = FileStreamOrigen.Read(Buffer, offset:=0, count:=BlockLectura)
                    BytesSeparados = 0
                    While Bytes > 0
                        WriterSalida.Write(Buffer, offset:=0, count:=Bytes)
                        BytesSeparados += Bytes
                        If BytesSeparados >= paramTamañoEnBytesDeCadaParte Then Exit While
                        Bytes = FileStreamOrigen.Read(Buffer, offset:=0, count:=BlockLectura)
                    End While
                End Using

                ' The loop ends once the source has been read to its end. If the file ends exactly
                ' on a part boundary, this stops before an empty extra part is created. A
                ' zero-length source still yields one empty part file, since the first pass runs
                ' before this test.
                If FileStreamOrigen.Position >= FileStreamOrigen.Length Then Finalizado = True
            Loop
        End Using

        ' Stored before the report step, which receives this instance.
        campoListaFicherosMultipart = LogListaFicherosDelProceso

        'Generar Ficheros Informes de Trabajo
        'Con la lista de trabajo, generar los ficheros de informes de Trabajo
        Using ProcesoGenerarInformes As New PartirGenerarInformesCQS(Me)
            ProcesoGenerarInformes.ExecuteTrabajo()
        End Using

    End Sub

    ''' <summary>
    ''' Task-oriented version of the split. Instead of throwing, it records failures, cancellation
    ''' and success in ResultadoValidacion and TaskStatus and writes a report text to the log.
    ''' Progress and cancellation are read from the inherited Progress and TokenCancelacion
    ''' properties.
    ''' </summary>
    Protected Overridable Sub PartirEnTrozosTask(
                        paramRutaSalidaDI As DirectoryInfo,
                        paramNombreFicheroOriginalFI As FileInfo,
                        paramTamañoEnBytesDeCadaParte As Long,
                        paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                        paramTokenCancelacion As CancellationToken)

        ' The null logger is used when logging is off, so the later WriteEntry calls need no
        ' checks.
        If SeEscribeElLog Then
            LogProceso = New LogSencillo2020(NOMBRE_FICHERO_LOG)
        Else
            LogProceso = New LogSencillo2020Null()
        End If
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry("Proceso [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry(" Este proceso parte un fichero en trozos mas pequeños")
        LogProceso.WriteEntry(" para mandarlo por correo o para grabarlos en un CdRom (por ejemplo)")
        LogProceso.WriteEntry("--------")
        LogProceso.WriteEntry("--------")

        'No Cluttering
        ResultadoValidacion = New ValidationResult(isValid:=True, errorContent:="Finalizado sin problemas")
        TaskStatus = TaskStatus.Created
        IsBusy = True

#Region " Comprobaciones"

        ' Each of the five checks that follow writes a report containing the current instance
        ' state, marks the result invalid and the task Faulted, closes the log and returns without
        ' throwing.
        If paramRutaSalidaDI Is Nothing Then
            Dim InformeFase1 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("Directorio de salida con valor NULL")
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase1 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase1)
            LogProceso.WriteEntryInfo(InformeFase1)
            LogProceso.Close()
            LogProceso.Dispose()

            TaskStatus = TaskStatus.Faulted
            IsBusy = False
            Return
        End If
        ' The output directory is created after the null check but before the file checks, so a
        ' later failed check can leave it behind.
        If paramRutaSalidaDI.Exists() = False Then
            paramRutaSalidaDI.Create()
            paramRutaSalidaDI.Refresh()
        End If

        If paramNombreFicheroOriginalFI Is Nothing Then
            Dim InformeFase2 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("El fichero a trocear tiene un valor NULL")
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase2 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase2)
            LogProceso.WriteEntryInfo(InformeFase2)
            LogProceso.Close()
            LogProceso.Dispose()
            TaskStatus = TaskStatus.Faulted
            IsBusy = False
            Return
        End If
        If Not paramNombreFicheroOriginalFI.Exists() Then
            Dim InformeFase3 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("El fichero que se va a trocear no existe en el disco")
                ISW.WriteLine("[{0}]", paramNombreFicheroOriginalFI.FullName)
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase3 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase3)
            LogProceso.WriteEntryInfo(InformeFase3)
            LogProceso.Close()
            LogProceso.Dispose()
            TaskStatus = TaskStatus.Faulted
            IsBusy = False
            Return
        End If
        ' A zero-length file is rejected here, whereas the synchronous variant would produce one
        ' empty part.
        If paramNombreFicheroOriginalFI.Length = 0 Then
            Dim InformeFase4 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("El fichero que se va a trocear existe, pero esta VACÍO")
                ISW.WriteLine("[{0}]", paramNombreFicheroOriginalFI.FullName)
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase4 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase4)
            LogProceso.WriteEntryInfo(InformeFase4)
            LogProceso.Close()
            LogProceso.Dispose()
            TaskStatus = TaskStatus.Faulted
            IsBusy = False
            Return
        End If

        ' ExecuteTrabajo passes the calculated size. That size stays 0 until a valid file and a
        ' positive requested size have been set, so an unconfigured instance stops here.
        If paramTamañoEnBytesDeCadaParte <= 0 Then
            Dim InformeFase5 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("El tamaño de cada parte no puede ser de Cero(0) bytes")
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase5 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase5)
            LogProceso.WriteEntryInfo(InformeFase5)
            LogProceso.Close()
            LogProceso.Dispose()
            TaskStatus = TaskStatus.Faulted
            IsBusy = False
            Return
        End If

#End Region
#Region " Declaración e inicialización"

        ' Same buffer and counters as the synchronous variant; the index again starts at −1 so the
        ' first part gets index 0.
        Dim BlockLectura As Integer = ParteArchivosFuncionesComunes.TamañoBuffer
        Dim Contador As Integer = -1
        Dim Buffer(0 To BlockLectura - 1) As Byte
        Dim Bytes As Integer = 0
        Dim BytesSeparados As Long = 0
        Dim Finalizado As Boolean = False
        Dim LogListaFicherosDelProceso As New List(Of FileInfo)

#End Region
#Region " Task - Variables "

        Dim Msg As String

#End Region
#Region " Trabajo"

        Try
            TaskStatus = TaskStatus.WaitingForActivation
            IsBusy = True

            ' Comparing with Nothing tests against the default CancellationToken, which can never
            ' be cancelled. A cancellation requested before any work leaves through Exit Try to
            ' the cleanup after the Try, which still closes the log.
            If TokenCancelacion <> Nothing AndAlso TokenCancelacion.IsCancellationRequested Then
                TaskStatus = TaskStatus.Canceled
                IsBusy = False
                ResultadoValidacion = New ValidationResult(isValid:=False, errorContent:="Tarea cancelada por el usuario")
                Exit Try
            End If

            TaskStatus = TaskStatus.Running
            IsBusy = True

            '================================================================= Calculo Codigo Hash "==========================================================================================================================
            Msg = ComponerMensajeParaErrorContent(True, Nothing, "Partiendo archivo", Nothing, String.Format("Calculo valor Hash - Inicio - el proceso puede ser un poco largo"))
            ' Before the loop, 0 is reported as the partial value against the part count as
            ' total. Inside the loop the partial value is the part index.
            Me.campoPorcentajeTareaRealizada = 0
            Me.campoPorcentajeValor100x100Trabajo = ReadOnly_NumeroDePartesEnQueSeDivideElFichero
            If Progress IsNot Nothing Then
                ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                ProcentajeEvent.Identificador = Msg
                Progress.Report(ProcentajeEvent)
            End If
            LogProceso.WriteEntryInfo(Msg)
            ' Each progress report is followed by a 25 ms pause, so a split into N parts spends at
            ' least about 25 × (N + 3) ms in these pauses.
            System.Threading.Thread.Sleep(25)

            ' Hash failures are caught here and logged; the hash becomes String.Empty, the result
            ' stays valid and the split continues.
            Try
                'Se verifica si el cliente desea calcular el valor Hash
                If SeCalculaElValorHashFicheroOriginal Then
                    Dim ValorHash As Task(Of String) = ParteArchivosFuncionesComunes.CalculoHasAsync(paramNombreFicheroOriginalFI)
                    campoHashMd5FicheroOriginal = ValorHash.Result()

                    Msg = ComponerMensajeParaErrorContent(True, Nothing, "Partiendo archivo", Nothing, String.Format("Calculo valor Hash - Terminado OK "))
                    Me.campoPorcentajeTareaRealizada = 0
                    Me.campoPorcentajeValor100x100Trabajo = ReadOnly_NumeroDePartesEnQueSeDivideElFichero
                    If Progress IsNot Nothing Then
                        ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                        ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                        ProcentajeEvent.Identificador = Msg
                        Progress.Report(ProcentajeEvent)
                    End If
                    LogProceso.WriteEntryInfo(Msg)
                    System.Threading.Thread.Sleep(25)
                Else
                    campoHashMd5FicheroOriginal = String.Empty

                    Msg = ComponerMensajeParaErrorContent(True, Nothing, "Partiendo archivo", Nothing, String.Format("Calculo valor Hash - No se calcula por estar opción de calculo con valor = False - Elegida por el cliente "))
                    Me.campoPorcentajeTareaRealizada = 0
                    Me.campoPorcentajeValor100x100Trabajo = ReadOnly_NumeroDePartesEnQueSeDivideElFichero
                    If Progress IsNot Nothing Then
                        ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                        ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                        ProcentajeEvent.Identificador = Msg
                        Progress.Report(ProcentajeEvent)
                    End If
                    LogProceso.WriteEntryInfo(Msg)
                    System.Threading.Thread.Sleep(25)
                End If

            Catch ex As Exception
                campoHashMd5FicheroOriginal = String.Empty
                Dim InformeFase6 As String
                Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                    ISW.WriteLine("----")
                    ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                    ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    ISW.WriteLine("Error ocurrido en el proceso de calculo del valor Hash")
                    ISW.WriteLine("----")
                    ISW.WriteLine("----")
                    ISW.WriteLine("Opción Tomada")
                    ISW.WriteLine("Se intercepta el error y no se lanza hacia arriba")
                    ISW.WriteLine("Se da un valor EMPTY a la cadena que contiene el valor Hash")
                    ISW.WriteLine("El proceso continua con los cálculos para trocear el archivo ")
                    ISW.WriteLine("----")
                    ISW.WriteLine("----")
                    ISW.WriteLine("Valores de trabajo de la clase")
                    ISW.WriteLine(ToInforme())
                    ISW.WriteLine("----")
                    ISW.WriteLine("----")
                    ISW.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        ISW.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType Is Nothing Then
                            ISW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            ISW.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                        End If
                        ISW.WriteLine("Message: [{0}]", ex.Message)
                        ISW.WriteLine("----")
                        ISW.WriteLine(ex.ToString)
                    End If
                    ISW.WriteLine("/ Eof")
                    ISW.Flush()
                    InformeFase6 = ISW.ToString
                End Using
                LogProceso.WriteEntryInfo(InformeFase6)
                'No Throw, pues si el valor del Hash no está nos da igual
            End Try

            '================================================================= / Calculo Codigo Hash
            'Efectuar trabajo 
            Using FileStreamOrigen As New FileStream(paramNombreFicheroOriginalFI.FullName, FileMode.Open, FileAccess.Read)
                ' Same copy loop as the synchronous variant, with a cancellation check and a
                ' progress report before each part is written.
                Do Until Finalizado = True
                    Contador += 1
                    Dim FicheroActualFI As FileInfo = GenerarNombreFicheroDeUnaParteMultipart(paramRutaSalidaDI, paramNombreFicheroOriginalFI, Contador)
                    LogListaFicherosDelProceso.Add(FicheroActualFI)

                    'Control por el cliente, si desea cancelar la tarea
                    If TokenCancelacion <> Nothing AndAlso TokenCancelacion.IsCancellationRequested Then
                        TaskStatus = TaskStatus.Canceled
                        IsBusy = False
                        ResultadoValidacion = New ValidationResult(isValid:=False, errorContent:="Tarea cancelada por el usuario")
                        Exit Try
                    End If

                    Msg = ComponerMensajeParaErrorContent(True, Nothing, "Partiendo archivo", Nothing, String.Format("Generando [{0}] ", FicheroActualFI.Name))
                    ' Progress is the zero-based index of the part about to be written, measured
                    ' against the total count, so the last part is reported as N−1 of N.
                    Me.campoPorcentajeTareaRealizada = Contador
                    Me.campoPorcentajeValor100x100Trabajo = ReadOnly_NumeroDePartesEnQueSeDivideElFichero
                    If Progress IsNot Nothing Then
                        ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                        ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                        ProcentajeEvent.Identificador = Msg
                        Progress.Report(ProcentajeEvent)
                    End If
                    LogProceso.WriteEntryInfo(Msg)
                    System.Threading.Thread.Sleep(25)

                    'Grabar la próxima parte 
                    Using WriterSalida As FileStream = New FileStream(FicheroActualFI.FullName, FileMode.Create, FileAccess.Write)
                        Bytes = FileStreamOrigen.Read(Buffer, offset:=0, count:=BlockLectura)
                        BytesSeparados = 0
                        While Bytes > 0
                            WriterSalida.Write(Buffer, offset:=0, count:=Bytes)
                            BytesSeparados += Bytes
                            If BytesSeparados >= paramTamañoEnBytesDeCadaParte Then Exit While
                            Bytes = FileStreamOrigen.Read(Buffer, offset:=0, count:=BlockLectura)
                        End While
                    End Using

                    If FileStreamOrigen.Position >= FileStreamOrigen.Length Then Finalizado = True
                Loop
            End Using

            ' Assigned only when the loop has run to the end of the source.
            campoListaFicherosMultipart = LogListaFicherosDelProceso

            'Generar Ficheros Informes de Trabajo
            'Con la lista de trabajo, generar los ficheros de informes de Trabajo
            Msg = ComponerMensajeParaErrorContent(True, Nothing, "Partiendo archivo", Nothing, "Generando informes")
            ' Reuses the last part index, so this final report shows the last index against the
            ' count rather than the count against itself.
            Me.campoPorcentajeTareaRealizada = Contador
            Me.campoPorcentajeValor100x100Trabajo = ReadOnly_NumeroDePartesEnQueSeDivideElFichero
            If Progress IsNot Nothing Then
                ProcentajeEvent.Valor100Por100 = Me.campoPorcentajeValor100x100Trabajo
                ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                ProcentajeEvent.Identificador = Msg
                Progress.Report(ProcentajeEvent)
            End If
            LogProceso.WriteEntryInfo(Msg)
            System.Threading.Thread.Sleep(25)


#Region " Informes de Trabajo - Inicio"

            LogProceso.WriteEntryInfo("Informes de trabajo - Inicio")
            ' Runs inside the outer Try, so a failure while producing the reports turns the whole
            ' run into Faulted.
            Using ProcesoGenerarInformes As New PartirGenerarInformesCQS(Me)
                ProcesoGenerarInformes.ExecuteTrabajo()
            End Using
            LogProceso.WriteEntryInfo("Informes de trabajo - Finalización OK")

#End Region

#Region " Texto Final 1/2"

            Dim InformeFinal As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine(" ")
                ISW.WriteLine(" ")
                ISW.WriteLine("------------------------------------")
                ISW.WriteLine("Información del proceso")
                ISW.WriteLine("Nombre del fichero original .. [{0}] ", NombreFicheroOriginalFI.Name)
                ISW.WriteLine("Nombre Completo fichero....... [{0}] ", NombreFicheroOriginalFI.FullName)
                ISW.WriteLine("Valor Hash Md5 ............... [{0}] ", ValorHashMd5FicheroOriginal)
                ISW.WriteLine("La ruta de salida es ......... [{0}] ", DirectorioConLosFicherosMultipartDI.FullName)
                ISW.WriteLine(" ")
                ISW.WriteLine(" ")
                ISW.WriteLine(" - ----")
                ISW.WriteLine(" - [{0,10}] - {1}", TamañoDeUnaParteSolicitadoPorElClienteEnBytes, "Bytes, Tamaño de cada parte solicitado por el cliente ")
                ' Ratio of the calculated part size to the buffer. Since that size is a whole
                ' number of buffers, the result is a whole value, e.g. 2 for 2,000 with a buffer
                ' of 1,000.
                Dim factorMultiplicador As Double = ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes / ParteArchivosFuncionesComunes.TamañoBuffer
                ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes, Tamaño calculado de cada parte en que se divide el fichero     ")
                ISW.WriteLine(" -  {0, 10}      {1}", "", "Es el valor que se usará para dividir el fichero en partes.  ")
                ISW.WriteLine(" -  {0, 10}      {1}", "", "Es el múltiplo inferior del buffer mas próximo ")
                ISW.WriteLine(" -  {0, 10}      {1}", "", "al tamaño solicitado por el cliente. ")
                ISW.WriteLine(" -  {0, 10}      {1} [{2} * {3}]", "", "En este caso, corresponde a la operación ", factorMultiplicador, ParteArchivosFuncionesComunes.TamañoBuffer)
                ISW.WriteLine(" - [{0,10}] - {1}", ParteArchivosFuncionesComunes.TamañoBuffer, "Tamaño del Buffer")
                ISW.WriteLine(" - [{0,10}] - {1}", factorMultiplicador, "Es el multiplicador (calculado) del buffer para ")
                ISW.WriteLine(" -  {0,10}       {1}", "", " obtener el tamaño calculado  de cada parte ")
                ISW.WriteLine(" - ----")
                ' The count includes the last part, so the full-size parts number count − 1 and
                ' exactly one remainder part is listed.
                ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, "Numero de partes con tamaño calculado   ")
                ISW.WriteLine(" - [{0,10}] - {1}", 1, "Numero de partes Sobrantes  ")
                ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_NumeroDePartesEnQueSeDivideElFichero, "Numero de partes en que se dividirá el fichero                 ")
                ISW.WriteLine(" - ----")
                ISW.WriteLine(" - [{0,10}] - {1}", NombreFicheroOriginalFI.Length, "Tamaño total de bytes del fichero ")
                Dim BytesPartesConTamañoCalculado As Long = ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes * (ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1)
                ISW.WriteLine(" - [{0,10}] - ({1} * {2}) - {3}", BytesPartesConTamañoCalculado, (ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1), ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes en las partes con tamaño calculado")
                ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes, "Bytes en la parte sobrante ")
                ' Recomputes the byte total from the stored layout and compares it with the file's
                ' current length. A mismatch is only written into the text; the result stays
                ' valid.
                Dim Sumas As Long = BytesPartesConTamañoCalculado + ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes
                ISW.WriteLine(" - [{0,10}] - {1}", Sumas, "Bytes sumas de bytes  ")
                If Sumas = NombreFicheroOriginalFI.Length Then
                    ISW.WriteLine(" - Los números coinciden -- OK")
                Else
                    ISW.WriteLine(" - PROBLEMAS - Hay una diferencia de [{0}] bytes", NombreFicheroOriginalFI.Length - Sumas)
                End If
                ISW.WriteLine(" ")
                ISW.WriteLine(" ")
                ISW.Flush()
                InformeFinal = ISW.ToString
            End Using
            ' The success result carries the whole final text as its content.
            ResultadoValidacion = New ValidationResult(True, InformeFinal)
            LogProceso.WriteEntryInfo(InformeFinal)

#End Region

            '================================================================= (OK) Fin "====================================================================================================================================
            TaskStatus = TaskStatus.RanToCompletion
            IsBusy = False

        Catch ex As Exception
            ' Any exception in the work, including I/O and report generation, becomes a Faulted
            ' state with an invalid result holding this report. It is not rethrown, so
            ' ExecuteTrabajo sees only ResultadoValidacion.
            Dim InformeFase6 As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("Problemas al partir los archivos en trozos mas pequeños.")
                ISW.WriteLine("----")
                ISW.WriteLine("Valores de trabajo de la clase")
                ISW.WriteLine(ToInforme())
                ISW.WriteLine("----")
                ISW.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    ISW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        ISW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ISW.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    ISW.WriteLine("Message: [{0}]", ex.Message)
                End If
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase6 = ISW.ToString
            End Using
            ResultadoValidacion = New ValidationResult(False, InformeFase6)
            LogProceso.WriteEntryInfo(InformeFase6)

            TaskStatus = TaskStatus.Faulted
            IsBusy = False

            'No Repetimos el error en el thread principal
        End Try

#End Region

        ' Reached after success, cancellation or a caught error; the log is closed here once for
        ' all three.
        IsBusy = False
        LogProceso.Close()
        LogProceso.Dispose()


    End Sub

#End Region
#Region " Publicas"

    ''' <summary>
    ''' Shadows hides the base Reset instead of overriding it, so a call through a VariablesTaskBase
    ''' reference runs only the base version. The paths, hash, sizes and list are cleared, but
    ''' SeEscribeElLog and SeCalculaElValorHashFicheroOriginal keep their values. ToInforme treats
    ''' the resulting Nothing hash the same as String.Empty.
    ''' </summary>
    Public Shadows Sub Reset()
        MyBase.Reset()
        campoDirectorioConLosFicherosMultipartDI = Nothing
        campoNombreFicheroOriginalFI = Nothing

        campoHashMd5FicheroOriginal = Nothing

        campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes = 0
        campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes = 0
        campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes = 0
        campoNumeroDePartesEnQueSeDivideElFichero = 0

        campoListaFicherosMultipart = New List(Of FileInfo)
    End Sub

    ''' <summary>
    ''' Same as CreateNew: an unconfigured instance.
    ''' </summary>
    Public Shared Function Empty() As PartirArchivosCQS
        Return CreateNew()
    End Function

    ''' <summary>
    ''' Builds a diagnostic snapshot of the current state for the error reports and for callers. It
    ''' only reads state and handles null paths.
    ''' </summary>
    Public Function ToInforme() As String
        Dim Texto As String
        Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
            ISW.WriteLine("----")
            ISW.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod().DeclaringType.Name)
            ISW.WriteLine("----")

            ISW.WriteLine("------------------------------------")
            ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))

            ISW.WriteLine(" - ----")
            If DirectorioConLosFicherosMultipartDI Is Nothing Then
                ISW.WriteLine(" - {0,-25}: [{1}]", "Ruta de salida", "Problema - tiene un valor NULL")
            Else
                ISW.WriteLine(" - {0,-25}: [{1}]", "Ruta de salida".PadRight(25), DirectorioConLosFicherosMultipartDI.FullName)
            End If

            If NombreFicheroOriginalFI Is Nothing Then
                ISW.WriteLine(" - {0,-25}: [{1}]", "Fichero original", "Problema - tiene un valor NULL")
            Else
                ISW.WriteLine(" - {0,-25}: [{1}]", "Fichero original", NombreFicheroOriginalFI.FullName)
            End If

            ' When hashing is off, any non-blank hash is flagged as an inconsistency; Nothing and
            ' String.Empty both count as no hash.
            If Not SeCalculaElValorHashFicheroOriginal Then
                ISW.WriteLine(" - {0,-25}: [{1}]", "Se calcula el valor Hash?", SeCalculaElValorHashFicheroOriginal)
                If String.IsNullOrWhiteSpace(ValorHashMd5FicheroOriginal) Then
                    ISW.WriteLine(" - {0,-25}: [{1}]", "Valor Hash Md5", "Correcto - Valor Hash [Empty]")
                Else
                    ISW.WriteLine(" - {0,-25}: [{1}]", "Valor Hash Md5", "Problema - No debería de tener ningún valor. Es un fallo de programación.")
                    ISW.WriteLine(" - {0,-25}: [{1}]", "Valor Hash Md5", ValorHashMd5FicheroOriginal)

                End If
            Else
                ISW.WriteLine(" - {0,-25}: [{1}]", "Valor Hash Md5", ValorHashMd5FicheroOriginal)
            End If
            ISW.WriteLine(" - ----")

            ' The warning label depends on the calculated per-part size, which is still 0 when no
            ' valid file or requested size has been set.
            If ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes <= 0 Then
                ISW.WriteLine(" - [{0,10}] - {1}", TamañoDeUnaParteSolicitadoPorElClienteEnBytes, "Problema - Tiene un valor cero (0) - Tamaño de cada parte solicitado por el cliente ")
            Else
                ISW.WriteLine(" - [{0,10}] - {1}", TamañoDeUnaParteSolicitadoPorElClienteEnBytes, "Tamaño de cada parte solicitado por el cliente ")
            End If
            ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Tamaño calculado de cada parte en que se divide el fichero     ")
            ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes, "Tamaño calculado de la ultima parte en que se divide el fichero")
            ISW.WriteLine(" - ----")
            ' Before any calculation the count is 0, so this line shows −1.
            ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1, "Numero de partes con tamaño calculado   ")
            ISW.WriteLine(" - [{0,10}] - {1}", 1, "Numero de partes Sobrantes  ")
            ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_NumeroDePartesEnQueSeDivideElFichero, "Numero de partes en que se dividirá el fichero                 ")

            ISW.WriteLine(" - ----")
            If NombreFicheroOriginalFI Is Nothing Then
                ISW.WriteLine(" - [{0,10}] - {1}", 0, "Tamaño total de bytes del fichero        - Problema - Fichero original tiene un valor NULL - Tamaño = 0")
                ISW.WriteLine(" - [{0,10}] - {1}", 0, "Bytes en las partes con tamaño calculado - Problema - Fichero original tiene un valor NULL - Tamaño = 0")
                ISW.WriteLine(" - [{0,10}] - {1}", 0, "Bytes en la parte sobrante               - Problema - Fichero original tiene un valor NULL - Tamaño = 0")
            Else
                ISW.WriteLine(" - [{0, 10}] - {1}", NombreFicheroOriginalFI.Length, "Tamaño total de bytes del fichero ")
                Dim BytesPartesConTamañoCalculado As Long = ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes * (ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1)
                ISW.WriteLine(" - [{0, 10}] - ({1} * {2}) - {3}", BytesPartesConTamañoCalculado, (ReadOnly_NumeroDePartesEnQueSeDivideElFichero - 1), ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes, "Bytes en las partes con tamaño calculado")
                ISW.WriteLine(" - [{0,10}] - {1}", ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes, "Bytes en la parte sobrante")
                Dim Sumas As Long = BytesPartesConTamañoCalculado + ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes
                ISW.WriteLine(" - [{0,10}] - {1}", Sumas, "Bytes sumas de bytes  ")
                If Sumas = NombreFicheroOriginalFI.Length Then
                    ISW.WriteLine(" - Los números coinciden -- OK")
                Else
                    ISW.WriteLine(" - PROBLEMAS - Hay una diferencia de [{0}] bytes", NombreFicheroOriginalFI.Length - Sumas)
                End If
            End If
            ISW.Flush()
            Texto = ISW.ToString
        End Using
        Return Texto
    End Function

    ''' <summary>
    ''' Public entry point. It splits using the calculated, buffer-aligned part size rather than the
    ''' requested one, so the part files match the count and last-part size computed earlier. The
    ''' memento is written only when the run ended valid; validation failures and cancellation
    ''' return quietly with ResultadoValidacion invalid.
    ''' </summary>
    Public Sub ExecuteTrabajo()
        Try
            PartirEnTrozosTask(
                        paramRutaSalidaDI:=DirectorioConLosFicherosMultipartDI,
                        paramNombreFicheroOriginalFI:=NombreFicheroOriginalFI,
                        paramTamañoEnBytesDeCadaParte:=ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes,
                        paramProgress:=Progress,
                        paramTokenCancelacion:=TokenCancelacion)

            If ResultadoValidacion.IsValid Then
                SaveMementoProcesoPartir
            End If

        Catch ex As Exception
            ' Rethrows with the original stack trace. What reaches here includes exceptions that
            ' PartirEnTrozosTask lets escape before its Try and those raised by
            ' SaveMementoProcesoPartir.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the split's inputs and results as key/value pairs to an INI file named through
    ''' GenerarNombreFicheroParaInformes in the output directory. Any failure is rethrown as an
    ''' Exception whose message is a formatted report and whose inner exception is the original.
    ''' </summary>
    Protected Sub SaveMementoProcesoPartir()
        Try
            ' GetCurrentMethod here yields this class's name, so the section name stays the same
            ' for instances of derived classes.
            Dim Section As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Dim Fichero As FileInfo = GenerarNombreFicheroParaInformes(DirectorioConLosFicherosMultipartDI, NombreFicheroOriginalFI, "MementoPartirArchivos", ".ini")
            Using Memento As New IniFile(Fichero)
                'Datos para reconstruir el objeto

                'Información de qué quiere guardar al cliente
                Memento.WriteValue(Section, RUTA_ORIGINAL, NombreFicheroOriginalFI.Directory.FullName)
                Memento.WriteValue(Section, FICHERO_ORIGINAL, NombreFicheroOriginalFI.Name)
                Memento.WriteValue(Section, SE_CALCULA_VALOR_HASH_FICHERO_ORIGINAL, SeCalculaElValorHashFicheroOriginal)
                Memento.WriteValue(Section, VALOR_MD5_FICHERO_ORIGINAL, ValorHashMd5FicheroOriginal)

                ' The output directory and the first part's name are written only when parts
                ' exist; otherwise both keys get an empty value.
                If ListaFicherosMultipart IsNot Nothing AndAlso ListaFicherosMultipart.Count > 0 Then
                    Dim Fichero0000 As FileInfo = ListaFicherosMultipart(0)
                    Memento.WriteValue(Section, DIRECTORIO_CON_LOS_FICHEROS_MULTIPART, DirectorioConLosFicherosMultipartDI.FullName)
                    Memento.WriteValue(Section, NOMBRE_FICHERO_0000_MULTIPART, Fichero0000.Name)
                Else
                    Memento.WriteValue(Section, DIRECTORIO_CON_LOS_FICHEROS_MULTIPART, String.Empty)
                    Memento.WriteValue(Section, NOMBRE_FICHERO_0000_MULTIPART, String.Empty)
                End If

                Memento.WriteValue(Section, NUMERO_PARTES, ReadOnly_NumeroDePartesEnQueSeDivideElFichero)
                ' The original length is read from disk at save time, not taken from the
                ' calculation.
                Memento.WriteValue(Section, TAMAÑO_BYTES_FICHERO_ORIGINAL, NombreFicheroOriginalFI.Length.ToString)
                Memento.WriteValue(Section, TAMAÑO_BYTES_PARTE_CALCULADA, ReadOnly_TamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes.ToString)
                Memento.WriteValue(Section, TAMAÑO_BYTES_PARTE_SOBRANTE, ReadOnly_TamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes.ToString)
                Memento.Flush()

            End Using
        Catch ex As Exception
            Dim InformeFase As String
            Using ISW As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                ISW.WriteLine("----")
                ISW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
                ISW.WriteLine("Error {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                ISW.WriteLine("Problemas durante el proceso de escritura (save) del Memento en 'INI' ")
                ISW.WriteLine("----")
                ISW.WriteLine("Mensaje de error del sistema:")
                If ex Is Nothing Then
                    ISW.WriteLine("Problema, el valor de la excepción recibida es Null")
                Else
                    If ex.GetType Is Nothing Then
                        ISW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                    Else
                        ISW.WriteLine("GetType: [{0}]", ex.GetType.ToString())
                    End If
                    ISW.WriteLine("Message: [{0}]", ex.Message)
                End If
                ISW.WriteLine("/ Eof")
                ISW.Flush()
                InformeFase = ISW.ToString
            End Using
            Throw New Exception(InformeFase, ex)
        End Try
    End Sub

#End Region

#Region " Dispose Pattern"

    ''' <summary>
    ''' Runs once, guarded by the inherited IsDisposed flag. References and the part list are
    ''' dropped only on explicit disposal; the hash and sizes are reset in both cases before the
    ''' base class is disposed.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Me.IsDisposed = False Then
            If paramQuienMeLLama Then
                If campoDirectorioConLosFicherosMultipartDI IsNot Nothing Then
                    campoDirectorioConLosFicherosMultipartDI = Nothing
                End If
                If campoNombreFicheroOriginalFI IsNot Nothing Then
                    campoNombreFicheroOriginalFI = Nothing
                End If
                If campoListaFicherosMultipart IsNot Nothing Then
                    ' Clearing empties this list in place. The list handed out earlier through
                    ' ListaFicherosMultipart is the same object, so it becomes empty too.
                    campoListaFicherosMultipart.Clear()
                    campoListaFicherosMultipart = Nothing
                End If
            End If
            '--- Libero recursos compartidos (no gestionados) 
            campoHashMd5FicheroOriginal = Nothing

            campoTamañoDeUnaParteSolicitadoPorElClienteEnBytes = 0
            campoTamañoCalculadoDeCadaParteEnQueSeDivideElFicheroEnBytes = 0
            campoTamañoCalculadoDeLaUltimaParteEnQueSeDivideElFicheroEnBytes = 0
            campoNumeroDePartesEnQueSeDivideElFichero = 0
            '--- Libero mi Clase-Base
            MyBase.Dispose(True)
        End If
    End Sub

#End Region

End Class
