Imports System.Text
Imports System.Xml
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo.Enumerados
Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter
Imports Microsoft.Win32



Namespace LayerModelo
''' <summary>
''' Clase que modela el autor
''' </summary>
''' <remarks>
''' 1> La clase no crea ninguna [uri]. Solo especifica una [uri]. Otras clases son las responsables de
''' crear las diversas [uri] que especifica esta clase
''' </remarks>
<Serializable()> _
<System.Xml.Serialization.XmlInclude(GetType(System.Text.UnicodeEncoding))> _
Public Class UnAutorVO
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

#Region "Campos privados"
    ''' <summary>
    ''' These six fields are the whole state written to XML and tested by IsEmpty.
    ''' </summary>
    Private campoNombre As String
    Private campoCompanyia As String
    Private campoWebPersonal As UnaUriVO
    Private campoCorreoE As UnaUriVO
    Private campoComentarios As String
    ''' <summary>
    ''' The protected constructor does not set this field, so CreateNew and Empty start with the
    ''' enum's default value.
    ''' </summary>
    Private campoTipoDeAutor As EnumTipoAutor
    ''' <summary>
    ''' [Flag]Para controlar las llamadas redundantes
    ''' </summary>
    <NonSerialized()> _
    Private campoDisposedValue As Boolean

#End Region
#Region "Campos privados"

    ''' <summary>
    ''' Miembros usados en la gestión del documento de salida
    ''' </summary>
    ''' <remarks></remarks>
#Region "Miembros comunes para XML"
    ' Nombre de los nodos estáticos -XML-
    ' Se usan para leer/escribir el documento
    Const XML_Nodo_NOMBRE = "Nombre"
    ''' <summary>
    ''' These are the element names on disk, and changing any text stops files already saved from
    ''' being read. "Company" is not the property name.
    ''' </summary>
    Const XML_Nodo_Company = "Company"

    Const XML_Nodo_WebPersonal = "WebPersonal"
    Const XML_Nodo_CorreoE = "CorreoE"

    Const XML_Nodo_Comentarios = "Comentarios"
    Const XML_Nodo_TipoAutor = "TipoAutor"

    ''' <summary>
    ''' These four names are reused inside both WebPersonal and CorreoE.
    ''' </summary>
    Const XML_Nodo_Uri_Generada = "UriGenerada"
    Const XML_Nodo_Direccion_Salida = "DireccionSalida"
    Const XML_Nodo_Direccion_Llegada = "DireccionLlegada"
    Const XML_Nodo_TipoDeDireccionQueSeGenera = "TipoDeDireccionQueSeGenera"
#End Region ' Miembros usados en la gestión del documento de salida
#End Region ' Campos privados

#Region "Propiedades, métodos, y eventos públicos"

    'Eventos
#Region "Implementacion del item del Evento"

    ''' <summary>
    ''' Se produce cuando cambia el valor de una propiedad
    ''' </summary>
    <NonSerialized()> _
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Validador de la propiedad
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Siempre lanza una excepcion si el objeto es nullo.
    ''' Comprueba que el nombre exista antes de lanzar el evento
    ''' </remarks>
    Protected Overloads Sub OnPropertyChanged(e As System.ComponentModel.PropertyChangedEventArgs)
        ' A Nothing argument raises ArgumentException, not ArgumentNullException. A blank property
        ' name is dropped silently by the overload below.
        If e Is Nothing Then Throw New ArgumentException("No se admiten valores Nothing")
        Me.OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Comprueba que la propiedad tenga un nombre
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged"></param>
    ''' <remarks></remarks>
    Protected Overloads Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        ' La propiedad tiene que tener un nombre
        If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
            ' Obtener el handler y pasarle los parámetros
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If
    End Sub
#End Region

