Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Xml


Namespace LayerModelo
<Serializable>
Public Class UnaUriVO
    Implements INotifyPropertyChanged, IEquatable(Of UnaUriVO), IDisposable

#Region "Impelemtación de la interface : System.ComponentModel.INotifyPropertyChanged"

    ''' <summary>
    ''' Handlers are kept out of binary serialisation, so subscribers such as bound views are not
    ''' written with the object.
    ''' </summary>
    <NonSerialized>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    ''' <summary>
    ''' Método que se invoca para provocar el evento PropertyChanged {System.ComponentModel}, pasándole el nombre de la propiedad que ha cambiado. Si durante la invocación no se ha definido (WPF) el nombre de la propiedad automáticamente se toma (con CallerMemberName). Al lanzar el evento el nombre de la propiedad siempre vendrá en minúsculas.
    ''' </summary>
    ''' <param name="e">Nombre de la propiedad cuyo valor ha cambiado (en minísculas y sin espacios al principio ni al final).</param>
    ''' <remarks>
    ''' Evento {NotifyPropertyChanged}
    ''' </remarks>
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ' A blank PropertyName raises no event, because the overload below ignores blank names.
        If (e Is Nothing) Then Throw New ArgumentException("No se admiten valores Nothing")
        OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Método que se invoca para provocar el evento PropertyChanged {System.ComponentModel}, pasándole el nombre de la propiedad que ha cambiado. Si durante la invocación no se ha definido (WPF) el nombre de la propiedad automáticamente se toma (con CallerMemberName). Al lanzar el evento el nombre de la propiedad siempre vendrá en minúsculas.
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged">Nombre de la propiedad cuyo valor ha cambiado (en minísculas y sin espacios al principio ni al final).</param>
    ''' <remarks>
    ''' FECHA / MOTIVO
    ''' 06/07/16 Ajustes menores. Documentación
    ''' 
    ''' Evento: {NotifyPropertyChanged}
    ''' </remarks>
    Protected Sub OnPropertyChanged(<CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
        'Si no se define el nombre de la propiedad que ha cambiado, coge automáticamente
        'el nombre de la función desde donde se invoca este método, que debería ser la de la
        'propiedad que ha cambiado su valor. (CallerMemberName)
        If (Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged)) Then
            ' Copying the delegate first keeps the call from failing if the last handler is
            ' removed between the check and the invocation.
            Dim miEvento As PropertyChangedEventHandler = PropertyChangedEvent 'o utilizando Me.PropertyChangedEvent

            If (miEvento IsNot Nothing) Then
                ' The name is passed on exactly as received; no lower-casing takes place.
                miEvento.Invoke(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged)) 'Me.o utilizando la propiedad PropertyChangedEvent
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Cadena de carácteres que se va a mostrar en el control. No se guarda en el objeto VO, está en el ViewModel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZText As String
        Get
            ' ZText and ZUriGenerada share campoZUriGenerada; setting either changes both and
            ' raises PropertyChanged for both names.
            Return campoZUriGenerada
        End Get
        Set(value As String)
            If (value Is Nothing) Then value = String.Empty
            ' String.Equals is ordinal and case-sensitive, so a change of letter case alone raises
            ' PropertyChanged even though Equals treats the two values as equal.
            If String.Equals(value, campoZUriGenerada) = False Then
                campoZUriGenerada = value
                OnPropertyChanged()
                OnPropertyChanged(NameOf(ZUriGenerada))
            End If
        End Set
    End Property

    ''' <summary>
    ''' URI definitiva y lista para utilizar
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZUriGenerada() As String
        Get
            Return campoZUriGenerada
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as String.Empty, which keeps the three strings non-Nothing for
            ' Equals, GetHashCode and XML writing.
            If (value Is Nothing) Then value = String.Empty
            If String.Equals(value, campoZUriGenerada) = False Then
                campoZUriGenerada = value
                OnPropertyChanged()
                OnPropertyChanged(NameOf(ZText))
            End If
        End Set
    End Property
    Dim campoZUriGenerada As String = String.Empty


    ''' <summary>
    ''' Almacena la última dirección de salida.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZDireccionSalida() As String
        Get
            Return campoUltimaDireccionSalida
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then value = String.Empty
            If String.Equals(value, campoUltimaDireccionSalida) = False Then
                campoUltimaDireccionSalida = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim campoUltimaDireccionSalida As String = String.Empty


    ''' <summary>
    ''' Almacena la última dirección de llegada.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZDireccionLlegada() As String
        Get
            Return campoUltimaDireccionLlegada
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then value = String.Empty
            If String.Equals(value, campoUltimaDireccionLlegada) = False Then
                campoUltimaDireccionLlegada = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim campoUltimaDireccionLlegada As String = String.Empty


    ''' <summary>
    ''' Campo que indica el tipo de dirección que se va a generar.
    ''' </summary>
    ''' <remarks>Por defecto "absoluta"</remarks>
    Public Property ZTipoDireccionQueSeGenera() As ETipoDireccion
        Get
            Return campoTipoDireccionQueSeGenera
        End Get
        Set(ByVal value As ETipoDireccion)
            If (value = ETipoDireccion.Absoluta) Then value = ETipoDireccion.Absoluta
            If (value <> campoTipoDireccionQueSeGenera) Then
                campoTipoDireccionQueSeGenera = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private campoTipoDireccionQueSeGenera As ETipoDireccion


    Public Sub MakeUriGenerada()
        ' The result goes through ZUriGenerada, so PropertyChanged fires only when the text
        ' differs; ZTipoDireccionQueSeGenera is not consulted here.
        ZUriGenerada = Util.UtilUnaUri.MakeRelativa(ZDireccionSalida, ZDireccionLlegada)
    End Sub

#Region "Constantes privadas"

    Private Const XML_Nodo_Uri_Generada As String = "UriGenerada"
    Private Const XML_Nodo_Direccion_Salida As String = "DireccionSalida"
    Private Const XML_Nodo_Direccion_Llegada As String = "DireccionLlegada"
    Private Const XML_Nodo_TipoDeDireccionQueSeGenera As String = "TipoDeDireccionQueSeGenera"

#End Region


#Region "Constructores y destructores"

    Protected Sub New()
        MyBase.New()
    End Sub

    Public Shared Function CreateNew() As UnaUriVO
        Return New UnaUriVO
    End Function

    Public Shared Function Create(ByVal paramUriGenerada As String,
                                  ByVal paramDireccionSalida As String,
                                  ByVal paramDireccionLlegada As String,
                                  ByVal paramTipoDireccionQueSeGenera As ETipoDireccion) As UnaUriVO

        ' The initializers run the property setters, so Nothing arguments become String.Empty; no
        ' handler can be attached yet when they raise PropertyChanged.
        Return New UnaUriVO() With {
            .ZUriGenerada = paramUriGenerada,
            .ZDireccionSalida = paramDireccionSalida,
            .ZDireccionLlegada = paramDireccionLlegada,
            .ZTipoDireccionQueSeGenera = paramTipoDireccionQueSeGenera
        }
    End Function


    Public Sub New(ByVal paramUriGenerada As String,
                   ByVal paramDireccionSalida As String,
                   ByVal paramDireccionLlegada As String,
                   ByVal paramTipoDireccionQueSeGenera As ETipoDireccion)
        ZUriGenerada = paramUriGenerada
        ZDireccionSalida = paramDireccionSalida
        ZDireccionLlegada = paramDireccionLlegada
        ZTipoDireccionQueSeGenera = paramTipoDireccionQueSeGenera
    End Sub


    ''' <summary>
    ''' Comportamiento por defecto del constructor de la clase.
    ''' </summary>
    ''' <param name="paramObjUnaUriVO"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal paramObjUnaUriVO As UnaUriVO)
        ' paramObjUnaUriVO must not be Nothing; only the four values are copied, and
        ' XMLCodificacion stays at its Unicode default.
        ZUriGenerada = paramObjUnaUriVO.ZUriGenerada
        ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida
        ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada
        ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
    End Sub


    ''' <summary>
    ''' Compartamiento por defecto del método que crea nuevos objetos a partir de un objeto existente.
    ''' </summary>
    ''' <param name="paramObjUnaUriVO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Create(ByVal paramObjUnaUriVO As UnaUriVO) As UnaUriVO
        Return New UnaUriVO() With {
            .ZUriGenerada = paramObjUnaUriVO.ZUriGenerada,
            .ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida,
            .ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada,
            .ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
        }
    End Function

    ''' <summary>
    ''' The single address becomes both ZUriGenerada and ZDireccionLlegada, with an empty
    ''' ZDireccionSalida and the Absoluta kind.
    ''' </summary>
    Public Shared Function Create(ByVal paramUriGenerada As String) As UnaUriVO
        Return New UnaUriVO() With {
            .ZUriGenerada = paramUriGenerada,
            .ZDireccionSalida = String.Empty,
            .ZDireccionLlegada = paramUriGenerada,
            .ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
        }
    End Function


    ''' <summary>
    ''' Método que reinicia un objeto UnaUriVO.
    ''' </summary>
    ''' <remarks>
    ''' Va muy bien en aquellos objetos anidados que se instancian pero 
    ''' luego no se utilizan, se pone a "Nothing". Para luego en un futuro
    ''' poder preguntarle si no utilizan antes de hacer acciones con ellos.
    ''' (Ver validaciones del listado "CollectionFiltrado").
    ''' </remarks>
    Public Sub Reset()
        Me.ZUriGenerada = String.Empty
        Me.ZDireccionSalida = String.Empty
        Me.ZDireccionLlegada = String.Empty
        ' Reset uses Relativa, while Create(String) and Dispose use Absoluta; IsEmpty ignores the
        ' kind, so a reset object counts as empty.
        Me.ZTipoDireccionQueSeGenera = ETipoDireccion.Relativa
    End Sub

    ''' <summary>
    ''' Método que instancia un nuevo objeto vacío de la clase.
    ''' Útil para test.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Empty() As UnaUriVO
        Return CreateNew()
    End Function


    ''' <summary>
    ''' Método que indica si el objeto está vacío o no.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsEmpty() As Boolean
        Dim devolver As Boolean = False
        ' Only the three strings decide, and whitespace-only text counts as empty.
        If String.IsNullOrWhiteSpace(ZUriGenerada) _
            AndAlso
           String.IsNullOrWhiteSpace(ZDireccionSalida) _
            AndAlso
           String.IsNullOrWhiteSpace(ZDireccionLlegada) _
            Then devolver = True
        Return devolver
    End Function


#End Region


#Region "Override de métodos"


    ''' <summary>
    ''' Devuelve la propiedad ToString
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return Me.ZUriGenerada
    End Function

#End Region


#Region "Otros Métodos (ToInforme)"

    Public Function ToInforme() As String
        ' Blank fields print as Null / Empty, labels are left-aligned in 25 characters, and the
        ' last line has no trailing newline.
        Using SW As StringWriter = New StringWriter(Globalization.CultureInfo.CurrentCulture)
            SW.WriteLine("----")
            SW.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
            If (String.IsNullOrWhiteSpace(ZDireccionSalida)) Then SW.WriteLine("{0,-25}: [{1}]", " - Dirección salida  ", "Null / Empty") Else SW.WriteLine("{0,-25}: [{1}]", " - Dirección salida  ", ZDireccionSalida)
            If (String.IsNullOrWhiteSpace(ZDireccionLlegada)) Then SW.WriteLine("{0,-25}: [{1}]", " - Dirección llegada ", "Null / Empty") Else SW.WriteLine("{0,-25}: [{1}]", " - Dirección llegada ", ZDireccionLlegada)
            SW.WriteLine("{0,-25}: [{1}]", " - Tipo              ", ZTipoDireccionQueSeGenera)
            If (String.IsNullOrWhiteSpace(ZUriGenerada)) Then SW.Write("{0,-25}: [{1}]", " - Uri generada      ", "Null / Empty") Else SW.Write("{0,-25}: [{1}]", " - Uri generada      ", ZUriGenerada)
            SW.Flush()
            Return SW.ToString
        End Using
    End Function

#End Region


#Region "Funciones Públicas de utilidad"

    ''' <summary>
    ''' Returns an independent instance built by Create; XMLCodificacion is not carried over.
    ''' </summary>
    Public Function ZToUnaUriVO() As UnaUriVO
        Dim miUnaUriVO As UnaUriVO
        miUnaUriVO = UnaUriVO.Create(Me)
        Return miUnaUriVO
    End Function


    ''' <summary>
    ''' Overwrites this instance in place, raising PropertyChanged for each value that differs; the
    ''' argument must not be Nothing.
    ''' </summary>
    Public Sub ZFromUnaUriVO(ByVal paramObjUnaUriVO As UnaUriVO)
        Me.ZUriGenerada = paramObjUnaUriVO.ZUriGenerada
        Me.ZDireccionSalida = paramObjUnaUriVO.ZDireccionSalida
        Me.ZDireccionLlegada = paramObjUnaUriVO.ZDireccionLlegada
        Me.ZTipoDireccionQueSeGenera = paramObjUnaUriVO.ZTipoDireccionQueSeGenera
    End Sub

