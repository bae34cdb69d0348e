' Holds the colours used to paint each kind of code token (Visual Basic, HTML5, JavaScript and
' XAML) as six-hex-digit strings, and stores them in an INI file. GetInstance lazily builds one
' shared instance under a process-local mutex, and its constructor calls LoadMemento, so the first
' access already reflects the stored file. SaveMemento and LoadMemento pair each property with a
' key constant and use a section named after the class. FabricaColores turns a TipoPalabrasE value
' into the matching colour string. Create, ToClone and FromClone make or fill separate copies that
' do not change the shared instance.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Dll_ColorearCodigo2022.LayerModelo.VbNet
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Namespace LayerAccesoDatos

    ''' <summary>
    ''' Each colour is a plain String property, and the shared singleton field is not part of the
    ''' serialized instance data, so a deserialized copy stands alone and is never what GetInstance
    ''' returns.
    ''' </summary>
    <Serializable>
    Public Class ColoresDisponiblesSingleton

        ''' <summary>
        ''' INI key names, one for each colour property. SaveMemento and LoadMemento both use them,
        ''' so renaming one makes the value stored under the old key unreachable, and that colour
        ''' falls back to its Reset default.
        ''' </summary>
        Private Const KeyColorNegro As String = "KeyColorNegro"
        Private Const KeyColorBlanco As String = "KeyColorBlanco"
        Private Const KeyColorAzul As String = "KeyColorAzul"
        Private Const KeyColorVbNetComentarioNormal As String = "KeyColorVbNetComentarioNormal"
        Private Const KeyColorVbNetComentarioXml As String = "KeyColorVbNetComentarioXml"
        Private Const KeyColorVbNetTextoNormal As String = "KeyColorVbNetTextoNormal"
        Private Const KeyColorVbNetTextoEntreComillas As String = "KeyColorVbNetTextoEntreComillas"
        Private Const KeyColorVbNetPalabraClave As String = "KeyColorVbNetPalabraClave"
        Private Const KeyColorVbNetPalabraClaveDeControl As String = "KeyColorVbNetPalabraClaveDeControl"
        Private Const KeyColorVbNetPalabraClaveOperador As String = "KeyColorVbNetPalabraClaveOperador"
        Private Const KeyColorVbNetUnEspacio As String = "KeyColorVbNetUnEspacio"
        Private Const KeyColorVbNetParentesisApertura As String = "KeyColorVbNetParentesisApertura"
        Private Const KeyColorVbNetParentesisCierre As String = "KeyColorVbNetParentesisCierre"
        Private Const KeyColorVbNetUnaComillaDoble As String = "KeyColorVbNetUnaComillaDoble"
        Private Const KeyColorUnaEntidad As String = "KeyColorUnaEntidad"
        Private Const KeyColorHtml5Evento As String = "KeyColorHtml5Evento"
        Private Const KeyColorVbNetUnPunto As String = "KeyColorVbNetUnPunto"
        Private Const KeyColorVbNetUnaComa As String = "KeyColorVbNetUnaComa"
        Private Const KeyColorHtml5Etiqueta As String = "KeyColorHtml5Etiqueta"
        Private Const KeyColorHtml5Atributo As String = "KeyColorHtml5Atributo"
        Private Const KeyColorJavastriptEtiqueta As String = "KeyColorJavastriptEtiqueta"
        Private Const KeyColorXamlAngulitos As String = "KeyColorXamlAngulitos"
        Private Const KeyColorXamlAtributoClave As String = "KeyColorXamlAtributoClave"
        Private Const KeyColorXamlAtributoValor As String = "KeyColorXamlAtributoValor"
        Private Const KeyColorXamlAtributoSeparador As String = "KeyColorXamlAtributoSeparador"
        Private Const KeyColorXamlComentario As String = "KeyColorXamlComentario"
        Private Const KeyColorXamlComillaDoble As String = "KeyColorXamlComillaDoble"
        Private Const KeyColorXamlEtiqueta As String = "KeyColorXamlEtiqueta"
        Private Const KeyColorXamlTexto As String = "KeyColorXamlTexto"

        ''' <summary>
        ''' Default colours written as six hex digits with no leading '#'. They serve three roles:
        ''' property initializers, fallbacks in LoadMemento when a key is missing, and targets for
        ''' Reset. Changing one changes all three behaviours at once.
        ''' </summary>
        Public Const ResetColorNegro As String = "000000"
        Public Const ResetColorBlanco As String = "FFFFFF"
        Public Const ResetColorAzul As String = "0000FF"
        Public Const ResetColorVbNetComentarioNormal As String = "008000"
        Public Const ResetColorVbNetComentarioXml As String = "008000"
        Public Const ResetColorVbNetTextoNormal As String = "000000"
        Public Const ResetColorVbNetTextoEntreComillas As String = "1971FF"
        Public Const ResetColorVbNetPalabraClave As String = "0000FF"
        Public Const ResetColorVbNetPalabraClaveDeControl As String = "800E43"
        Public Const ResetColorVbNetPalabraClaveOperador As String = "000000"
        Private Const ResetColorVbNetUnEspacio As String = "FFFFFF"
        Private Const ResetColorVbNetParentesisApertura As String = "000000"
        Private Const ResetColorVbNetParentesisCierre As String = "000000"
        Private Const ResetColorVbNetUnaComillaDoble As String = "000000"
        Private Const ResetColorVbNetUnPunto As String = "000000"
        Private Const ResetColorVbNetUnaComa As String = "000000"
        Private Const ResetColorUnaEntidad As String = "FF0000"
        Private Const ResetColorHtml5Etiqueta As String = "800957"
        Private Const ResetColorHtml5Atributo As String = "FF1E37"
        Private Const ResetColorHtml5Evento As String = "FF1E37"
        Private Const ResetColorJavastriptEtiqueta As String = "000000"
        Public Const ResetColorXamlAngulitos As String = "0000FF"
        Public Const ResetColorXamlAtributoClave As String = "FF0000"
        Public Const ResetColorXamlAtributoValor As String = "0000FF"
        Public Const ResetColorXamlAtributoSeparador As String = "0000FF"
        Public Const ResetColorXamlComentario As String = "006400"
        Public Const ResetColorXamlTexto As String = "0000FF"
        Public Const ResetColorXamlComillaDoble As String = "0000FF"
        Public Const ResetColorXamlEtiqueta As String = "A31515"

        ''' <summary>
        ''' Stays Nothing until the first read of GetInstance and is never cleared afterwards, so
        ''' every later caller shares the same object and the same mutable colours.
        ''' </summary>
        Private Shared campoObjSingleton As ColoresDisponiblesSingleton = Nothing
        Private Shared ReadOnly campoMutex As New Mutex()

        ''' <summary>
        ''' Writes every colour property, including the three base colours, under the class's
        ''' section of the INI file. Call it after Reset or after editing properties, because
        ''' nothing else in the class persists changes.
        ''' </summary>
        Public Sub SaveMemento()
            Try
                ' The INI file name comes from the module that holds this code with its extension
                ' dropped, so a module named Foo.dll gives "Foo". Renaming the built module
                ' therefore moves the settings to a different file.
                Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
                ' The section name is the declaring type's name, "ColoresDisponiblesSingleton", so
                ' renaming the class leaves previously saved colours behind.
                Dim seccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name
                Using ini As New IniFile(nombreFichero)
                    ini.WriteValue(seccion, KeyColorNegro, ColorNegro)
                    ini.WriteValue(seccion, KeyColorBlanco, ColorBlanco)
                    ini.WriteValue(seccion, KeyColorAzul, ColorAzul)
                    ini.WriteValue(seccion, KeyColorVbNetComentarioNormal, ColorVbNetComentarioNormal)
                    ini.WriteValue(seccion, KeyColorVbNetComentarioXml, ColorVbNetComentarioXml)
                    ini.WriteValue(seccion, KeyColorVbNetTextoNormal, ColorVbNetTextoNormal)
                    ini.WriteValue(seccion, KeyColorVbNetTextoEntreComillas, ColorVbNetTextoEntreComillas)
                    ini.WriteValue(seccion, KeyColorVbNetPalabraClave, ColorVbNetPalabraClave)
                    ini.WriteValue(seccion, KeyColorVbNetPalabraClaveDeControl, ColorVbNetPalabraClaveDeControl)
                    ini.WriteValue(seccion, KeyColorVbNetPalabraClaveOperador, ColorVbNetPalabraClaveOperador)
                    ini.WriteValue(seccion, KeyColorVbNetUnEspacio, ColorVbNetUnEspacio)
                    ini.WriteValue(seccion, KeyColorVbNetParentesisApertura, ColorVbNetParentesisApertura)
                    ini.WriteValue(seccion, KeyColorVbNetParentesisCierre, ColorVbNetParentesisCierre)
                    ini.WriteValue(seccion, KeyColorVbNetUnaComillaDoble, ColorVbNetUnaComillaDoble)
                    ini.WriteValue(seccion, KeyColorUnaEntidad, ColorUnaEntidad)
                    ini.WriteValue(seccion, KeyColorVbNetUnPunto, ColorVbNetUnPunto)
                    ini.WriteValue(seccion, KeyColorVbNetUnaComa, ColorVbNetUnaComa)
                    ini.WriteValue(seccion, KeyColorHtml5Etiqueta, ColorHtml5Etiqueta)
                    ini.WriteValue(seccion, KeyColorHtml5Atributo, ColorHtml5Atributo)
                    ini.WriteValue(seccion, KeyColorHtml5Evento, ColorHtml5Evento)
                    ini.WriteValue(seccion, KeyColorJavastriptEtiqueta, ColorJavastriptEtiqueta)
                    ini.WriteValue(seccion, KeyColorXamlAngulitos, ColorXamlAngulitos)
                    ini.WriteValue(seccion, KeyColorXamlAtributoClave, ColorXamlAtributoClave)
                    ini.WriteValue(seccion, KeyColorXamlAtributoValor, ColorXamlAtributoValor)
                    ini.WriteValue(seccion, KeyColorXamlAtributoSeparador, ColorXamlAtributoSeparador)
                    ini.WriteValue(seccion, KeyColorXamlComentario, ColorXamlComentario)
                    ini.WriteValue(seccion, KeyColorXamlComillaDoble, ColorXamlComillaDoble)
                    ini.WriteValue(seccion, KeyColorXamlEtiqueta, ColorXamlEtiqueta)
                    ini.WriteValue(seccion, KeyColorXamlTexto, ColorXamlTexto)
                    ' Flush runs inside the Using block so the written values reach the file
                    ' before the IniFile is disposed.
                    ini.Flush()
                End Using
            Catch ex As Exception
                ' Any failure is turned into a multi-line report before it leaves the method.
                ' Callers see only the wrapping Exception and must read InnerException to get the
                ' original type.
                Dim mensaje As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    ' The {0,-16} format left-aligns the label in a 16-character field, and "F"
                    ' prints the full local date and time in the current culture, so the text of
                    ' the report depends on the machine's locale.
                    sw.WriteLine("{0, -16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    ' GetCurrentMethod inside the Catch still resolves to SaveMemento, so the line
                    ' reads as module > ColoresDisponiblesSingleton > SaveMemento.
                    sw.WriteLine("Error {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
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
                    mensaje = sw.ToString()
                End Using
                ' The original exception is passed as InnerException, so its stack trace survives
                ' beneath the formatted message.
                Throw New Exception(mensaje, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads every colour from the INI file. It is called from the protected constructor, so it
        ''' runs both when the singleton is first built and whenever ToClone makes a copy.
        ''' </summary>
        Public Sub LoadMemento()
            Try
                Dim nombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
                Dim seccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name
                Using ini As New IniFile(nombreFichero)
                    ' GetString returns the third argument when the key is absent, so a missing
                    ' file entry leaves the property at its Reset constant instead of an empty
                    ' value.
                    ColorNegro = ini.GetString(seccion, KeyColorNegro, ResetColorNegro)
                    ColorBlanco = ini.GetString(seccion, KeyColorBlanco, ResetColorBlanco)
                    ColorAzul = ini.GetString(seccion, KeyColorAzul, ResetColorAzul)
                    ColorVbNetComentarioNormal = ini.GetString(seccion, KeyColorVbNetComentarioNormal, ResetColorVbNetComentarioNormal)
                    ColorVbNetComentarioXml = ini.GetString(seccion, KeyColorVbNetComentarioXml, ResetColorVbNetComentarioXml)
                    ColorVbNetTextoNormal = ini.GetString(seccion, KeyColorVbNetTextoNormal, ResetColorVbNetTextoNormal)
                    ColorVbNetTextoEntreComillas = ini.GetString(seccion, KeyColorVbNetTextoEntreComillas, ResetColorVbNetTextoEntreComillas)
                    ColorVbNetPalabraClave = ini.GetString(seccion, KeyColorVbNetPalabraClave, ResetColorVbNetPalabraClave)
                    ColorVbNetPalabraClaveDeControl = ini.GetString(seccion, KeyColorVbNetPalabraClaveDeControl, ResetColorVbNetPalabraClaveDeControl)
                    ColorVbNetPalabraClaveOperador = ini.GetString(seccion, KeyColorVbNetPalabraClaveOperador, ResetColorVbNetPalabraClaveOperador)
                    ColorVbNetUnEspacio = ini.GetString(seccion, KeyColorVbNetUnEspacio, ResetColorVbNetUnEspacio)
                    ColorVbNetParentesisApertura = ini.GetString(seccion, KeyColorVbNetParentesisApertura, ResetColorVbNetParentesisApertura)
                    ColorVbNetParentesisCierre = ini.GetString(seccion, KeyColorVbNetParentesisCierre, ResetColorVbNetParentesisCierre)
                    ColorVbNetUnaComillaDoble = ini.GetString(seccion, KeyColorVbNetUnaComillaDoble, ResetColorVbNetUnaComillaDoble)
                    ColorUnaEntidad = ini.GetString(seccion, KeyColorUnaEntidad, ResetColorUnaEntidad)
                    ColorVbNetUnPunto = ini.GetString(seccion, KeyColorVbNetUnPunto, ResetColorVbNetUnPunto)
                    ColorVbNetUnaComa = ini.GetString(seccion, KeyColorVbNetUnaComa, ResetColorVbNetUnaComa)
                    ColorHtml5Etiqueta = ini.GetString(seccion, KeyColorHtml5Etiqueta, ResetColorHtml5Etiqueta)
                    ColorHtml5Atributo = ini.GetString(seccion, KeyColorHtml5Atributo, ResetColorHtml5Atributo)
                    ColorHtml5Evento = ini.GetString(seccion, KeyColorHtml5Evento, ResetColorHtml5Evento)
                    ColorJavastriptEtiqueta = ini.GetString(seccion, KeyColorJavastriptEtiqueta, ResetColorJavastriptEtiqueta)
                    ColorXamlAngulitos = ini.GetString(seccion, KeyColorXamlAngulitos, ResetColorXamlAngulitos)
                    ColorXamlAtributoClave = ini.GetString(seccion, KeyColorXamlAtributoClave, ResetColorXamlAtributoClave)
                    ColorXamlAtributoValor = ini.GetString(seccion, KeyColorXamlAtributoValor, ResetColorXamlAtributoValor)
                    ColorXamlAtributoSeparador = ini.GetString(seccion, KeyColorXamlAtributoSeparador, ResetColorXamlAtributoSeparador)
                    ColorXamlComentario = ini.GetString(seccion, KeyColorXamlComentario, ResetColorXamlComentario)
                    ColorXamlComillaDoble = ini.GetString(seccion, KeyColorXamlComillaDoble, ResetColorXamlComillaDoble)
                    ColorXamlEtiqueta = ini.GetString(seccion, KeyColorXamlEtiqueta, ResetColorXamlEtiqueta)
                    ColorXamlTexto = ini.GetString(seccion, KeyColorXamlTexto, ResetColorXamlTexto)
                    ' Flush is called even though this method only reads, which keeps the IniFile
                    ' handling the same as in SaveMemento.
                    ini.Flush()
                End Using
            Catch ex As Exception
                Dim mensaje As String
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    ' Same report layout as SaveMemento, but headed "ERROR" and describing a load
                    ' failure, so the two can be told apart in logs.
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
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
                    mensaje = sw.ToString()
                End Using
                ' The wrapped exception propagates out of the constructor as well, so a load
                ' failure during first access to GetInstance surfaces there, further wrapped by
                ' its own Catch.
                Throw New Exception(mensaje, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Lazy creation with a double check: the first test skips the mutex once the instance
        ''' exists, and the second test inside the mutex stops two threads that both saw Nothing
        ''' from building two instances.
        ''' </summary>
        Public Shared ReadOnly Property GetInstance As ColoresDisponiblesSingleton
            Get
                Try
                    If campoObjSingleton Is Nothing Then
                        ' The mutex is unnamed, so it is local to this process. It is made once
                        ' with the class, so every thread waits on the same one.
                        campoMutex.WaitOne()
                        ' A thread that waited on the mutex finds the field already set by the
                        ' thread ahead of it and does not construct a second instance.
                        If campoObjSingleton Is Nothing Then campoObjSingleton = New ColoresDisponiblesSingleton()
                        campoMutex.ReleaseMutex()
                    End If
                Catch ex As Exception
                    ' The error from construction, including a LoadMemento failure, is wrapped
                    ' again with a Spanish header and the inner message, and the original is kept
                    ' as InnerException.
                    Using sw As New StringWriter()
                        sw.WriteLine("Ha ocurrido un error al crear el objeto singleton")
                        sw.WriteLine("MENSAJE DEL SISTEMA: ")
                        sw.WriteLine(ex.Message)
                        sw.Flush()
                        Throw New Exception(sw.ToString(), ex)
                    End Using
                End Try
                ' Returns the same reference on every successful call, so edits made through one
                ' caller are visible to all others.
                Return campoObjSingleton
            End Get
        End Property

        ''' <summary>
        ''' The initializers run before any constructor body. LoadMemento then overwrites them,
        ''' while the public copy constructor keeps them for any colour that FromClone does not set.
        ''' </summary>
        Public Property ColorNegro As String = ResetColorNegro
        Public Property ColorBlanco As String = ResetColorBlanco
        Public Property ColorAzul As String = ResetColorAzul
        Public Property ColorVbNetComentarioNormal As String = ResetColorVbNetComentarioNormal
        Public Property ColorVbNetComentarioXml As String = ResetColorVbNetComentarioXml
        Public Property ColorVbNetTextoNormal As String = ResetColorVbNetTextoNormal
        Public Property ColorVbNetTextoEntreComillas As String = ResetColorVbNetTextoEntreComillas
        Public Property ColorVbNetPalabraClave As String = ResetColorVbNetPalabraClave
        Public Property ColorVbNetPalabraClaveDeControl As String = ResetColorVbNetPalabraClaveDeControl
        Public Property ColorVbNetPalabraClaveOperador As String = ResetColorVbNetPalabraClaveOperador
        Public Property ColorVbNetUnEspacio As String = ResetColorVbNetUnEspacio
        Public Property ColorVbNetParentesisApertura As String = ResetColorVbNetParentesisApertura
        Public Property ColorVbNetParentesisCierre As String = ResetColorVbNetParentesisCierre
        Public Property ColorVbNetUnaComillaDoble As String = ResetColorVbNetUnaComillaDoble
        Public Property ColorUnaEntidad As String = ResetColorUnaEntidad
        Public Property ColorVbNetUnPunto As String = ResetColorVbNetUnPunto
        Public Property ColorVbNetUnaComa As String = ResetColorVbNetUnaComa
        Public Property ColorHtml5Etiqueta As String = ResetColorHtml5Etiqueta
        Public Property ColorHtml5Atributo As String = ResetColorHtml5Atributo
        Public Property ColorHtml5Evento As String = ResetColorHtml5Evento
        Public Property ColorJavastriptEtiqueta As String = ResetColorJavastriptEtiqueta
        Public Property ColorXamlAngulitos As String = ResetColorXamlAngulitos
        Public Property ColorXamlAtributoClave As String = ResetColorXamlAtributoClave
        Public Property ColorXamlAtributoValor As String = ResetColorXamlAtributoValor
        Public Property ColorXamlAtributoSeparador As String = ResetColorXamlAtributoSeparador
        Public Property ColorXamlComentario As String = ResetColorXamlComentario
        Public Property ColorXamlComillaDoble As String = ResetColorXamlComillaDoble
        Public Property ColorXamlEtiqueta As String = ResetColorXamlEtiqueta
        Public Property ColorXamlTexto As String = ResetColorXamlTexto

        ''' <summary>
        ''' Protected so outside code cannot call New() directly and must go through GetInstance or
        ''' Create. The body loads the INI file, so every instance built this way starts from the
        ''' stored colours.
        ''' </summary>
        Protected Sub New()
            LoadMemento()
        End Sub

        ''' <summary>
        ''' Does not create a new object despite its name; it returns the shared instance from
        ''' GetInstance.
        ''' </summary>
        Public Shared Function CreateNew() As ColoresDisponiblesSingleton
            Return GetInstance
        End Function

        ''' <summary>
        ''' Puts the token colours back to their Reset constants in memory only. The file keeps the
        ''' old values until SaveMemento is called.
        ''' </summary>
        Public Sub Reset()
            ColorVbNetComentarioNormal = ResetColorVbNetComentarioNormal
            ColorVbNetComentarioXml = ResetColorVbNetComentarioXml
            ColorVbNetTextoNormal = ResetColorVbNetTextoNormal
            ColorVbNetTextoEntreComillas = ResetColorVbNetTextoEntreComillas
            ColorVbNetPalabraClave = ResetColorVbNetPalabraClave
            ColorVbNetPalabraClaveDeControl = ResetColorVbNetPalabraClaveDeControl
            ColorVbNetPalabraClaveOperador = ResetColorVbNetPalabraClaveOperador
            ColorVbNetUnEspacio = ResetColorVbNetUnEspacio
            ColorVbNetParentesisApertura = ResetColorVbNetParentesisApertura
            ColorVbNetParentesisCierre = ResetColorVbNetParentesisCierre
            ColorVbNetUnaComillaDoble = ResetColorVbNetUnaComillaDoble
            ColorUnaEntidad = ResetColorUnaEntidad
            ColorVbNetUnPunto = ResetColorVbNetUnPunto
            ColorVbNetUnaComa = ResetColorVbNetUnaComa
            ColorHtml5Etiqueta = ResetColorHtml5Etiqueta
            ColorHtml5Atributo = ResetColorHtml5Atributo
            ColorHtml5Evento = ResetColorHtml5Evento
            ColorJavastriptEtiqueta = ResetColorJavastriptEtiqueta
            ColorXamlAngulitos = ResetColorXamlAngulitos
            ColorXamlComillaDoble = ResetColorXamlComillaDoble
            ColorXamlEtiqueta = ResetColorXamlEtiqueta
            ColorXamlAtributoClave = ResetColorXamlAtributoClave
            ColorXamlAtributoValor = ResetColorXamlAtributoValor
            ColorXamlAtributoSeparador = ResetColorXamlAtributoSeparador
            ColorXamlComentario = ResetColorXamlComentario
            ColorXamlTexto = ResetColorXamlTexto
        End Sub

        ''' <summary>
        ''' Maps a token kind to the colour string to paint it with. For example, TipoPalabrasE.None
        ''' returns ColorNegro, which is "000000" unless it was loaded or set otherwise. The result
        ''' comes from the current property value, not the constant.
        ''' </summary>
        Friend Function FabricaColores(paramTipoPalabrasEnum As TipoPalabrasE) As String
            Dim color As String
            Select Case paramTipoPalabrasEnum
                Case TipoPalabrasE.None
                    color = ColorNegro
                Case TipoPalabrasE.ComentarioNormal
                    color = ColorVbNetComentarioNormal
                Case TipoPalabrasE.ComentarioXml
                    color = ColorVbNetComentarioXml
                Case TipoPalabrasE.PalabraClave
                    color = ColorVbNetPalabraClave
                Case TipoPalabrasE.PalabraClaveDeControl
                    color = ColorVbNetPalabraClaveDeControl
                Case TipoPalabrasE.PalabraClaveOperador
                    color = ColorVbNetPalabraClaveOperador
                Case TipoPalabrasE.ParentesisApertura
                    color = ColorVbNetParentesisApertura
                Case TipoPalabrasE.TextoNormal
                    color = ColorVbNetTextoNormal
                Case TipoPalabrasE.ParentesisCierre
                    color = ColorVbNetParentesisCierre
                Case TipoPalabrasE.TextoEntreComillas
                    color = ColorVbNetTextoEntreComillas
                Case TipoPalabrasE.UnaComillaDoble
                    color = ColorVbNetUnaComillaDoble
                Case TipoPalabrasE.UnEspacio
                    color = ColorVbNetUnEspacio
                Case TipoPalabrasE.UnPunto
                    color = ColorVbNetUnPunto
                Case TipoPalabrasE.UnaComa
                    color = ColorVbNetUnaComa
                Case TipoPalabrasE.UnaEntidad
                    color = ColorUnaEntidad
                Case TipoPalabrasE.Html5Etiqueta
                    color = ColorHtml5Etiqueta
                Case TipoPalabrasE.Html5Atributo
                    color = ColorHtml5Atributo
                Case TipoPalabrasE.Html5Evento
                    color = ColorHtml5Evento
                Case TipoPalabrasE.JavastriptEtiqueta
                    color = ColorJavastriptEtiqueta
                Case TipoPalabrasE.XamlAngulitos
                    color = ColorXamlAngulitos
                Case TipoPalabrasE.XamlAtributoClave
                    color = ColorXamlAtributoClave
                Case TipoPalabrasE.XamlAtributoValor
                    color = ColorXamlAtributoValor
                Case TipoPalabrasE.XamlAtributoSeparador
                    color = ColorXamlAtributoSeparador
                Case TipoPalabrasE.XamlComentario
                    color = ColorXamlComentario
                Case TipoPalabrasE.XamlComillaDoble
                    color = ColorXamlComillaDoble
                Case TipoPalabrasE.XamlEtiqueta
                    color = ColorXamlEtiqueta
                Case TipoPalabrasE.XamlTexto
                    color = ColorXamlTexto
                ' A TipoPalabrasE value with no case here throws ArgumentException, so adding a
                ' member to the enum needs a matching case and colour property.
                Case Else
                    Throw New ArgumentException("Falta")
            End Select
            Return color
        End Function

        '#################################################################################################################################
        'Las funciones FromVO y ToVO y ToClone y FromClone se encuentran en el código usuario para no volver a generar más código
#Region "FromVO y ToVO y ToClone y FromClone - CODIGO USUARIO"

        ''' <summary>
        ''' Copy constructor. It does not chain to the protected constructor, so it never reads the
        ''' INI file. Properties start from their initializers and FromClone then overwrites them.
        ''' Passing Nothing fails with a NullReferenceException inside FromClone.
        ''' </summary>
        Public Sub New(paramObjetoColoresDisponibles As ColoresDisponiblesSingleton)
            FromClone(paramObjetoColoresDisponibles)
        End Sub

        ''' <summary>
        ''' Nothing yields the shared singleton, and anything else yields an independent copy.
        ''' Callers therefore get either shared or private state depending on the argument, and
        ''' edits to a copy never reach the singleton or the file.
        ''' </summary>
        Public Shared Function Create(paramObjetoColoresDisponibles As ColoresDisponiblesSingleton) As ColoresDisponiblesSingleton
            If paramObjetoColoresDisponibles Is Nothing Then
                Return CreateNew()
            Else
                Return New ColoresDisponiblesSingleton(paramObjetoColoresDisponibles)
            End If
        End Function

        ''' <summary>
        ''' Returns ToClone's result, so the value object is a separate instance and not this one.
        ''' </summary>
        Public Function ToVO() As ColoresDisponiblesSingleton
            Return ToClone()
        End Function

        ''' <summary>
        ''' Same as FromClone: overwrites this instance's colours from the given object.
        ''' </summary>
        Public Sub FromVO(paramColoresDisponibles As ColoresDisponiblesSingleton)
            FromClone(paramColoresDisponibles)
        End Sub

        ''' <summary>
        ''' Copies the listed colour properties from the argument onto this instance. ColorNegro,
        ''' ColorBlanco and ColorAzul on this instance are not assigned here. A Nothing argument
        ''' throws NullReferenceException on the first property read.
        ''' </summary>
        Public Sub FromClone(paramObjetoColoresDisponibles As ColoresDisponiblesSingleton)
            ColorVbNetComentarioNormal = paramObjetoColoresDisponibles.ColorVbNetComentarioNormal
            ColorVbNetComentarioXml = paramObjetoColoresDisponibles.ColorVbNetComentarioXml
            ColorVbNetTextoNormal = paramObjetoColoresDisponibles.ColorVbNetTextoNormal
            ColorVbNetTextoEntreComillas = paramObjetoColoresDisponibles.ColorVbNetTextoEntreComillas
            ColorVbNetPalabraClave = paramObjetoColoresDisponibles.ColorVbNetPalabraClave
            ColorVbNetPalabraClaveDeControl = paramObjetoColoresDisponibles.ColorVbNetPalabraClaveDeControl
            ColorVbNetPalabraClaveOperador = paramObjetoColoresDisponibles.ColorVbNetPalabraClaveOperador
            ColorVbNetUnEspacio = paramObjetoColoresDisponibles.ColorBlanco
            ColorVbNetParentesisApertura = paramObjetoColoresDisponibles.ColorNegro
            ColorVbNetParentesisCierre = paramObjetoColoresDisponibles.ColorNegro
            ColorVbNetUnaComillaDoble = paramObjetoColoresDisponibles.ColorNegro
            ColorUnaEntidad = paramObjetoColoresDisponibles.ColorUnaEntidad
            ColorVbNetUnPunto = paramObjetoColoresDisponibles.ColorVbNetUnPunto
            ColorVbNetUnaComa = paramObjetoColoresDisponibles.ColorVbNetUnaComa

            ColorHtml5Etiqueta = paramObjetoColoresDisponibles.ColorHtml5Etiqueta
            ColorHtml5Atributo = paramObjetoColoresDisponibles.ColorHtml5Atributo
            ColorHtml5Evento = paramObjetoColoresDisponibles.ColorHtml5Evento
            ColorJavastriptEtiqueta = paramObjetoColoresDisponibles.ColorJavastriptEtiqueta

            ColorXamlAngulitos = paramObjetoColoresDisponibles.ColorXamlAngulitos
            ColorXamlComillaDoble = paramObjetoColoresDisponibles.ColorXamlComillaDoble
            ColorXamlEtiqueta = paramObjetoColoresDisponibles.ColorXamlEtiqueta
            ColorXamlAtributoClave = paramObjetoColoresDisponibles.ColorXamlAtributoClave
            ColorXamlAtributoValor = paramObjetoColoresDisponibles.ColorXamlAtributoValor
            ColorXamlAtributoSeparador = paramObjetoColoresDisponibles.ColorXamlAtributoSeparador
            ColorXamlComentario = paramObjetoColoresDisponibles.ColorXamlComentario
            ColorXamlTexto = paramObjetoColoresDisponibles.ColorXamlTexto
        End Sub

        ''' <summary>
        ''' Built through the protected constructor, so each clone first runs LoadMemento and reads
        ''' the INI file, and the With block then overrides the listed properties. A file read
        ''' failure therefore makes ToClone, and so ToVO, throw.
        ''' </summary>
        Public Function ToClone() As ColoresDisponiblesSingleton
            Dim objOut As New ColoresDisponiblesSingleton() With {
                .ColorVbNetComentarioNormal = ColorVbNetComentarioNormal,
                .ColorVbNetComentarioXml = ColorVbNetComentarioXml,
                .ColorVbNetTextoNormal = ColorVbNetTextoNormal,
                .ColorVbNetTextoEntreComillas = ColorVbNetTextoEntreComillas,
                .ColorVbNetPalabraClave = ColorVbNetPalabraClave,
                .ColorVbNetPalabraClaveDeControl = ColorVbNetPalabraClaveDeControl,
                .ColorVbNetPalabraClaveOperador = ColorVbNetPalabraClaveOperador,
                .ColorVbNetUnEspacio = ColorBlanco,
                .ColorVbNetParentesisApertura = ColorNegro,
                .ColorVbNetParentesisCierre = ColorNegro,
                .ColorVbNetUnaComillaDoble = ColorNegro,
                .ColorUnaEntidad = ColorUnaEntidad,
                .ColorVbNetUnPunto = ColorVbNetUnPunto,
                .ColorVbNetUnaComa = ColorVbNetUnaComa,
                .ColorHtml5Etiqueta = ColorHtml5Etiqueta,
                .ColorHtml5Atributo = ColorHtml5Atributo,
                .ColorHtml5Evento = ColorHtml5Evento,
                .ColorJavastriptEtiqueta = ColorJavastriptEtiqueta,
                .ColorXamlAngulitos = ColorXamlAngulitos,
                .ColorXamlComillaDoble = ColorXamlComillaDoble,
                .ColorXamlEtiqueta = ColorXamlEtiqueta,
                .ColorXamlAtributoClave = ColorXamlAtributoClave,
                .ColorXamlAtributoValor = ColorXamlAtributoValor,
                .ColorXamlAtributoSeparador = ColorXamlAtributoSeparador,
                .ColorXamlComentario = ColorXamlComentario,
                .ColorXamlTexto = ColorXamlTexto
            }
            ' The copy is a new object, so changing it leaves this instance and the shared
            ' singleton untouched.
            Return objOut
        End Function

#End Region
        '#################################################################################################################################

    End Class

End Namespace