#Region "Propiedades públicas"

    ''' <summary>
    ''' Nombre del autor
    ''' </summary>
    Public Property Nombre As String
        Get
            Return Me.campoNombre
        End Get
        Set(value As String)
            ' String.Equals tells Nothing from an empty string, so replacing one with the other
            ' still raises PropertyChanged.
            If Not (String.Equals(Me.campoNombre, value)) Then
                Me.campoNombre = value
                ' The XML node constant doubles as the notified property name. This holds only
                ' while the constant's text equals the property name, so renaming either one
                ' breaks bindings or the reading of saved files.
                OnPropertyChanged(XML_Nodo_NOMBRE)
            End If
        End Set
    End Property

    ''' <summary>
    ''' [Compañia] asociada al autor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Companyia As String
        Get
            Return Me.campoCompanyia
        End Get
        Set(value As String)
            If Not (String.Equals(Me.campoCompanyia, value)) Then
                Me.campoCompanyia = value
                ' NameOf is needed here because the node name "Company" differs from the property
                ' name.
                OnPropertyChanged(NameOf(Companyia))
            End If
        End Set
    End Property

    ''' <summary>
    ''' [Web] personal del autor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property WebPersonal As UnaUriVO
        Get
            Return Me.campoWebPersonal
        End Get
        Set(value As UnaUriVO)
            ' Change detection goes through Object.Equals, so the equality UnaUriVO defines
            ' decides whether assigning another instance raises the event. Changes made inside the
            ' current uri object raise nothing here.
            If Not (Object.Equals(Me.campoWebPersonal, value)) Then
                Me.campoWebPersonal = value
                ' Notified with the node constant, under the same rule as Nombre.
                OnPropertyChanged(XML_Nodo_WebPersonal)
            End If
        End Set
    End Property

    ''' <summary>
    ''' [Correo-E] del autor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CorreoE As UnaUriVO
        Get
            Return Me.campoCorreoE
        End Get
        Set(value As UnaUriVO)
            If Not (Object.Equals(Me.campoCorreoE, value)) Then
                Me.campoCorreoE = value
                OnPropertyChanged(XML_Nodo_CorreoE)
            End If
        End Set
    End Property


    ''' <summary>
    ''' [Comentarios] sobre el autor
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Comentarios As String
        Get
            Return Me.campoComentarios
        End Get
        Set(value As String)
            If Not (String.Equals(Me.campoComentarios, value)) Then
                Me.campoComentarios = value
                OnPropertyChanged(XML_Nodo_Comentarios)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Identifica el [tipo] de [autor]
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TipoDeAutor As EnumTipoAutor
        Get
            Return Me.campoTipoDeAutor
        End Get
        Set(value As EnumTipoAutor)
            ' Members are compared by name, so a value whose name matches the current one counts
            ' as no change.
            If Not (String.Equals(Me.campoTipoDeAutor.ToString, value.ToString)) Then
                Me.campoTipoDeAutor = value
                OnPropertyChanged(NameOf(TipoDeAutor))
            End If
        End Set
    End Property

#Region "Implementacion subs de IDisposable"
    ''' <summary>Estado del objeto
    ''' Si el campoObjeto ha sido destruido o no
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property
#End Region

#End Region ' Propiedades públicas

#End Region

#Region "Contructors 2020"

    ''' <summary>
    ''' Construye un autor
    ''' </summary>
    ''' <remarks>
    ''' Use el método estático para construir.
    ''' </remarks>
    Protected Sub New()
        ' Dejar al autor sin datos
        Me.campoNombre = String.Empty
        ' Strings start empty, not Nothing, because the meta builders read their Length.
        Me.campoCompanyia = String.Empty
        Me.campoComentarios = String.Empty
        Me.campoWebPersonal = UnaUriVO.CreateNew
        Me.campoCorreoE = UnaUriVO.CreateNew

        ' Encoding.Unicode is UTF-16 little-endian with a byte order mark. XMLOpenFile,
        ' XMLSaveFile and XMLToCadena all use it.
        XMLCodificacion = System.Text.Encoding.Unicode
    End Sub

    ''' <summary>
    ''' Crear un autor
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function CreateNew() As UnAutorVO
        ' Each call returns a new instance, so changing one empty author never affects another.
        Return New UnAutorVO()
    End Function

    ''' <summary>
   ''' Inicializa una instancia de la clase en modo [Solo-Lectura] con el contenido recibido
   ''' </summary>
   ''' <param name="paramTipoDeAutor">Código del tipo de Autor que se construye</param>
   ''' <param name="paramNombre">Nombre</param>
   ''' <param name="paramCompanyia">Compañía</param>
   ''' <remarks>
   ''' Si no se se asignan referencias a las [uris] recibidas se crean y se inicializan. En caso
   ''' de asignar a alguna de ellas la referencia [nothing] se crean instancias a las [uris] en
   ''' cuestión pero sin contenido
   ''' </remarks>
    Public Shared Function Create(paramTipoDeAutor As EnumTipoAutor,
                                      paramNombre As String, paramCompanyia As String,
                                      paramWebPersonal As UnaUriVO, paramCorreoE As UnaUriVO,
                                      paramComentarios As String) As UnAutorVO
        ' Values go through the setters, which raise PropertyChanged, but no handler can be
        ' attached yet.
        Dim miInstancia As New UnAutorVO
        ' The same precondition as the full constructor applies: name, company and comments should
        ' not be Nothing.
        miInstancia.Nombre = paramNombre
        miInstancia.Companyia = paramCompanyia
        miInstancia.WebPersonal = UnaUriVO.Create(paramWebPersonal)
        miInstancia.CorreoE = UnaUriVO.Create(paramCorreoE)
        miInstancia.Comentarios = paramComentarios
        miInstancia.TipoDeAutor = paramTipoDeAutor
        Return miInstancia
    End Function

    ''' <summary>
    ''' Inicializa una instancia de la clase al estado inicial
    ''' </summary>
    ''' <param name="paramTipoDeAutor"></param>
    ''' <remarks></remarks>
    Public Sub New(paramTipoDeAutor As EnumTipoAutor)
        ' The author gets a type but is otherwise empty, so IsEmpty is False unless the type is
        ' None.
        Me.New(paramTipoDeAutor, String.Empty, String.Empty,
            UnaUriVO.CreateNew, UnaUriVO.CreateNew, String.Empty)
    End Sub

    ''' <summary>
    ''' Inicializa una instancia de la clase con el contenido recibido
    ''' </summary>
    ''' <param name="paramTipoDeAutor">Código del tipo de Autor que se construye</param>
    ''' <param name="paramNombre">Nombre</param>
    ''' <param name="paramCompanyia">Nombre de la compañía</param>
    ''' <param name="paramWebPersonal">Web Personal</param>
    ''' <param name="paramCorreoE">Correo Electrónico</param>
    ''' <param name="paramComentarios">Comentarios</param>
    ''' <remarks></remarks>
    Public Sub New(paramTipoDeAutor As EnumTipoAutor,
                       paramNombre As String, paramCompanyia As String,
                       paramWebPersonal As UnaUriVO, paramCorreoE As UnaUriVO,
                       paramComentarios As String)
        ' Dejar al autor sin datos
        Me.campoNombre = String.Empty
        Me.campoWebPersonal = UnaUriVO.CreateNew
        Me.campoCorreoE = UnaUriVO.CreateNew
        XMLCodificacion = System.Text.Encoding.Unicode

        ' Pass empty strings, not Nothing, for name, company and comments. Company and comments
        ' are not preset, so the setter keeps Nothing, and ToMeta and ToListaDeValoresDublinCore
        ' read Length on these values.
        Me.Nombre = paramNombre
        Me.Companyia = paramCompanyia
        Me.WebPersonal = UnaUriVO.Create(paramWebPersonal)
        Me.CorreoE = UnaUriVO.Create(paramCorreoE)
        Me.Comentarios = paramComentarios
        Me.TipoDeAutor = paramTipoDeAutor
    End Sub

    ''' <summary>
    ''' Resetea el autor al estado inicial
    ''' </summary>
    ''' <remarks>
    ''' Solo se deben eliminar los [valores] asignados a las [uris] pero no las [uris] en si.
    ''' Cada [uri] por separado decide si continua funcionando o no. Es posible que haya
    ''' alguna [Uri] que ya no funcione/no tenga sentido y sin embargo si lo tienen otras en
    ''' esta misma clase. No estoy forzando a que todas las [uris] tengan un mismo estado
    ''' </remarks>
    Public Sub Reset()
        ' Each changed value raises PropertyChanged through its setter. The uris are reset through
        ' their own Reset, not replaced, so no WebPersonal or CorreoE notification comes from this
        ' class.
        Me.TipoDeAutor = EnumTipoAutor.None
        Me.Nombre = String.Empty
        Me.Companyia = String.Empty
        Me.WebPersonal.Reset()
        Me.CorreoE.Reset()
        Me.Comentarios = String.Empty
    End Sub

    ''' <summary>
    ''' Construye una instancia de la clase en modo [Solo-Lectura]
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Empty() As UnAutorVO
        'Crear un autor al estado inicial
        Return UnAutorVO.CreateNew()
    End Function

    ''' <summary>
    ''' Identifica si el autor está en el estado inicial
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' La [marca] no se especifica en si misma, si no el modo en que se genera en los diferentes
    ''' meta-elementos. Sintácticamente es una simplificación, pero ya que no tiene identidad propia
    ''' sino diferentes manifestaciones... Resulta mas practico que este en este nivel que en el
    ''' correspondiente a la clase meta o incluso a la diferente clase manifestación
    ''' </remarks>
    Public Function IsEmpty() As Boolean
        '______________________________________________________________________
        ' Valor inicial
        ' Construir
        Dim miEstado As Boolean = False

        ' The type must be None and all five other parts empty. Strings use IsNullOrEmpty, so a
        ' whitespace-only name counts as content here, though ToInforme prints it as "Null /
        ' Empty". The Catch only rethrows.
        Try
            '__________________________________________________________________
            ' Control del [tipo del autor]
            ' Es obligatorio que tenga algún valor
            If (TipoDeAutor = EnumTipoAutor.None) _
               AndAlso String.IsNullOrEmpty(Me.Nombre) _
               AndAlso String.IsNullOrEmpty(Me.Companyia) _
               AndAlso (Me.WebPersonal.IsEmpty) _
               AndAlso (Me.CorreoE.IsEmpty) _
               AndAlso String.IsNullOrEmpty(Me.Comentarios) Then
                miEstado = True
            End If
        Catch ex As Exception
            Throw
        End Try

        '______________________________________________________________________
        ' Devolver resultado
        Return miEstado
    End Function