#End Region


#Region "Destructores"


    ''' <summary>
    ''' Not serialised, so a deserialised copy always starts as not disposed.
    ''' </summary>
    <NonSerialized>
    Private campoDisposedValue As Boolean ' To detect redundant calls

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Procedimiento codificado para vaciar los objetos anidados y liberar memoria.
    ''' </summary>
    ''' <param name="paramQuienMeLLama">valor TRUE cuando este método es llamado a través de la rutina Dispose(), False cuando quien te llama es el Finalizador.</param>
    ''' <remarks>Solo el código dentro del condicional (if) es el único que debe de liberar memoria, el resto (vaciar los parámetros del objeto)
    ''' puede ejecutarse en cualquier circunstancia.</remarks>
    Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag makes repeated calls no-ops; the fields are cleared whether or not the call
        ' comes through Dispose().
        If Me.campoDisposedValue = False Then
            Me.campoDisposedValue = True
            If (paramQuienMeLLama = True) Then
                'Si me esta llamando el destructor Dispose()
                'podemos vaciar los objetos anidados a "Nothing"
                'si me llama el Finalizador NO !!!
                'ver notas / comentarios en este ejemplo http://msdn.microsoft.com/es-es/library/system.idisposable.dispose.aspx
            End If
            ' The setters turn Nothing into String.Empty, so after disposal the strings are empty
            ' and the object can still be compared and written as XML.
            Me.ZUriGenerada = Nothing
            Me.ZDireccionSalida = Nothing
            Me.ZDireccionLlegada = Nothing
            ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta
        End If
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(bool paramQuienMeLLama) above.


    ''' <summary>
    ''' Procedimiento que libera la memoria utilizada por el objeto.
    ''' </summary>
    ''' <remarks>Implementa codigo del interface IDisposable</remarks>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


#End Region


#Region "Igualdad"

    ''' <summary>
    ''' Función que compara si dos objetos son iguales.
    ''' </summary>
    ''' <param name="paramItem1">Uno para la comparación</param>
    ''' <param name="paramItem2">Otro para la comparación</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Equals(ByVal paramItem1 As UnaUriVO, ByVal paramItem2 As UnaUriVO) As Boolean
        Dim devuelve As Boolean = False
        ' ToUpper uses the current culture to ignore case; Nothing equals only Nothing.
        If (paramItem1 Is Nothing) OrElse (paramItem2 Is Nothing) Then Return (paramItem1 Is Nothing) AndAlso (paramItem2 Is Nothing)
        If (
            String.Equals(paramItem1.ZUriGenerada.ToUpper, paramItem2.ZUriGenerada.ToUpper) _
            AndAlso
            String.Equals(paramItem1.ZDireccionLlegada.ToUpper, paramItem2.ZDireccionLlegada.ToUpper) _
            AndAlso
            String.Equals(paramItem1.ZDireccionSalida.ToUpper, paramItem2.ZDireccionSalida.ToUpper) _
            AndAlso
            paramItem1.ZTipoDireccionQueSeGenera = paramItem2.ZTipoDireccionQueSeGenera
          ) Then
            devuelve = True
        End If
        Return devuelve
    End Function

    ''' <summary>
    ''' Función de comparación para utilizar en problemas de igualdad.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetHashCode() As Integer
        ' The sum is kept in a Double so adding three Int32 hashes cannot overflow before it is
        ' folded back into range.
        Dim devuelve As Double = 0

        devuelve = ZUriGenerada.ToUpper.GetHashCode
        devuelve += ZDireccionLlegada.ToUpper.GetHashCode
        ' ZTipoDireccionQueSeGenera is not part of the hash, so objects that differ only in the
        ' kind of link share a hash code.
        devuelve += ZDireccionSalida.ToUpper.GetHashCode

        'Aseguramos que el valor a devolver está dentro del rangos de Int32
        Do While devuelve < Int32.MinValue
            devuelve += Int32.MaxValue
        Loop
        ' Example: 2,000,000,000 + 1,000,000,000 + 0 = 3,000,000,000; one subtraction of
        ' 2,147,483,647 leaves 852,516,353.
        Do While devuelve > Int32.MaxValue
            devuelve -= Int32.MaxValue
        Loop

        Return Convert.ToInt32(devuelve)

    End Function
    ''' <summary>
    ''' Función de comparación 
    ''' </summary>
    ''' <param name="paramObj">Objeto a comparar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal paramObj As Object) As Boolean
        'Check for null and compare run-time types.
        If ((paramObj Is Nothing) OrElse (Me.GetType() IsNot paramObj.GetType())) Then
            ' Only an exact runtime type match can be equal here, so a derived instance never
            ' equals a UnaUriVO through this overload.
            Return False
        Else
            Dim paramOtro As UnaUriVO = CType(paramObj, UnaUriVO)
            Return UnaUriVO.Equals(Me, paramOtro)
        End If
    End Function


    ''' <summary>
    ''' Función de comparación 
    ''' </summary>
    ''' <param name="ParamOtro">Objeto a comparar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Equals(ByVal ParamOtro As UnaUriVO) As Boolean Implements IEquatable(Of UnaUriVO).Equals
        Return UnaUriVO.Equals(Me, ParamOtro)
    End Function

    ''' <summary>
    ''' Operador de igualdad
    ''' </summary>
    ''' <param name="paramItem1">uno para la comparación</param>
    ''' <param name="paramItem2">oro para la comparación</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator =(ByVal paramItem1 As UnaUriVO, ByVal paramItem2 As UnaUriVO) As Boolean
        ' Both operands are passed on; Nothing equals only Nothing.
        Return UnaUriVO.Equals(paramItem1, paramItem2)
    End Operator

    ''' <summary>
    ''' Operador de no igualdad
    ''' </summary>
    ''' <param name="paramItem1"> uno para la comparación</param>
    ''' <param name="paramItem2"> otro para la comparación</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Operator <>(ByVal paramItem1 As UnaUriVO, ByVal paramItem2 As UnaUriVO) As Boolean
        Return Not UnaUriVO.Equals(paramItem1, paramItem2)
    End Operator

