Imports System.IO
Imports System.Security
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas

Namespace Util.Ficheros.Busquedas
''' <summary>
''' Validates one file path against OpcionesDeBusqueda and keeps the outcome in ResultadoValidacion.
''' Each Validate call replaces the previous result, so one instance can be reused for several
''' files.
''' </summary>
Public Class NombreFicheroStringValidationRule
    Implements IDisposable

#Region "Atributos públicos con get y set"

    ''' <summary>
    ''' <para>Almacena el resultado (Estructura) de la validación realizada.</para>
    ''' <para>El resultado contiene valores (SubCampos) que facilita el manejo de los resultados.</para>
    ''' </summary>
    Private _ResultadoValidacion As ResultadoValidacionPersonalizada

    ''' <summary>
    ''' <para>Almacena el resultado (Estructura) de la validación realizada.</para>
    ''' <para>El resultado contiene valores (SubCampos) que facilita el manejo de los resultados.</para>
    ''' </summary>
    Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
        Get
            Return _ResultadoValidacion
        End Get
    End Property

    ''' <summary>
    ''' <para>Almacena un valor (Boolean) que indica si el resultado de la validación realizada, es correcta o no.</para>
    ''' <para>Se ha incluido este atributo, para compatibilidad con la programación habitual de validaciones.</para>
    ''' <para>Si se desea, se puede usar, el atributo <see cref=" Me.ResultadoValidacion"></see>,
    ''' que contiene el mismo campo y además otros campos que facilitan el manejo y obtención de datos útiles.</para>
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Needs ResultadoValidacion not to be Nothing. The constructors guarantee this, but
            ' Dispose sets it to Nothing, so do not read this property after Dispose.
            Return ResultadoValidacion.IsValid
        End Get
    End Property

    ''' <summary>
    ''' <para>Contiene las diferentes opciones de validación que se deben analizar y escrutar.</para>
    ''' <para>La información detallada está publicada en la definición de la Clase <see cref="OpcionesDeBusquedaVO"></see></para>
    ''' </summary>
    Public Property OpcionesDeBusqueda() As OpcionesDeBusquedaVO

    Private _NombreFicheroQueSeAnalizaFI As FileInfo
    ''' <summary>
    ''' Validate() resets this to Nothing at the start and assigns it only on the success path. A
    ''' rejected file, an allowed missing file or a caught exception all leave it Nothing.
    ''' </summary>
    Public ReadOnly Property NombreFicheroQueSeAnalizaFI() As FileInfo
        Get
            Return _NombreFicheroQueSeAnalizaFI
        End Get
    End Property

    ''' <summary>
    ''' <para>Contiene un STRING con el <b>NOMBRE</b> completo del fichero.</para>
    ''' </summary>
    ''' <remarks>
    ''' <para>Si se dispone del objeto:[FI] (Fileinfo) no es necesario usar esta [propiedad][PROPERTY].</para>
    ''' <para>Esta [propiedad][PROPERTY] se usaría si solo se dispone del [nombre del fichero] y aún no se ha leido del disco.</para>
    ''' </remarks>
    Public Property NombreCompletoFicheroQueSeAnalizaString() As String

#End Region

#Region "Constructores con parámetros"

    ''' <summary>
    ''' <para>Constructor sin parámetros.</para>
    ''' </summary>
    Public Sub New()
        ' Creates an initial result so IsValid and ResultadoValidacion can be read before the
        ' first Validate call.
        _ResultadoValidacion = New ResultadoValidacionPersonalizada()
    End Sub

    ''' <summary>
    ''' <para>Constructor Nº 1 - Con parámetros concretos de ENTRADA.</para>
    ''' <para>Pasa al <seealso cref=" New()">Constructor sin parámetros</seealso> para realizar la misma inicialización, por defecto,</para>
    ''' <para>también realiza la asignación de los parámetros.</para>
    ''' </summary>
    ''' <param name="paramOpcionesBusqueda">Estructura con las diferentes opciones de búsqueda
    ''' <see cref=" OpcionesDeBusquedaVO"></see></param>
    ''' <param name="paramNombreCompletoFicheroQueSeAnalizaString">Cadena STRING con el nombre
    ''' del fichero que debe ser analizado.</param>
    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramNombreCompletoFicheroQueSeAnalizaString As String)
        MyClass.New()
        OpcionesDeBusqueda = paramOpcionesBusqueda
        ' The name is only stored here; nothing touches the disk until Validate runs.
        NombreCompletoFicheroQueSeAnalizaString = paramNombreCompletoFicheroQueSeAnalizaString
    End Sub

    ''' <summary>
    ''' <para>Constructor Nº 2 - Con parámetros concretos de ENTRADA.</para>
    ''' <para>Pasa al <seealso cref=" New()">Constructor sin parámetros</seealso> para realizar la misma inicialización, por defecto,</para>
    ''' <para>también realiza la asignación de los parámetros.</para>
    ''' <para>El archivo del que no se conoce el nombre por tanto queda en Blanco.</para>
    ''' </summary>
    ''' <param name="paramOpcionesBusqueda">Estructura con las diferentes opciones de búsqueda
    ''' <see cref=" OpcionesDeBusquedaVO"></see></param>
    Public Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
        ' With an empty name, Validate() without arguments returns an ArgumentException result
        ' until a name is given by the property or by Validate(String).
        MyClass.New(paramOpcionesBusqueda, String.Empty)
    End Sub

#End Region

#Region "Métodos Compartidos"

    ''' <summary>
    ''' <para>Recibe un valor (Boolean) para saber si hay errores y si debería añadir el mensaje, (no es necesario).</para>
    ''' <para>Recibe un valor (String) que contiene el nombre del fichero en análisis y comprobación.</para>
    ''' <para>Recibe un valor (TipoProblemaValidacionE) que indica que tipo de error se ha detectado.
    ''' Cuando no es un error, ni alerta, se podría poner el valor (None = 0).</para>
    ''' <para>Recibe un valor (String) que detalla la situación del error o incidencia detectada.</para>
    ''' </summary>
    ''' <param name="paramIsValid">Valor (Boolean) para saber si hay errores y si debería añadir el mensaje.</param>
    ''' <param name="paramNombreCompletoDelFicheroString">Valor (String) que contiene el nombre del fichero en análisis y comprobación.</param>
    ''' <param name="paramTipoProblema">Valor (TipoProblemaValidacionE) que indica que tipo de error se ha detectado.</param>
    ''' <param name="paramDescripcionDelProblema">Valor (String) que detalla la situación del error o incidencia detectada.</param>
    ''' <returns>Un CADENA (String) con un mensaje para añadir a la cadena de resultados.</returns>
    Private Shared Function ComponerMensajeParaErrorContent(paramIsValid As Boolean, paramNombreCompletoDelFicheroString As String,
                                                            paramTipoProblema As TipoProblemaValidacionE, paramDescripcionDelProblema As String) As String

        ' Worked example: (False, name, FileEmpty, "X") gives " ** Fichero IsValid False |
        ' FileEmpty | X  ". The file name is written only when the type is None; any other type
        ' takes its place.
        Using lStream As New StringWriter()

            ' The width of -5 left-aligns "True" to the length of "False", so the separators line
            ' up across messages.
            lStream.Write(" ** Fichero IsValid {0,-5} |", Convert.ToString(paramIsValid))

            If paramTipoProblema <> TipoProblemaValidacionE.None Then
                lStream.Write(" {0} |", paramTipoProblema.ToString)
            Else
                If Not String.IsNullOrWhiteSpace(paramNombreCompletoDelFicheroString) Then lStream.Write(" {0} |", paramNombreCompletoDelFicheroString)
            End If

            If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then lStream.Write(" {0} ", paramDescripcionDelProblema)

            lStream.Write(" ")

            lStream.Flush()

            Return lStream.ToString
        End Using

    End Function

#End Region

#Region "Métodos públicos no compartidos"

    ''' <summary>
    ''' <para>La búsqueda se realiza exclusivamente con este último parámetro de ENTRADA</para>
    ''' <para>RECIBE un objeto <b>[FileInfo]</b> para pasar al método para que:</para>
    ''' <para>Aplica los parámetros de validación indicados en la propiedad <see cref="Me.OpcionesDeBusqueda"></see>.</para>
    ''' <para>Lo compara con las diferentes exclusiones que se deben omitir de los resultados.</para>
    ''' </summary>
    ''' <param name="paramNombreFicheroFileInfo">Objeto con la información de las propiedades del fichero.</param>
    ''' <returns> DEVUELVE en la propiedad <see cref="Me.ResultadoValidacion"></see> un objeto de resultado,
    ''' indicando si TODO ha ido bien y además puede informar que ERROR se ha encontrado.</returns>
    Public Function Validate(paramNombreFicheroFileInfo As FileInfo) As ResultadoValidacionPersonalizada

        ' The FileInfo must not be Nothing. Only its FullName is used, so Validate() builds a new
        ' FileInfo and reads the file state again.
        Return Validate(paramNombreFicheroFileInfo.FullName)

    End Function

    ''' <summary>
    ''' <para>La búsqueda se realiza directamente con este último parámetro de ENTRADA.</para>
    ''' <para>RECIBE un STRING con el nombre del fichero para pasar al método para que:</para>
    ''' <para>Primero lo convierta en un objeto <b>[FileInfo]</b></para>
    ''' <para>Luego le aplica los parámetros de validación indicados en la propiedad <see cref="Me.OpcionesDeBusqueda"></see>.</para>
    ''' <para>Lo compara con las diferentes exclusiones que se deben omitir de los resultados.</para>
    ''' <para>Se usa directamente el parámetro si viene informado.</para>
    ''' </summary>
    ''' <param name="paramNombreFicheroString">Valor STRING con el nombre del fichero.</param>
    ''' <returns> DEVUELVE en la propiedad <see cref="Me.ResultadoValidacion"></see> un objeto de resultado,
    ''' indicando si TODO ha ido bien y además puede informar que ERROR se ha encontrado.</returns>
    Public Function Validate(paramNombreFicheroString As String) As ResultadoValidacionPersonalizada

        ' Storing the name in the property keeps it for later Validate() calls, and it replaces
        ' any name given to the constructor.
        NombreCompletoFicheroQueSeAnalizaString = paramNombreFicheroString
        Return Validate()

    End Function

    ''' <summary>
    ''' <para>La búsqueda se realizan en las dos siguientes PROPIEDADES invocadas.</para>
    ''' <para>A.- se recibe un objeto <b>FI</b> (FileInfo) para pasar al método para que:</para>
    ''' <para> 1º Se aplica los parámetros de validación indicados en la propiedad <see cref="Me.OpcionesDeBusqueda"></see>.</para>
    ''' <para> 2º Se compara con las diferentes exclusiones que se deben omitir de los resultados.</para>
    ''' <para>B.- se recibe un STRING con el nombre del fichero para pasar al método para que:</para>
    ''' <para> 1º Previamente se convierta a un objeto <b>FI</b> (FileInfo)</para>
    ''' <para> 2º Se aplica los parámetros de validación indicados en la propiedad <see cref="Me.OpcionesDeBusqueda"></see>.</para>
    ''' <para> 3º Se compara con las diferentes exclusiones que se deben omitir de los resultados.</para>
    ''' </summary>
    ''' <returns> DEVUELVE en la propiedad <see cref="Me.ResultadoValidacion"></see> un objeto de resultado,
    ''' indicando si TODO ha ido bien y además puede informar que ERROR se ha encontrado.</returns>
    Public Function Validate() As ResultadoValidacionPersonalizada

        ' Inicializa el estado de la validación.
        _ResultadoValidacion = ResultadoValidacionPersonalizada.CreateNew

        ' Como parte de la validación, almacena los mensajes de error en una lista,
        ' para añadir esta información al resultado de la validación.

        Dim lIsValid As Boolean = True
        ' Checks run in this order: blank name, parent directory, null options, then the file
        ' itself. The first three return at once; everything after them passes through the Finally
        ' block that builds the result.
        Dim lTipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.None
        Dim lMensaje As String
        Dim lListaMensaje As List(Of String) = New List(Of String)()

        ' OBTIENE el objeto (FileInfo), de acuerdo al Valor que tendrá la (propiedad) (_NombreFicheroQueSeAnalizaFI)
        _NombreFicheroQueSeAnalizaFI = Nothing

        ' #######################################################################################################
        ' Inicia los procesos de Validación
        ' Primer caso.   El nombre del fichero (STRING) no tiene valor, se informó en el Constructor o por PROPIEDAD
        ' Se muestra un mensaje de Error y su correspodiente mensaje indicando que era el parámetro vacío.
        ' Interrumple las operaciones.
        ' #######################################################################################################
        If String.IsNullOrWhiteSpace(NombreCompletoFicheroQueSeAnalizaString) Then

            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.ArgumentException
            ' The method name passed here is never printed, because a type other than None makes
            ' ComponerMensajeParaErrorContent write the type instead.
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, System.Reflection.MethodBase.GetCurrentMethod.Name, lTipoProblema,
                                            "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)

            Return _ResultadoValidacion
        End If

        ' #######################################################################################################
        ' Inicia los procesos de Validación
        ' Segundo caso.  El nombre del fichero (STRING) tiene valor, se continua analizando la situación
        ' Primero se verifica que es una ruta de acceso y si existe en el discco.
        ' Segundo se verifica que el nombre (STRING) se puede convertir en un objeto FileInfo (FI)
        ' #######################################################################################################

        ' Si la carpeta no está en la cadena, puede significar que sea el archivo de la carpeta actual.
        Dim lCarpeta As String = Nothing
        Try
            lCarpeta = Path.GetDirectoryName(NombreCompletoFicheroQueSeAnalizaString)
        Catch ex As Exception
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.Exception
            lMensaje = ComponerMensajeParaErrorContent(lIsValid,
                                             System.Reflection.MethodBase.GetCurrentMethod.Name,
                                             lTipoProblema,
                                            String.Format("ERROR - La ruta de acceso especificada no es válida [{0}] - [{1}]", NombreCompletoFicheroQueSeAnalizaString, ex.Message))
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)
            Return _ResultadoValidacion
        End Try
        ' Only a directory part longer than 3 characters is checked. "C:\datos\a.txt" gives
        ' "C:\datos" (8) and is checked. "C:\a.txt" gives "C:\" (3) and is not checked. A bare
        ' "a.txt" gives "", is not checked, and FileInfo resolves it against the current
        ' directory.
        If lCarpeta IsNot Nothing AndAlso lCarpeta.Length > 3 Then
            ' Existe un elemento en la ruta de acceso, debe verificar que existe en el discco.
            Try
                Dim lDiTmp As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(lCarpeta)
                If Not lDiTmp.Exists Then
                    lIsValid = False
                    lTipoProblema = TipoProblemaValidacionE.DirectoryNotFoundException
                    lMensaje = ComponerMensajeParaErrorContent(lIsValid,
                                                    System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                    lTipoProblema,
                                                    String.Format("ERROR - La ruta de acceso especificada no es válida [{0}]", lCarpeta))
                    _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)
                    Return _ResultadoValidacion
                End If
            Catch ex As Exception
                ' A malformed directory text can make DirectoryInfo throw. This is reported with
                ' the generic Exception type and stops the validation.
                lIsValid = False
                lTipoProblema = TipoProblemaValidacionE.Exception
                lMensaje = ComponerMensajeParaErrorContent(False,
                                             System.Reflection.MethodBase.GetCurrentMethod.Name,
                                             lTipoProblema,
                                            String.Format("ERROR - La ruta de acceso especificada no es válida [{0}] - [{1}]", lCarpeta, ex.Message))
                _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)
                Return _ResultadoValidacion
            End Try
        End If

        ' #######################################################################################################
        ' Inicia los procesos de Validación
        ' Tercer caso.   El objeto [OpcionesDeBusqueda] es []NOTHING
        ' #######################################################################################################
        If OpcionesDeBusqueda Is Nothing Then

            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.ArgumentNullException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, System.Reflection.MethodBase.GetCurrentMethod.Name, lTipoProblema,
                                    "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)

            Return _ResultadoValidacion
        End If

        Dim lInfoFichTmp As FileInfo
        Dim lStreamTmp As FileStream = Nothing
        ' Catch order matters. ArgumentNullException derives from ArgumentException and
        ' PathTooLongException from IOException, so each derived type must be caught before its
        ' base.
        Try
            ' The FileInfo constructor can throw for invalid characters, unsupported path formats
            ' or over-long paths; these go to the matching Catch blocks.
            lInfoFichTmp = New FileInfo(NombreCompletoFicheroQueSeAnalizaString)

            ' MODO AVANZADO DE USO:
            ' Con este código se optimiza el uso y la verificación del fichero en disco, para resolver las siguientes situaciones:
            ' *) Cuando un usuario tenga un fichero abierto y analice con esta propiedad, el resultado era que no lo detectaba
            ' Con este código intenta acceder al fichero y como está siendo usado en modo exclusivo genera un error y no lo puede leer,
            ' por tanto, ahora cambio el resultado y le informo que el fichero no se puede usar y no ignorarlo.
            If lInfoFichTmp.Exists Then
                ' File.Open with these arguments asks for FileShare.None. It fails with
                ' IOException when another process holds the file open, and with
                ' UnauthorizedAccessException when the file cannot be read. Both end in the Catch
                ' blocks as a rejected file.
                lStreamTmp = File.Open(lInfoFichTmp.FullName, FileMode.Open, FileAccess.Read)
                lStreamTmp.Close()
                ' Cleared so that the Finally block closes the stream only when an exception has
                ' left it open.
                lStreamTmp = Nothing
            End If

            ' Verifica que el archivo existe en el disco.
            If Not lInfoFichTmp.Exists Then

                ' Exit Try goes straight to the Finally block and skips every later check. When
                ' missing files are allowed, the result stays valid but keeps the
                ' FileNotFoundException type, and NombreFicheroQueSeAnalizaFI stays Nothing.
                lTipoProblema = TipoProblemaValidacionE.FileNotFoundException
                ' Verifica el estado de si debe avisar, que no exista.
                If Not OpcionesDeBusqueda.PermitirFicherosQueNoExistenEnDisco Then
                    lIsValid = False
                    lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                                String.Format("ERROR - El fichero no existe en el disco [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)

                    Exit Try ' No puede continunar con más acciones, ha detectado un error.

                Else
                    ' Añade un mensaje de control para ayudar a prevenir posibles situaciones problemáticas.
                    lMensaje = ComponerMensajeParaErrorContent(True, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                               String.Format("Observación - Se permiten usar ficheros que no existen en el disco [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)

                    ' Omite el análisis de los restantes pasos de validación de [FileInfo].
                    Exit Try

                End If
            End If

            ' Verifica si el archivo está vacio.    [Empty]
            If lInfoFichTmp.Length = 0 Then
                ' Length is read only for an existing file. An allowed empty file continues
                ' through the next checks with only an observation added.
                lTipoProblema = TipoProblemaValidacionE.FileEmpty
                ' Verifica el estado de si debe avisar, que esté vacío.
                If Not OpcionesDeBusqueda.PermitirFicherosVacios Then
                    lIsValid = False
                    lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                            String.Format("ERROR -  El fichero esta vacío (Empty) [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)

                    Exit Try ' No puede continunar con más acciones, ha detectado un error.
                Else
                    ' Añade un mensaje de control para ayudar a prevenir posibles situaciones problemáticas.
                    lMensaje = ComponerMensajeParaErrorContent(True, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                                               String.Format("Observación -  El fichero esta vacío (Empty) pero se permite su uso [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)
                End If
            End If


            ' Verifica el estado de si debe avisar, que sea ReadOnly
            ' Verifica si el archivo es de solo lectura. [ReadOnly]
            If (lInfoFichTmp.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                ' Each allowed condition (empty, read-only, hidden) overwrites lTipoProblema and
                ' adds an observation. The first disallowed one sets lIsValid to False and exits,
                ' so the reported type is the first blocking check in this order.
                lTipoProblema = TipoProblemaValidacionE.FileReadOnly
                ' Verifica el estado de si debe avisar, que esté ReadOnly.
                If Not OpcionesDeBusqueda.PermitirFicherosReadOnly Then
                    lIsValid = False
                    lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                            String.Format("ERROR - El fichero es ReadOnly [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)
                    Exit Try ' No puede continunar con más acciones, ha detectado un error.
                Else
                    ' Si solo es un problema no bloqueador, añade un mensaje de control para ayudar a prevenir posibles situaciones problemáticas.
                    lMensaje = ComponerMensajeParaErrorContent(True, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                               String.Format("Observación - El fichero es ReadOnly pero se permite su uso [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)
                End If

            End If

            ' Verifica el estado de si puede detectar ficheros del sistema
            If (lInfoFichTmp.Attributes And FileAttributes.System) = FileAttributes.System Then
                ' No se permite excepción y siempre se da como inválido.
                lIsValid = False
                ' The System check ignores the options and always rejects. It runs after ReadOnly,
                ' so a read-only system file is reported as FileReadOnly when read-only files are
                ' disallowed.
                lTipoProblema = TipoProblemaValidacionE.FileSystem
                lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                            String.Format("ERROR - El fichero es de sistema (System) [{0}] ", lInfoFichTmp.FullName))
                lListaMensaje.Add(lMensaje)
                Exit Try ' No puede continunar con más acciones, ha detectado un error.
            End If


            ' Verifica el estado de si puede detectar ficheros ocultos
            If (lInfoFichTmp.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then


                ' Hidden is checked last, so a file that is both system and hidden is reported as
                ' FileSystem whatever PermitirFicherosOcultos says.
                lTipoProblema = TipoProblemaValidacionE.FileHidden
                ' Verifica el estado de si debe avisar, que esté Hidden.
                If Not OpcionesDeBusqueda.PermitirFicherosOcultos Then
                    lIsValid = False
                    lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                            String.Format("ERROR - El fichero es oculto (Hidden) [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)
                    Exit Try ' No puede continunar con más acciones, ha detectado un error.
                Else
                    ' Añade un mensaje de control para ayudar a prevenir posibles situaciones problemáticas.
                    lMensaje = ComponerMensajeParaErrorContent(True, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                               String.Format("Observación - El fichero es oculto (Hidden) pero se permite su uso [{0}] ", lInfoFichTmp.FullName))
                    lListaMensaje.Add(lMensaje)
                End If
            End If

            ' Si solo llega hasta, ha superado todas las exclusiones y opciones de verificación.
            ' Asigna el valor que se debe entregar al usuario.
            If lIsValid Then
                ' This is the only place the FileInfo is published.
                _NombreFicheroQueSeAnalizaFI = lInfoFichTmp

                lIsValid = True
                ' Resets the type so a valid result carries None even after allowed conditions.
                ' Their observation messages stay in the list ahead of this one.
                lTipoProblema = TipoProblemaValidacionE.None
                ' Añade un mensaje de control para ayudar a prevenir posibles situaciones problemáticas.
                lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema, Nothing)
                lListaMensaje.Add(lMensaje)
            End If

        Catch ex As ArgumentNullException ' Cuando el nombre es Nothing
            ' El método SetError obliga a establecer siempre un valor en el Estado, si mantuviera su valor inicial, nunca se muestra
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.ArgumentNullException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, System.Reflection.MethodBase.GetCurrentMethod.Name, lTipoProblema,
                                    String.Format("ERROR - La cadena de entrada tiene un valor [Nothing] -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As ArgumentException
            ' El método SetError obliga a establecer siempre un valor en el Estado, si mantuviera su valor inicial, nunca se muestra
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.ArgumentException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, System.Reflection.MethodBase.GetCurrentMethod.Name, lTipoProblema,
                                            String.Format("ERROR -  La cadena de entrada tiene un valor [Empty] o [WhiteSpace] -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As UnauthorizedAccessException
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.UnauthorizedAccessException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR -  Acceso a FileName denegado -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As SecurityException
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.SecurityException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR -  El llamador no dispone del permiso requerido  -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As PathTooLongException
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.PathTooLongException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR -  Ruta demasiado larga  -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As IOException
            ' An in-use file from the File.Open probe arrives here, since a sharing violation is
            ' an IOException.
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.IOException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR -  Error no determinado de entrada / salida   -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As NotSupportedException
            ' El método SetError obliga a establecer siempre un valor en el Estado, si mantuviera su valor inicial, nunca se muestra
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.NotSupportedException
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR - FileName con cráteres extraños  -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Catch ex As Exception
            lIsValid = False
            lTipoProblema = TipoProblemaValidacionE.Exception
            lMensaje = ComponerMensajeParaErrorContent(lIsValid, NombreCompletoFicheroQueSeAnalizaString, lTipoProblema,
                                    String.Format("ERROR - Error no previsto  -  {0} ", ex.Message))
            lListaMensaje.Add(lMensaje)
        Finally
            ' Joins the messages with one line break between them. Three messages give two breaks;
            ' an empty list gives an empty message.
            lMensaje = String.Empty
            Dim lCuenta As Integer = 0
            Using lStreamTmp2 As New StringWriter()
                For Each itm As String In lListaMensaje
                    If lCuenta > 0 Then
                        lStreamTmp2.WriteLine()
                    End If
                    lStreamTmp2.Write(itm)
                    lCuenta += 1
                Next
                lStreamTmp2.Flush()
                lMensaje = lStreamTmp2.ToString()
            End Using
            If lMensaje.EndsWith(Environment.NewLine) Then
                ' Removes two characters, the length of Environment.NewLine (CR LF) on .NET
                ' Framework for Windows.
                lMensaje = lMensaje.Remove(lMensaje.Length - 2)
            End If
            ' Built in Finally, so success, a blocking check and any caught exception all produce
            ' the result here, using the last lIsValid and lTipoProblema reached.
            _ResultadoValidacion = New ResultadoValidacionPersonalizada(lIsValid, lTipoProblema, lMensaje)

            If lStreamTmp IsNot Nothing Then
                lStreamTmp.Close()
            End If

        End Try


        Return _ResultadoValidacion

    End Function

#End Region

#Region "Patrón Implementación del IDisposable"

    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Obtine o establece un valor  (Boolean) que indica
    ''' si <c>TRUE</c> el objeto ha sido eliminado. Este campo es de sólo lectura.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Libera los recursos utilizados por el objeto instanciado que implementa la interfaz IDisposable.
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Obtine o establece un valor  (Boolean) que indica
    ''' si <c>TRUE</c>, el objeto que invoca es el usuario, (Me.Dispose o objeto.Dispose) 
    ''' Si, la llamada proviene (Friend Sub Finalize) ocurre cuando se produce el Evento Terminate
    ''' o en la llamada en el método(GC.SuppressFinalize(Me)) que desactiva los eventos producidos por 
    ''' el Recolector de Basura de .NET
    ''' </param>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Runs once; later calls do nothing.
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
                If Me.ResultadoValidacion IsNot Nothing Then
                    _ResultadoValidacion = Nothing
                End If
                ' This instance disposes the options it was given, so an options object shared
                ' with other code is disposed for that code too.
                If Me.OpcionesDeBusqueda IsNot Nothing Then
                    ' RECORDADAR QUE TAMBIÉN OBJETO DE [OpcionBusqueda] es Disposable y se debe terminar de invocar.
                    OpcionesDeBusqueda.Dispose()
                    OpcionesDeBusqueda = Nothing
                End If
                If Me.NombreFicheroQueSeAnalizaFI IsNot Nothing Then
                    _NombreFicheroQueSeAnalizaFI = Nothing
                End If
            End If
            ' Cleared in both disposal modes, so a later Validate() fails the blank-name check.
            NombreCompletoFicheroQueSeAnalizaString = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Proporciona el único método con acceso público
    ''' al usuario para la liberación de recursos que utiliza este objeto. 
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