#End Region ' Constructors

#Region "Entrada/Salida de datos"

    ''' <summary>
    ''' Entrega una cadena con el valor del autor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Returns the name as it is, which may be empty, or Nothing after Dispose or a Nothing
        ' argument.
        Return Me.Nombre
    End Function

    ''' <summary>
    ''' Entrega el contenido de la clase en formato humanamente entendible
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Útil para tareas de documentación y depuración</remarks>
    Public Function ToInforme() As String
        '______________________________________________________________________
        ' Valor inicial
        ' Construir un StringWriter para olvidarme del resto de recursos.
        Using miSalida As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)

            '__________________________________________________________________
            ' Valor inicial
            ' Marcar el punto de partida
            miSalida.WriteLine("----")
            ' DeclaringType is the class that declares this method, so subclasses still report
            ' UnAutorVO. The XML root name is built the same way.
            miSalida.WriteLine("Clase [{0}]",
                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name())

            ' {0,-25} pads the label on the right to 25 characters so the colons line up.
            miSalida.WriteLine("{0,-25}: [{1}]", " - Tipo         ", Me.TipoDeAutor.ToString)
            ' Nombre
            If String.IsNullOrWhiteSpace(Me.Nombre) Then
                ' Blank and whitespace-only names print as "Null / Empty".
                miSalida.WriteLine("{0,-25}: [{1}]", " - Nombre       ", "Null / Empty")
            Else
                miSalida.WriteLine("{0,-25}: [{1}]", " - Nombre       ", Me.Nombre)
            End If

            ' Web personal
            miSalida.WriteLine("{0,-25}", " - Web personal ")
            ' The uri report goes on its own lines, under a label with no colon.
            miSalida.WriteLine(Me.WebPersonal.ToInforme)

            ' Correo E
            miSalida.WriteLine("{0,-25}", " - CorreoE      ")
            miSalida.WriteLine(Me.CorreoE.ToInforme)

            ' Compañia
            If String.IsNullOrWhiteSpace(Me.Companyia) Then
                miSalida.WriteLine("{0,-25}: [{1}]", " - Compañía     ", "Null / Empty")
            Else
                miSalida.WriteLine("{0,-25}: [{1}]", " - Compañía     ", Me.Companyia)
            End If

            ' Comentarios
            ' Al ser el último valor no tiene [crlf] final
            If String.IsNullOrWhiteSpace(Me.Comentarios) Then
                ' Write, not WriteLine, so the report has no trailing newline. Callers that join
                ' reports add their own.
                miSalida.Write("{0,-25}: [{1}]", " - Comentarios  ", "Null / Empty")
            Else
                miSalida.Write("{0,-25}: [{1}]", " - Comentarios  ", Me.Comentarios)
            End If

            '__________________________________________________________________
            ' Devolver resultado
            ' Volcar en la salida el contenido del buffer
            miSalida.Flush()
            Return miSalida.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Lista de [valores Dublin-Core (DC)] para el autor actual
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' [ SharedArray.DC_Descriptor ]= [ ToListaDeValoresDublinCore () ]
    ''' Se usa como información auxiliar para generar el elemento [meta]
    ''' correspondiente a los autores en XHTML
    ''' </remarks>
    Public Function ToListaDeValoresDublinCore() As String
        '______________________________________________________________________
        Using miSalida As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            ' Only the "; " separators depend on this flag; a field is written only when its text
            ' is non-empty.
            Dim existeAlguno As Boolean = False

            '__________________________________________________________________
            ' Contenido del name
            If (Me.Nombre.Length > 0) Then
                ' Each item is four spaces plus " key=value", so it starts with five spaces. With
                ' Nombre "X", Companyia "Y" and the rest empty, the result is "     name=X; ", a
                ' newline, "     cia=Y", and a final newline.
                miSalida.Write("    ")
                ' Values are written as they are. ToMeta runs name, company and comments through
                ' MontarTextoParaNodoXhtml.
                miSalida.Write(" name=" & Me.Nombre)
                existeAlguno = True
            End If

            ' Añadir la web personal al Content
            If (Me.WebPersonal.ZUriGenerada.Length > 0) Then
                If (existeAlguno) Then
                    ' The separator is written with WriteLine, so every item after the first
                    ' starts on a new line. Line breaks here are Environment.NewLine, unlike the
                    ' vbCrLf used by ToMeta.
                    miSalida.WriteLine("; ")
                End If
                miSalida.Write("    ")
                miSalida.Write(" web=" & Me.WebPersonal.ZUriGenerada)
                existeAlguno = True
            End If

            ' Añadir el correo electrónico al contenido 'content'
            If (Me.CorreoE.ZUriGenerada.Length > 0) Then
                If (existeAlguno) Then
                    miSalida.WriteLine("; ")
                End If
                miSalida.Write("    ")
                miSalida.Write(" email=" & Me.CorreoE.ZUriGenerada)
                existeAlguno = True
            End If

            ' Añadir la compañía al Content
            If (Me.Companyia.Length > 0) Then
                If (existeAlguno) Then
                    miSalida.WriteLine("; ")
                End If
                miSalida.Write("    ")
                miSalida.Write(" cia=" & Me.Companyia)
                existeAlguno = True
            End If

            ' Añadir los comentarios al Content
            If (Me.Comentarios.Length > 0) Then
                If (existeAlguno) Then
                    miSalida.WriteLine("; ")
                End If
                miSalida.Write("    ")
                ' No continuar, es el último campo
                miSalida.Write(" comments=" & Me.Comentarios)
                existeAlguno = True
            End If
            ' The result always ends with a newline, so an author with no content yields a lone
            ' newline.
            miSalida.WriteLine()
            Return miSalida.ToString()
        End Using
    End Function


    ''' <summary>
    ''' [Destructor explícito]
    ''' Destruir todos los recursos manejados u otros que esta
    ''' clase haya podido crear
    ''' </summary>
    ''' <remarks>
    ''' <para>Debe cambiar la creación de todas las [uris] para usar
    ''' el método [Using] De esta forma no tendrá que preocuparse
    ''' de destruirlas de manera explícita.
    ''' </para>
    ''' <para>Por ser una entidad de valor (no de identidad) no usamos
    ''' la destrucción explicita ni el método [using] si asignamos a
    ''' las propiedades como en el ejemplo. ya que el acceso a las propiedades
    ''' asigna valores pero no copia el objeto, de tal forma que si yo crearo un objeto
    ''' y se lo asigno a una propiedad y desoués lo destruyo en el fondo he destruido
    ''' un objeto al que yo no tengo referencia en mi entorno de programacion, y que ahora
    ''' no puedo compartir con el área en la que creé la entidad.</para>
    ''' Más halla de las consideraciones que yo hago debería ser el y solo el creador
    ''' de un objeto el responsable y/o único elemento capaz de destruirlo y por tanto
    ''' este [destructor] el lugar en el que se deben destruir/dispose los miembros privados
    ''' de la clase, ya que por defecto (sin el [destructor]) no se llevan bien los miembros
    ''' [privados creados] de los objetos.
    ''' </remarks>
    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        '__________________________________________________________________
        ' Proteger contra las llamadas redundantes
        If Not Me.campoDisposedValue Then
            ' marcar el estado como descargado
            Me.campoDisposedValue = True

            ' Only the encoding depends on the disposing flag; the fields below are cleared in
            ' both cases.
            If paramQuienMeLLama Then
                ' Marco manejador de archivos como eliminado
                If (Me.XMLCodificacion IsNot Nothing) Then Me.XMLCodificacion = Nothing
            End If
            ' Todos los archivos no manejados son automaticamente
            ' liberados
            '
            ' Proceso:
            ' 1> Tipo Base
            ' 2> Interfaces
            ' 3> Miembros

            ' 1> Tipo Base
            ' No usa

            ' 2> Interfaces
            ' No usa

            ' 3> Miembros
            Me.campoNombre = Nothing
            Me.campoCompanyia = Nothing
            ' The uri objects are only dereferenced here, not disposed. After this, WebPersonal
            ' and CorreoE return Nothing, so IsEmpty, ToMeta, ToMetaDublinCore, ToInforme and
            ' XMLToCadena throw NullReferenceException. IsDisposed stays readable.
            Me.campoWebPersonal = Nothing

            Me.campoCorreoE = Nothing
            Me.campoComentarios = Nothing
            Me.campoTipoDeAutor = EnumTipoAutor.None
        End If
    End Sub

    ''' <summary>
    ''' Procedimiento de destrucción
    ''' </summary>
    ''' <remarks>
    ''' Elemento de respuesta Sistema/Código tras la llamada
    ''' al método de [Dispose]
    ''' </remarks>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este código. Coloque el código de limpieza
        ' en el método Dispose(ByVal disposing As Boolean)
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>
    ''' Crear una etiqueta [meta] de XHTML  ://www.w3.org/1999/xhtml
    ''' para este autor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' <code>
    ''' ' &lt;meta name='author' content='Nombre del autor. Web personal'/&gt;
    ''' </code>
    ''' </remarks>
    Public Function ToMeta() As String
        Return Me.ToMeta(False)
    End Function

    ''' <summary>
    ''' Crear una etiqueta [meta] de XHTML  ://www.w3.org/1999/xhtml
    ''' para este autor
    ''' </summary>
    ''' <param name="MostrarComentarios"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <code>
    ''' ' &lt;meta name='author' content='Nombre del autor. Web personal'/&gt;
    ''' </code>
    ''' </remarks>
    Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String
        '_____________________________________________________________________
        ' Valor inicial
        ' Devolver "" si no tiene ningún valor
        If Me.IsEmpty Then Return String.Empty

        '_____________________________________________________________________
        ' Valor inicial
        ' Constuir el buffer
        Dim MiBufferAuxiliar As New Text.StringBuilder(2048)

        '_____________________________________________________________________
        ' Valor inicial
        ' Constuir el meta-elemento
        Dim MiBufferOutPut As New Text.StringBuilder(2048)

        '_____________________________________________________________________
        ' Construir e inicializar las variables con
        ' contenido "especial"
        Dim comilla As Char
        ' ConvertFromUtf32 returns a one-character string. Assigning it to a Char keeps that
        ' character, the double quote placed around the attribute values.
        comilla = Char.ConvertFromUtf32(34)

        '_____________________________________________________________________
        ' Contenido del '$name'
        If (Me.Nombre.Length > 0) Then
            ' The content opens with a CrLf, so the attribute value spans several lines. vbCrLf is
            ' fixed, whatever the platform newline is.
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" name=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
        End If

        ' Añadir la web personal al Content
        If (Me.WebPersonal.ZUriGenerada.Length > 0) Then
            ' Every later field is prefixed with "; " whether or not a name came first. With an
            ' empty name and company "Y", the content is "; " plus CrLf plus "     cia=Y".
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            ' The uris are appended as ZUriGenerada returns them. Only name, company and comments
            ' pass through MontarTextoParaNodoXhtml.
            MiBufferAuxiliar.Append(" web=" & Me.WebPersonal.ZUriGenerada)
        End If

        ' Añadir el correo electrónico al contenido 'content'
        If (Me.CorreoE.ZUriGenerada.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" email=" & Me.CorreoE.ZUriGenerada)
        End If

        ' Añadir la compañía al Content
        If (Me.Companyia.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" cia=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
        End If

        ' Añadir los comentarios al Content
        If (Me.Comentarios.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" comments=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
        End If

        '_____________________________________________________________________
        ' Dar formato al nodo segun los requerimientos de cada tipo de autor
        ' Usar setencia Select case
        '
        ' Esta es la [marca del tipo de autor] que tiene el [Campo actual]

        Select Case Me.TipoDeAutor
            ' IsEmpty above returns an empty string only when everything is empty. An author of
            ' type None that still has data also returns an empty string here.
            Case Is = EnumTipoAutor.None
                Return String.Empty

            Case Is = EnumTipoAutor.Autor
                ' Bloque del 'autor'
                ' <meta name="author" content="...">
                If (MostrarComentarios) Then
                    ' With comments, two HTML comment lines, each ending in CrLf, come before the
                    ' tag.
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    MiBufferOutPut.Append("<!-- Autor, El autor del documento  --> " & vbCrLf)
                End If
                ' The quote character goes around the meta name and the content, and the content
                ' is inserted as built, line breaks included. For type Autor with Nombre "X" and
                ' nothing else, the content is CrLf plus "     name=X".
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}author{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            Case Is = EnumTipoAutor.Publicador
                ' Bloque del 'publicador'
                ' <meta name="Publisher" content="...">
                If (MostrarComentarios) Then
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    ' Publicador (editor), quien lo pone en la red
                    MiBufferOutPut.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbCrLf)
                End If
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}Publisher{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            Case Is = EnumTipoAutor.Colaborador
                ' Bloque del 'colaborador'
                ' <meta name="Contributor" content="...">
                If (MostrarComentarios) Then
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    ' Contribuidor (Contributor), alguien que contribuye a escribir el documento
                    MiBufferOutPut.Append("<!-- Contribuidor (Contributor), alguien que contribuye a escribir el documento --> " & vbCrLf)
                End If
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}Contributor{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            ' Any value other than the four handled above ends here. The message carries the
            ' current UTC time, so its text differs on every call.
            Case Else
                ' Se ha producido un error en la enumeración
                Using miSalida As New IO.StringWriter()
                    miSalida.Write("ERROR EN:")
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    miSalida.WriteLine(".")
                    miSalida.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    miSalida.WriteLine("DESCRIPCION  : ")
                    miSalida.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                    miSalida.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                    miSalida.WriteLine("Este error se ha producido porque se han modificado los miembros")
                    miSalida.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                    miSalida.WriteLine("/Eof")
                    Throw New System.ComponentModel.InvalidEnumArgumentException(miSalida.ToString)
                End Using
        End Select

        '_____________________________________________________________________
        ' Entregar el resultado
        Return MiBufferOutPut.ToString

    End Function

    ''' <summary>
    ''' Crear una etiqueta [meta] de XHTML  ://www.w3.org/1999/xhtml
    ''' para este autor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' <code>
    ''' ' &lt;meta name="DC.creator" content="Nombre del autor. Web personal"/&gt;
    ''' </code>
    ''' </remarks>
    Public Function ToMetaDublinCore() As String
        Return Me.ToMetaDublinCore(False)
    End Function

    ''' <summary>
    ''' Crear una etiqueta [meta] de XHTML  ://www.w3.org/1999/xhtml
    ''' para este autor usando los marcadores DublinCore
    ''' </summary>
    ''' <param name="MostrarComentarios"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <para>
    ''' Una [meta] en DublinCore sería así, es una obligación que sintácticamente
    ''' tenga la misma estructura que una de corriente
    ''' </para>
    ''' <code>
    ''' &lt;meta name="DC.creator" content="Nombre del autor. Web personal"/&gt;
    ''' </code>
    ''' </remarks>
    Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String
        '_____________________________________________________________________
        ' Valor inicial
        ' Devolver "" si no tiene ningún valor
        If Me.IsEmpty Then Return String.Empty

        '_____________________________________________________________________
        ' Valor inicial
        ' Constuir el buffer
        Dim MiBufferAuxiliar As New Text.StringBuilder(2048)

        '_____________________________________________________________________
        ' Valor inicial
        ' Constuir el meta-elemento
        Dim MiBufferOutPut As New Text.StringBuilder(2048)

        '_____________________________________________________________________
        ' Construir e inicializar las variables con
        ' contenido "especial" usadas para dar formato a la salida del meta-elemento
        Dim comilla As Char
        ' The quote character and the content layout are the same as in ToMeta; only the meta
        ' names differ.
        comilla = Char.ConvertFromUtf32(34)

        '_____________________________________________________________________
        ' Contenido del '$name'
        ' Añadir el nombre al Content
        If (Me.Nombre.Length > 0) Then
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" name=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Nombre))
        End If

        ' Añadir la web personal al Content
        If (Me.WebPersonal.ZUriGenerada.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" web=" & Me.WebPersonal.ZUriGenerada)
        End If

        ' Añadir el correo electrónico al contenido 'content'
        If (Me.CorreoE.ZUriGenerada.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" email=" & Me.CorreoE.ZUriGenerada)
        End If

        ' Añadir la compañía al Content
        If (Me.Companyia.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" cia=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Companyia))
        End If

        ' Añadir los comentarios al Content
        If (Me.Comentarios.Length > 0) Then
            MiBufferAuxiliar.Append("; ")
            MiBufferAuxiliar.Append(vbCrLf)
            MiBufferAuxiliar.Append("    ")
            MiBufferAuxiliar.Append(" comments=" & ConvertEntidades.MontarTextoParaNodoXhtml(Me.Comentarios))
        End If

        '_____________________________________________________________________
        ' Dar formato al nodo segun los requerimientos de cada tipo de autor
        ' Usar setencia Select case
        '
        ' Esta es la [marca del tipo de autor] que tiene el [Campo actual]
        Select Case Me.TipoDeAutor
            Case Is = EnumTipoAutor.Autor
                ' Bloque del 'autor'
                ' <meta name="DC.creator" content="...">
                If (MostrarComentarios) Then
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    MiBufferOutPut.Append("<!-- Autor, El autor del documento  --> " & vbCrLf)
                End If
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}DC.creator{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            Case Is = EnumTipoAutor.Publicador
                ' Bloque del 'publicador informático'
                ' <meta name="DC.publisher" content="...">
                If (MostrarComentarios) Then
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    MiBufferOutPut.Append("<!-- Publicador (editor), quien lo pone en la red  --> " & vbCrLf)
                End If
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}DC.publisher{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            Case Is = EnumTipoAutor.Colaborador
                ' Bloque del 'colaborador'
                ' <meta name="DC.contributor" content="...">
                If (MostrarComentarios) Then
                    MiBufferOutPut.Append("<!--  '  --> " & vbCrLf)
                    MiBufferOutPut.Append("<!-- Contribuidor, alguien que contribuye en el documento --> " & vbCrLf)
                End If
                MiBufferOutPut.Append(
                    String.Format("<meta name={0}DC.contributor{0} content={0}{1}{0} />",
                                  comilla, MiBufferAuxiliar.ToString))

            ' None adds nothing, so the result is an empty string, as in ToMeta.
            Case Is = EnumTipoAutor.None
            ' No añadir nada

            Case Else
                ' Se ha producido un error en la enumeración
                Using miSalida As New IO.StringWriter()
                    miSalida.Write("ERROR EN:")
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    miSalida.WriteLine(".")
                    miSalida.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                    miSalida.WriteLine("DESCRIPCION  : ")
                    miSalida.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                    miSalida.WriteLine("Valor recibido : {0} ", Me.TipoDeAutor.ToString)
                    miSalida.WriteLine("Este error se ha producido porque se han modificado los miembros")
                    miSalida.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                    miSalida.WriteLine("/Eof")
                    Throw New System.ComponentModel.InvalidEnumArgumentException(miSalida.ToString)
                End Using
        End Select


        '_____________________________________________________________________
        ' Fin del método
        Return MiBufferOutPut.ToString

    End Function


#End Region ' Entrada/Salida de datos

#Region "Entrada/Salida para XML"
    ''' <summary>
    ''' Miembros usados en la gestión del documento de salida
    ''' </summary>
    ''' <remarks></remarks>
#Region "Miembros comunes para XML"

    ''' <summary>
    ''' Set by every constructor and cleared by Dispose(True). It is read by XMLOpenFile,
    ''' XMLSaveFile and XMLToCadena.
    ''' </summary>
    Private Property XMLCodificacion As Encoding

    ''' <summary>
    ''' Devuelve el nombre del nodo/raiz para representar como
    ''' documento XML el contenido de la clase
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function XMLGetNombreNodoRaiz() As String

        ' Leer los atributos de la clase en tiempo de ejecución
        Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name()
    End Function

    ''' <summary>
    ''' Devolver el texto de la marca de fichero XML de salida
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function XMLGetTextoComentarioFichero() As String

        ' The text starts with an empty line and ends with four spaces, so it sits on its own
        ' lines inside the XML comment. It includes the UTC time, so two saves of the same author
        ' differ whenever the time differs.
        Using miSalida As New System.IO.StringWriter
            miSalida.WriteLine("")
            miSalida.WriteLine("     ............................................................ ")
            miSalida.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
            miSalida.WriteLine("     Generado por la clase: {0}",
                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name())
            miSalida.WriteLine("     Autor: mailto:administrador@autor.example")
            miSalida.WriteLine("     ............................................................ ")
            miSalida.Write("    ")
            miSalida.Flush()
            Return miSalida.ToString
        End Using
    End Function

#End Region ' Miembros comunes para XML

#Region "Abrir/Salvar XML de forma dialogada"

    ''' <summary>
    ''' Carga el contenido y la configuración del autor
    ''' </summary>
    ''' <param name="paramNombreFicheroXML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLOpenFile(paramNombreFicheroXML As String) As String
        Try
            Dim cadenaConLasPropiedadesXML As String = String.Empty
            ' A StreamReader given an encoding still detects a byte order mark, so files with a
            ' UTF-8 or UTF-16 mark both load. Files without a mark are decoded as XMLCodificacion.
            Using iOFichero As New IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                ' Cargar la información desde el archivo xml
                cadenaConLasPropiedadesXML = iOFichero.ReadToEnd
            End Using
            ' XMLFromCadena resets the author first and rethrows malformed XML, which is wrapped
            ' below.
            Me.XMLFromCadena(cadenaConLasPropiedadesXML)
            ' Returns the file text as read.
            Return cadenaConLasPropiedadesXML
        Catch ex As IO.FileNotFoundException
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New IO.FileNotFoundException(miSalida.ToString, ex)
            End Using
        Catch ex As Exception
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Salva la configuración en un documento xml
    ''' </summary>
    ''' <param name="paramNombreFicheroXML"></param>
    ''' <remarks></remarks>
    Public Sub XMLSaveFile(paramNombreFicheroXML As String)
        '---------------------------------------------------------------------
        ' Debe definirse la [codificación] previamente para jugar con ello
        ' luego
        Try
            ' Obtener el documento completo

            Dim miContenido As String = Me.XMLToDocumento

            ' Construir el StreamWriter sobre el fichero que se quiere crear
            Dim oFile As New IO.FileStream(paramNombreFicheroXML, IO.FileMode.Create)

            ' Escribir toda la información
            Using oWriter As New IO.StreamWriter(oFile, Me.XMLCodificacion)
                ' FileMode.Create replaces an existing file. Disposing the StreamWriter also
                ' closes the FileStream it was built on.
                oWriter.Write(miContenido)
            End Using
        Catch ex As Exception
            ' Any failure, such as a missing directory or denied access, is rethrown as a plain
            ' Exception with the original as InnerException.
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Salva el contenido y la configuración del autor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLSaveFileDialog()
        Dim paramNombreFicheroXML As String

        Try
            ' Show save file dialog box
            'http://www.oxygenxml.com/forum/topicf5.html
            'http://www.csharp-station.com/Tutorials/AdvancedWin/Lesson05.aspx
            Dim dlg As New Microsoft.Win32.SaveFileDialog() With {
                    .DefaultExt = ".xml",
                    .Filter = "xml documents (.xml)|*.xml"
                }
            ' ShowDialog returns False or Nothing when no file is chosen. The comparison with True
            ' treats both as no, so cancelling saves nothing and raises nothing.
            Dim result? As Boolean = dlg.ShowDialog()

            ' Process save file dialog box results
            If result = True Then
                ' Errors from XMLSaveFile arrive already wrapped and are wrapped once more below.
                paramNombreFicheroXML = dlg.FileName

                ' Salvar los datos
                Me.XMLSaveFile(paramNombreFicheroXML)
            End If
        Catch ex As Exception
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Cargar el contenido y la configuración del autor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLOpenFileDialog()
        Dim paramNombreFicheroXML As String

        Try
            ' Show open file dialog box
            'http://www.oxygenxml.com/forum/topicf5.html
            'http://www.csharp-station.com/Tutorials/AdvancedWin/Lesson05.aspx
            Dim Dlg As New Microsoft.Win32.OpenFileDialog
            Dlg.DefaultExt = ".xml"
            Dlg.Filter = "Xml documents (.xml)|*.xml"
            ' Mostrar la ventana de diálogo
            Dim result? As Boolean = Dlg.ShowDialog

            ' Si el resultado es [cierto] se ha hecho click en el botón [abrir]
            ' del cuadro de dialogo
            If result = True Then
                ' The text returned by XMLOpenFile is discarded; the loaded values are on this
                ' object.
                paramNombreFicheroXML = Dlg.FileName

                ' Cargar los datos
                Me.XMLOpenFile(paramNombreFicheroXML)
            End If
        Catch ex As Exception
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Sub

#End Region ' Abrir/Salvar XML de forma dialogada

#Region "Exportar/Importar XML"

    ''' <summary>
    ''' Devuelve el documento XML completo con el contenido del autor
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToDocumento() As String
        Try
            ' True adds the XML declaration and the file comment; XMLSaveFile writes this form.
            Return XMLToCadena(True)
        Catch ex As Exception
            Using miSalida As New IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Saca el contenido de la clase como una cadena de caracteres
    ''' en codificación UNICODE que representa un documento XML
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' El [Encoding] usado es el de la [conf sys]
    ''' </remarks>
    Public Function XMLToCadena() As String
        ' No declaration and no comment; XMLFromCadena accepts this form as well.
        Return Me.XMLToCadena(False)
    End Function

    ''' <summary>
    ''' Saca el contenido de la clase como una cadena de caracteres
    ''' en codificación UNICODE que representa un documento XML
    ''' </summary>
    ''' <param name="paramMostrarComentarios">
    ''' False Creamos un objeto sin la marca de UNICODE y False la marca
    ''' </param>
    ''' <returns></returns>
    ''' <remarks>
    ''' El [Encoding] usado es el de la [conf sys]
    ''' </remarks>
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        ' This stays empty only if the writer block throws, and then the exception propagates.
        Dim elContenidoDelArchivoXML As String = String.Empty
        Try
            ' Construir el origen del xml
            Dim inMemoryBuffer As New System.IO.MemoryStream(1024)

            ' Construir el writer para ese xml
            Dim writerSettings As New XmlWriterSettings()
            writerSettings.Indent = True
            writerSettings.IndentChars = ("    ")
            ' Document conformance requires exactly one root element, so everything below is
            ' written inside the root opened in step 1.
            writerSettings.ConformanceLevel = ConformanceLevel.Document
            ' The same encoding sets the byte order mark and the encoding named in the XML
            ' declaration. XMLSaveFile writes the text with this same property, so a saved file
            ' and its declaration agree while the property is unchanged.
            writerSettings.Encoding = Me.XMLCodificacion
            ' The XML declaration is written only when comments are requested. XMLToCadena()
            ' yields the bare root element, and XMLToDocumento yields a full document with the
            ' declaration and the file comment.
            writerSettings.OmitXmlDeclaration = True
            If (paramMostrarComentarios) Then writerSettings.OmitXmlDeclaration = False

            ' CloseOutput keeps its default, so disposing the writer does not close the memory
            ' stream. The read-back happens inside this block in any case.
            Using newXmlWriter As XmlWriter = XmlWriter.Create(inMemoryBuffer, writerSettings)
                ' 1> Abrir el documento, escribir la raiz
                newXmlWriter.WriteStartElement(Me.XMLGetNombreNodoRaiz())

                ' 2> Escribir la informacion del comentario
                If paramMostrarComentarios Then newXmlWriter.WriteComment(Me.XMLGetTextoComentarioFichero())

                ' 3> Escribir el contenido de las propiedades
                ' Contenido en forma de elementos del documento
                newXmlWriter.WriteElementString(XML_Nodo_NOMBRE, Me.Nombre)
                newXmlWriter.WriteElementString(XML_Nodo_Company, Me.Companyia)

                ' Web Personal
                ' Este elemento se construye como el conjunto de varias propiedades
                newXmlWriter.WriteStartElement(XML_Nodo_WebPersonal)
                newXmlWriter.WriteElementString(XML_Nodo_Direccion_Salida, Me.WebPersonal.ZDireccionSalida)
                newXmlWriter.WriteElementString(XML_Nodo_Direccion_Llegada, Me.WebPersonal.ZDireccionLlegada)

                ' Address types are stored by enum member name and read back with Enum.Parse, so
                ' renaming a member of ETipoDireccion stops older files from loading.
                Dim laTemporalParaTipoDeDireccionQueSeGenera As String =
                        Me.WebPersonal.ZTipoDireccionQueSeGenera.ToString
                newXmlWriter.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera,
                                                    laTemporalParaTipoDeDireccionQueSeGenera)
                ' Para la propiedad adicional usada para no generar el enlace ...
                newXmlWriter.WriteElementString(XML_Nodo_Uri_Generada, Me.WebPersonal.ZUriGenerada)
                ' Cerrar el elemento Web-personal
                newXmlWriter.WriteEndElement()

                ' CorreoE
                ' Este elemento se construye como el conjunto de varias propiedades
                newXmlWriter.WriteStartElement(XML_Nodo_CorreoE)
                newXmlWriter.WriteElementString(XML_Nodo_Direccion_Salida, Me.CorreoE.ZDireccionSalida)
                newXmlWriter.WriteElementString(XML_Nodo_Direccion_Llegada, Me.CorreoE.ZDireccionLlegada)
                laTemporalParaTipoDeDireccionQueSeGenera = Me.CorreoE.ZTipoDireccionQueSeGenera.ToString
                newXmlWriter.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera,
                                                    laTemporalParaTipoDeDireccionQueSeGenera)
                ' Para la propiedad adicional usada para no generar el enlace ...
                newXmlWriter.WriteElementString(XML_Nodo_Uri_Generada, Me.CorreoE.ZUriGenerada)
                ' Cerrar el elemento CorreoE
                newXmlWriter.WriteEndElement()

                ' Comentarios
                newXmlWriter.WriteElementString(XML_Nodo_Comentarios, Me.Comentarios)

                ' Tipo de autor
                newXmlWriter.WriteStartElement(XML_Nodo_TipoAutor)
                ' The author type is stored by member name. XMLFromCadena accepts only the four
                ' names it lists.
                newXmlWriter.WriteString(Me.TipoDeAutor.ToString)
                newXmlWriter.WriteEndElement()


                ' 4> Cerrar el documento
                newXmlWriter.WriteEndElement()

                ' 5> Devolver el contenido
                ' Volcar el contenido del buffer en la salida
                newXmlWriter.Flush()
                ' The memory stream is read back through a StreamReader that detects the byte
                ' order mark. With XMLCodificacion set to Unicode, the writer put a UTF-16 mark at
                ' the start, and the reader decodes by it and strips it, so the returned string
                ' begins with the first tag. An encoding that writes no byte order mark would be
                ' read back as UTF-8.
                Dim arcImportado As New IO.StreamReader(inMemoryBuffer)
                ' Rewind after the flush and before ReadToEnd. The reader reads nothing until
                ' ReadToEnd, so creating it one line earlier does no harm, but reading before the
                ' seek would return an empty string.
                inMemoryBuffer.Seek(0, IO.SeekOrigin.Begin)
                elContenidoDelArchivoXML = arcImportado.ReadToEnd
            End Using

        Catch ex As Exception
            ' Propagar el error
            Throw
        End Try
        Return elContenidoDelArchivoXML
    End Function

    ''' <summary>
    ''' Establece el contenido a partir de
    ''' una cadena en codificación UNICODE que representa un documento XML
    ''' </summary>
    ''' <param name="paramUnaCadenaXML"></param>
    ''' <remarks></remarks>
    Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)
        ' Validar el contenido de la cadena recibido
        If (paramUnaCadenaXML Is Nothing) Then
            ' The reported parameter name is "UnaCadenaXML", without the param prefix.
            Throw New ArgumentNullException("UnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
        End If

        ' Whitespace-only text is not treated as empty here. It reaches LoadXml, whose
        ' XmlException is rethrown below, leaving the author reset.
        If (paramUnaCadenaXML.Length = 0) Then
            ' No se ha recibido nada útil
            ' Pero como el estado resultante es identico al inicial
            ' aprobecho para ponerlo en el estado inicial
            Me.Reset()
            ' Reset runs on both branches, so elements missing from the XML keep reset values, not
            ' the ones the object held before the call.
            Exit Sub
        Else
            '3 Valor inicial adecuado a nuestras necesidades
            ' Poner inicial
            Me.Reset()
        End If

        ' The object was already reset, so nothing is restored on failure. A malformed document
        ' leaves it reset, and a failure midway leaves it partly loaded.
        Try
            '______________________________________________________________
            ' Cargar el documento XML
            Dim xmlDoc As New XmlDocument()
            ' With no resolver, external DTDs and entities are not fetched while loading.
            xmlDoc.XmlResolver = Nothing
            ' LoadXml drops insignificant whitespace by default, so the indentation written by
            ' XMLToCadena does not show up as child nodes. The single-text-child test for
            ' WebPersonal and CorreoE relies on that.
            xmlDoc.LoadXml(paramUnaCadenaXML)

            '______________________________________________________________
            ' Subir hasta el compoente raiz del archivo
            Dim rootNode As XmlNode = xmlDoc.DocumentElement

            '______________________________________________________________
            ' Obtener la lista de elementos del archivo que cuelgan de la
            ' raiz; los nodos de primer nivel
            ' Acceder a cada nodo
            Dim metadatos As XmlNodeList = rootNode.ChildNodes
            ' The root element's name is not checked, so any root is accepted. Its direct children
            ' are matched by case-sensitive name with independent If tests. Their order does not
            ' matter, unknown elements and the file comment are skipped, and a repeated element
            ' overwrites the earlier one.
            For Each nodoActual As XmlNode In metadatos
                '__________________________________________________________
                ' Enumerar los nodos, analizar el actual

                '__________________________________________________________
                ' Contenido del nombre
                ' Segun lo que sea la etiqueta se asigna el valor de una
                ' u otra variable
                ' El contenido del nodo es simplemente una cadena
                If String.Equals(nodoActual.Name, XML_Nodo_NOMBRE) Then Me.Nombre = nodoActual.InnerText

                '__________________________________________________________
                ' Contenido de la Compañía
                ' Segun lo que sea la etiqueta se asigna el valor de una
                ' u otra variable
                ' El contenido del nodo es simplemente una cadena
                If String.Equals(nodoActual.Name, XML_Nodo_Company) Then Me.Companyia = nodoActual.InnerText

                '__________________________________________________________
                ' Contenido de un comentario
                ' Segun lo que sea la etiqueta se asigna el valor de una
                ' u otra variable
                ' El contenido del nodo es simplemente una cadena
                If String.Equals(nodoActual.Name, XML_Nodo_Comentarios) Then Me.Comentarios = nodoActual.InnerText

                '__________________________________________________________
                ' Contenido del Tipo de Autor
                If String.Equals(nodoActual.Name, XML_Nodo_TipoAutor) Then
                    ' Only member names as produced by ToString match here. Numeric text falls to
                    ' Case Else, unlike the Enum.Parse used for address types.
                    Dim contenido As String = nodoActual.InnerText
                    Select Case contenido
                        Case Is = EnumTipoAutor.Autor.ToString
                            Me.TipoDeAutor = EnumTipoAutor.Autor
                        Case Is = EnumTipoAutor.Colaborador.ToString
                            Me.TipoDeAutor = EnumTipoAutor.Colaborador
                        Case Is = EnumTipoAutor.None.ToString
                            Me.TipoDeAutor = EnumTipoAutor.None
                        Case Is = EnumTipoAutor.Publicador.ToString
                            Me.TipoDeAutor = EnumTipoAutor.Publicador
                        Case Else
                            ' Salida a la ventana de salida
                            Using miSalida As New IO.StringWriter()
                                miSalida.Write("ERROR EN:")
                                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                                miSalida.WriteLine(".")
                                miSalida.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)
                                miSalida.WriteLine("DESCRIPCION  : ")
                                miSalida.WriteLine("Problemas en la enumeración: EnumTipoAutor ")
                                miSalida.WriteLine("Valor recibido : {0} ", contenido.ToString)
                                miSalida.WriteLine("Este error se ha producido porque se han modificado los miembros")
                                miSalida.WriteLine("de la enumeración y no se ha modificado el código que los maneja")
                                miSalida.WriteLine("/Eof")
                                ' This exception derives from ArgumentException, not XmlException
                                ' or InvalidCastException. The general Catch below wraps it, and
                                ' the object keeps whatever was read before this node.
                                Throw New System.ComponentModel.InvalidEnumArgumentException(miSalida.ToString)
                            End Using
                    End Select
                End If

                '__________________________________________________________
                ' Contenido de la web personal
                ' No hago nada con este nodo EXCEPTO si es un texto, y por lo
                ' tanto un nodo hoja. Ya que puede venir del item anterior cuando
                ' la propiedad (miembro) es la raiz y no tiene subpropiedades.
                If String.Equals(nodoActual.Name, XML_Nodo_WebPersonal) Then
                    Dim SubNodosActuales As XmlNodeList = nodoActual.ChildNodes
                    ' Two forms are accepted: a single text child, taken as the generated uri
                    ' alone, or the element-per-field form written by XMLToCadena. An empty
                    ' element has no children and leaves the uri as reset.
                    For Each nodoSubnodo As XmlNode In SubNodosActuales
                        ' Si solo hay un nodo y este no tiene nombre ...
                        If (SubNodosActuales.Count = 1) AndAlso
                            (nodoSubnodo.NodeType = XmlNodeType.Text) Then
                            ' Pasar al indicado para manejar la información
                            Me.WebPersonal.ZUriGenerada = nodoActual.InnerText
                            ' In the short form only ZUriGenerada is set; the addresses and the
                            ' type keep their reset values.
                            Exit For
                        End If

                        ' Establecer su contenido
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Direccion_Salida) Then Me.WebPersonal.ZDireccionSalida = nodoSubnodo.InnerText
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Direccion_Llegada) Then Me.WebPersonal.ZDireccionLlegada = nodoSubnodo.InnerText

                        '______________________________________________________
                        ' Contenido: Tipo de dirección
                        ' Analizar a que valor de la enumeración [TipoDireccion]
                        ' corresponde el contenido del nodo
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                            ' Se ha encontrado el nodo [TipoDireccion]
                            Dim elContenidoDelNodoQueContieneElTipoDeDireccion As String = nodoSubnodo.InnerText
                            ' Enum.Parse is case-sensitive, also accepts numeric text, and throws
                            ' ArgumentException on an unknown or empty name. That exception is not
                            ' caught by the two silent Catch blocks and reaches the wrapping one.
                            Dim elValorDeLaEnumeracionTipoDeDireccion As ETipoDireccion =
                                    [Enum].Parse(GetType(ETipoDireccion), elContenidoDelNodoQueContieneElTipoDeDireccion)
                            ' In files written by XMLToCadena, UriGenerada follows the address and
                            ' type elements, so the stored generated uri is the last value
                            ' assigned to the uri object.
                            Me.WebPersonal.ZTipoDireccionQueSeGenera = elValorDeLaEnumeracionTipoDeDireccion
                        End If

                        '______________________________________________________
                        ' Contenido de la Uri
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Uri_Generada) Then Me.WebPersonal.ZUriGenerada = nodoSubnodo.InnerText
                    Next
                End If

                '__________________________________________________________
                ' Contenido de la Correo E
                ' No hago nada con este nodo EXCEPTO si es un texto, y por lo
                ' tanto un nodo hoja. Ya que puede venir del item anterior cuando
                ' la propiedad (miembro) es la raiz y no tiene subpropiedades.
                If String.Equals(nodoActual.Name, XML_Nodo_CorreoE) Then
                    ' The same two forms and rules as the WebPersonal block above, applied to the
                    ' e-mail uri.
                    Dim SubNodosActuales As XmlNodeList = nodoActual.ChildNodes
                    For Each nodoSubnodo As XmlNode In SubNodosActuales
                        ' Si solo hay un nodo y este no tiene nombre ...
                        If (SubNodosActuales.Count = 1) AndAlso
                            (nodoSubnodo.NodeType = XmlNodeType.Text) Then
                            ' Pasar al indicado para manejar la información
                            Me.CorreoE.ZUriGenerada = nodoActual.InnerText
                            Exit For
                        End If

                        ' Establecer su contenido
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Direccion_Salida) Then Me.CorreoE.ZDireccionSalida = nodoSubnodo.InnerText
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Direccion_Llegada) Then Me.CorreoE.ZDireccionLlegada = nodoSubnodo.InnerText

                        '______________________________________________________
                        ' Contenido: Tipo de dirección
                        ' Analizar a que valor de la enumeración [TipoDireccion]
                        ' corresponde el contenido del nodo
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_TipoDeDireccionQueSeGenera) Then
                            ' Se ha encontrado el nodo [TipoDireccion]
                            Dim elContenidoDelNodoQueContieneElTipoDeDireccion As String = nodoSubnodo.InnerText
                            Dim elValorDeLaEnumeracionTipoDeDireccion As ETipoDireccion =
                                    [Enum].Parse(GetType(ETipoDireccion), elContenidoDelNodoQueContieneElTipoDeDireccion)
                            Me.CorreoE.ZTipoDireccionQueSeGenera = elValorDeLaEnumeracionTipoDeDireccion
                        End If

                        '______________________________________________________
                        ' Contenido de la Uri
                        If String.Equals(nodoSubnodo.Name, XML_Nodo_Uri_Generada) Then Me.CorreoE.ZUriGenerada = nodoSubnodo.InnerText
                    Next
                End If

            Next

        Catch ex As XmlException
            ' Malformed XML is rethrown as is, as UnaUriVO does, so a caller never takes the reset
            ' author for a loaded one.
            Throw

        Catch ex As InvalidCastException
            ' Esto no debería de pasar si disponemos de XML's fiables.
            ' Por ahora, ignoramos el fallo

        Catch ex As Exception
            ' Propagar el error
            Using miSalida As New System.IO.StringWriter()
                miSalida.Write("ERROR EN:")
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                miSalida.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                miSalida.WriteLine(".")
                miSalida.WriteLine("MENSAJE DEL SISTEMA: ")
                miSalida.WriteLine(ex.Message)
                miSalida.WriteLine("/Eof")
                Throw New Exception(miSalida.ToString, ex)
            End Using
        End Try
    End Sub

#End Region ' Exportar/Importar XML

#End Region ' Entrada/Salida para XML

End Class ' UnAutorVO
End Namespace