#End Region


#Region "Serialización XML (I/o)"

    ''' <summary>
    ''' Campo que guarda la codificación que se utiliza para la serialziación del objeto.
    ''' </summary>
    ''' <remarks>Por defecto la codificación es (Encoding.Unicode)</remarks>
    Public Property XMLCodificacion() As Encoding
        Get
            Return Me.m_CodificacionXML
        End Get
        Set(ByVal Value As Encoding)
            Me.m_CodificacionXML = Value
        End Set
    End Property

    ''' <summary>
    ''' Indica que codificación se va a utilizar para la serialización del fichero XML.
    ''' </summary>
    ''' <remarks>Por defecto su valor es (Encoding.Unicode)</remarks>
    Private m_CodificacionXML As Encoding = Encoding.Unicode


    ''' <summary>
    ''' Este método auxiliar Devuelve el nombre del nodo raiz del documento. 
    ''' El nombre de la clase.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLGetNombreNodoRaiz() As String
        ' GetCurrentMethod resolves to this method, so the name is always UnaUriVO, even on a
        ' derived instance; it is also the default folder and file name.
        Return System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name
    End Function

    ''' <summary>
    ''' Devuelve una cadena de caracteres con un comentario personalizado incluyendo
    ''' la fecha de creación. Ver UniversalTime!!
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function XMLGetTextoComentarioFichero() As String
        Using SW As StringWriter = New StringWriter
            SW.WriteLine("")
            SW.WriteLine("     ............................................................ ")
            ' The UTC time is formatted with the current culture, so the date text varies with
            ' machine settings.
            SW.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
            SW.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
            SW.WriteLine("     Autor: mailto:administrador@autor-ejemplo.example")
            SW.WriteLine("     ............................................................ ")
            SW.Write("    ")
            SW.Flush()
            Return SW.ToString
        End Using
    End Function


    ''' <summary>
    ''' Devuelve el nombre físico del fichero XML para guardar el objeto en
    ''' el disco duro. Crea además las carpetas necesarias en estructura de 
    ''' arbol APPDATA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
        ' Only Nothing and the empty string are rejected; a whitespace-only name passes into the
        ' path.
        If (String.IsNullOrEmpty(soloElNombreFicheroSinExtension)) Then
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("DESCRIPCION: ")
                SW.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                SW.WriteLine("Cadena recibida = [{0} ]", soloElNombreFicheroSinExtension)
                SW.WriteLine("/Eof")
                Throw New ArgumentNullException(SW.ToString)
            End Using
        End If

        Dim m_carpeta As String = String.Empty
        Dim m_archivo As String = String.Empty
        Try
            m_carpeta = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            m_carpeta = IO.Path.Combine(m_carpeta, "datos_app")
            m_carpeta = IO.Path.Combine(m_carpeta, soloElNombreFicheroSinExtension)

            ' For the default name this gives ApplicationData\datos_app\UnaUriVO\UnaUriVO.xml;
            ' only the folder is created here, not the file.
            m_archivo = IO.Path.Combine(m_carpeta, soloElNombreFicheroSinExtension & ".xml")

            ' CreateDirectory also creates missing parents such as datos_app; any failure here is
            ' rethrown wrapped, with the original as inner exception.
            If (Not IO.Directory.Exists(m_carpeta)) Then
                IO.Directory.CreateDirectory(m_carpeta)
            End If
        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using
        End Try

        Return m_archivo

    End Function


    ''' <summary>
    ''' Devuelve el nombre físico del fichero XML para guardar el objeto en
    ''' el disco duro. Crea además las carpetas necesarias en estructura de 
    ''' arbol APPDATA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLGetNombreFichero() As String
        Return XMLGetNombreFichero(XMLGetNombreNodoRaiz)
    End Function

    ''' <summary>
    ''' Devuelve el contenido completo de un archivo xml.
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Nombre del archivo XML a leer (contiene ruta del disco, directorio, y si extensión)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLOpenFile(ByVal paramNombreFicheroXML As String) As String


        Try
            Dim m_XML As String = String.Empty
            ' A byte-order mark in the file takes precedence over XMLCodificacion when decoding.
            Using sr As IO.StreamReader = New IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                m_XML = sr.ReadToEnd
            End Using
            ' The file is loaded into this object and also returned as raw text; malformed XML
            ' makes XMLFromCadena throw, and the error is wrapped below.
            Me.XMLFromCadena(m_XML)
            Return m_XML

        Catch ex As IO.FileNotFoundException

            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                ' Rethrown as the same type so callers can still tell a missing file from other
                ' failures.
                Throw New IO.FileNotFoundException(SW.ToString, ex)
            End Using

        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using

        End Try

    End Function


    ''' <summary>
    ''' Crea el archivo XML que se va a almacenar en disco.
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Nombre del archivo XML a salvar</param>
    ''' <remarks></remarks>
    Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)
        Try
            ' The saved text carries the declaration and the generation comment, and its
            ' declaration names XMLCodificacion, the same encoding used to write the file.
            Dim m_cadenaXML As String = Me.XMLToDocumento()
            ' FileMode.Create overwrites an existing file of the same name; the StreamWriter owns
            ' fs and closes it when disposed.
            Dim fs As New FileStream(paramNombreFicheroXML, FileMode.Create)

            Using sw As StreamWriter = New StreamWriter(fs, Me.XMLCodificacion)
                sw.Write(m_cadenaXML)
            End Using

        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using
        End Try

    End Sub


    ''' <summary>
    ''' Crea un archivo XML que se almacena en disco duro.
    ''' Utiliza SaveFileDialog
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLSaveFileDialog()
        Dim m_Archivo As String = Nothing

        Try
            Dim SaveDialogBox As New Microsoft.Win32.SaveFileDialog()

            SaveDialogBox.DefaultExt = ".xml"
            SaveDialogBox.Filter = "xml documents (.xml)|*.xml"

            ' ShowDialog returns a nullable Boolean; Cancel gives False, so nothing is saved and
            ' no exception is raised.
            Dim result? As Boolean = SaveDialogBox.ShowDialog
            ' Process save file dialog box results 
            If (result = True) Then
                m_Archivo = SaveDialogBox.FileName
                Me.XMLSaveFile(m_Archivo)
            End If

        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using
        End Try

    End Sub


    ''' <summary>
    ''' Permite seleccionar un XML del disco duro para que sea cargado 
    ''' en memoria.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub XMLOpenFileDialog()
        Dim m_Archivo As String = Nothing

        Try
            Dim OpenDialogBox As New Microsoft.Win32.OpenFileDialog()

            OpenDialogBox.DefaultExt = ".xml"
            OpenDialogBox.Filter = "Xml documents (.xml)|*.xml"

            ' On Cancel nothing is loaded and the object keeps its current values.
            Dim result? As Boolean = OpenDialogBox.ShowDialog
            ' Process open file dialog box results 
            If (result = True) Then
                m_Archivo = OpenDialogBox.FileName
                Me.XMLOpenFile(m_Archivo)
            End If

        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using
        End Try

    End Sub


    ''' <summary>
    ''' Devuelve una cadena con el documento completo (TAL CUAL SE VAN A GRABAR EN DISCO)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToDocumento() As String
        Try
            Return Me.XMLToCadena(True)
        Catch ex As System.Exception
            Using SW As StringWriter = New StringWriter
                SW.Write("ERROR EN:")
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                SW.WriteLine(".")
                SW.WriteLine("MENSAJE DEL SISTEMA: ")
                SW.WriteLine(ex.Message)
                SW.WriteLine("/Eof")
                Throw New Exception(SW.ToString, ex)
            End Using
        End Try
    End Function


    ''' <summary>
    ''' Devuelve una cadena de caracteres con el documento XML sin comentarios.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToCadena() As String
        Return Me.XMLToCadena(False)
    End Function

    ''' <summary>
    ''' Convierte el documento en XML incluyendo o no comentarios.
    ''' </summary>
    ''' <param name="paramMostrarComentarios">Incluye comentarios y la declaración XML.</param>
    ''' <returns></returns>
    ''' <remarks>Los comentarios pueden estar presentes o no en el documento para que este sea correctamente interpretado</remarks>
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        Dim xmlCadenaDevolver As String = String.Empty

        Try

            'Usamos un stream en memoria :
            Dim ms As New IO.MemoryStream(1024)

            'Ajustes de escritura para el fichero XML
            Dim miSetting As XmlWriterSettings
            miSetting = New XmlWriterSettings() With {
                .Indent = True,
                .IndentChars = "    ",
                .ConformanceLevel = ConformanceLevel.Document,
                .Encoding = Me.m_CodificacionXML,
                .OmitXmlDeclaration = True
            }
            ' The declaration is written only together with the comment: XMLToCadena() returns a
            ' bare root element, XMLToDocumento both.
            If (paramMostrarComentarios = True) Then miSetting.OmitXmlDeclaration = False

            Using miXmlWr As XmlWriter = XmlWriter.Create(ms, miSetting)
                ' Declaración del elemento raiz
                miXmlWr.WriteStartElement(Me.XMLGetNombreNodoRaiz)

                ' Escribimos un comentario en el documento.
                If (paramMostrarComentarios) Then
                    ' The comment is written after the root start tag, so it sits inside the root
                    ' element.
                    miXmlWr.WriteComment(Me.XMLGetTextoComentarioFichero)
                End If

                'Añadimos todos los datos del objeto
                miXmlWr.WriteElementString(XML_Nodo_TipoDeDireccionQueSeGenera, ZTipoDireccionQueSeGenera.ToString)
                miXmlWr.WriteElementString(XML_Nodo_Direccion_Salida, ZDireccionSalida)
                miXmlWr.WriteElementString(XML_Nodo_Direccion_Llegada, ZDireccionLlegada)
                miXmlWr.WriteElementString(XML_Nodo_Uri_Generada, ZUriGenerada)

                ' cerramos el elemento raiz
                miXmlWr.WriteEndElement()

                ' Flush before rewinding; otherwise buffered output has not reached the stream and
                ' the read returns a truncated document.
                miXmlWr.Flush()
                ' Built without an encoding, this StreamReader decodes by byte-order mark and
                ' falls back to UTF-8.
                Dim sr As New IO.StreamReader(ms)
                ms.Seek(0, IO.SeekOrigin.Begin)
                xmlCadenaDevolver = sr.ReadToEnd
            End Using

        Catch ex As Exception
            Throw
        End Try

        Return xmlCadenaDevolver

    End Function


    Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)

        ' Nothing is rejected; an empty string only resets the object, and any other text is
        ' parsed after a reset.
        If (paramUnaCadenaXML Is Nothing) Then Throw New ArgumentNullException("UnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
        If (paramUnaCadenaXML.Length = 0) Then

            Me.Reset()

        Else

            ' Resetting first means any element absent from the input keeps its reset value: empty
            ' strings and Relativa.
            Me.Reset()

            ' Malformed XML is rethrown as is. Cast failures are swallowed, leaving the values read
            ' before the error and reset values for the rest. Any other failure, such as an unknown
            ' name reaching Enum.Parse, is wrapped and rethrown.
            Try

                'Creamos un stream en memoria para meter el documento XML.
                Dim ms As New IO.MemoryStream(2048)

                ' With the default Unicode encoding the StreamWriter writes a byte-order mark at
                ' the start of the stream, which the XmlReader uses to choose the decoding.
                Dim miStreamWriter As New IO.StreamWriter(ms, Me.XMLCodificacion)
                miStreamWriter.Write(paramUnaCadenaXML)  'Pasamos el documento XML a la secuencia
                miStreamWriter.Flush()
                ms.Seek(0, IO.SeekOrigin.Begin)          'Ponemos la secuencia al comienzo

                'Hacemos las opciones de la lectura del fichero XML.
                Dim lectorSettings As Xml.XmlReaderSettings = New Xml.XmlReaderSettings() With {
                    .Async = False,
                    .IgnoreComments = True
                }

                'Leemos el XML.
                Using miReader As Xml.XmlReader = XmlReader.Create(ms, lectorSettings)
                    'Miramos si hay contenido y leemos por el
                    miReader.MoveToContent()

                    ' ReadElementString leaves the reader on the node after the element, so with
                    ' unindented input the checks below can consume adjacent elements in one pass.
                    ' They run in the same order XMLToCadena writes the elements; keep both orders
                    ' aligned or an element can be skipped by the next Read.
                    Do While (miReader.Read = True)
                        If (miReader.NodeType = XmlNodeType.Element) Then

                            If (miReader.Name.Equals(XML_Nodo_TipoDeDireccionQueSeGenera) = True) Then
                                Dim miCadena As String = miReader.ReadElementString()
                                ' Enum.Parse is case-sensitive here and accepts a member name or a
                                ' numeric string; the text must match what ToString wrote.
                                Dim tipoDireccion As ETipoDireccion = CType(System.Enum.Parse(GetType(ETipoDireccion), miCadena), ETipoDireccion)
                                ZTipoDireccionQueSeGenera = tipoDireccion
                            End If

                            If (miReader.Name.Equals(XML_Nodo_Direccion_Salida) = True) Then ZDireccionSalida = miReader.ReadElementString()
                            If (miReader.Name.Equals(XML_Nodo_Direccion_Llegada) = True) Then ZDireccionLlegada = miReader.ReadElementString()
                            If (miReader.Name.Equals(XML_Nodo_Uri_Generada) = True) Then ZUriGenerada = miReader.ReadElementString()

                        End If
                    Loop

                End Using

            Catch ex As System.Xml.XmlException
                Throw
            Catch ex As InvalidCastException
                'en principio no hago nada
            Catch ex As Exception
                Using SW As StringWriter = New StringWriter
                    SW.Write("ERROR EN:")
                    SW.Write(">{0}", MethodInfo.GetCurrentMethod.Module.Name)
                    SW.Write(">{0}", MethodInfo.GetCurrentMethod.DeclaringType.Name)
                    SW.Write(">{0}", MethodInfo.GetCurrentMethod.Name)
                    SW.WriteLine(".")
                    SW.WriteLine("MENSAJE DEL SISTEMA: ")
                    SW.WriteLine(ex.Message)
                    SW.WriteLine("/Eof")
                    Throw New Exception(SW.ToString, ex)
                End Using

            End Try

        End If


    End Sub


#End Region


End Class
End Namespace
