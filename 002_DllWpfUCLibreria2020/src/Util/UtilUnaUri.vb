Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls

Namespace Util

    ''' <summary>
    ''' Holds one absolute address in _localUri. Nothing means empty, after CreateNew, the protected
    ''' constructor or Dispose; then Text returns an empty string, Uri throws and the Get*
    ''' properties fail.
    ''' </summary>
    <Serializable>
    Friend Class UtilUnaUri
        Implements IDisposable
        Implements ICloneable
        Implements INotifyPropertyChanged
        '' coloco lo siguiente en vez de ocultarlo en las propiedades locales
        '' para que sea mas visible 
        Private _localUri As Uri = Nothing


#Region "PatronINotifyPropertyChanged"
        ''' <summary>
        ''' Keeps event subscribers, usually the screen, out of the serialized state.
        ''' </summary>
        <NonSerialized()>
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' A Nothing argument is rejected; a blank PropertyName passes through and raises nothing.
        ''' </summary>
        Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
            If e Is Nothing Then
                Throw New ArgumentException("No se admiten valores Nothing")
            End If
            OnPropertyChanged(e.PropertyName)
        End Sub

        ''' <summary>
        ''' Blank names are dropped, so this never raises the empty-name notification that WPF reads
        ''' as "all properties changed".
        ''' </summary>
        Protected Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
            If (Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged)) Then
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
            End If
        End Sub

#End Region

#Region "Propiedades Text"

        ''' <summary>
        ''' TextProperty - Devuelve o inicializa desde un valor [String] la 
        ''' propiedad [UNAURI]
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks>
        ''' Interfaces implementadas :
        ''' </remarks>
        Public Property Text() As String
            Get
                If (_localUri Is Nothing) Then
                    Return String.Empty
                End If
                Return ToString()
            End Get
            Set(ByVal value As String)
                Try
                    Dim comprobarUri As ValidationResult = ValidationResult.ValidResult
                    ' Null or empty text throws UriFormatException from this call before any
                    ' result exists.
                    comprobarUri = UtilUnaUri.CorregirComprobarURI(value)
                    If (comprobarUri.IsValid) Then
                        ' On success ErrorContent carries the corrected absolute address, not an
                        ' error message.
                        Dim unaDireccionAbsolutaURI As String = CStr(comprobarUri.ErrorContent)
                        _localUri = New Uri(unaDireccionAbsolutaURI)
                        ' Only "Text" is announced, although Uri and every Get* property change
                        ' with it.
                        OnPropertyChanged("Text")
                    Else
                        Using miSw As New StringWriter()
                            miSw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                                           MethodBase.GetCurrentMethod().Module.Name,
                                           MethodBase.GetCurrentMethod().DeclaringType.Name,
                                           MethodBase.GetCurrentMethod().Name)
                            miSw.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime())
                            miSw.WriteLine("DESCRIPCION  : ")
                            miSw.WriteLine("La Uri interna sobre la que se trabaja no es valida.")
                            miSw.WriteLine("/Eof")
                            miSw.Flush()
                            ' Callers that catch by type must expect ArgumentNullException for
                            ' text that was given but did not parse.
                            Throw New ArgumentNullException("value", miSw.ToString())
                        End Using
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End Set
        End Property
#End Region


#Region "PropiedadUri"
        Public Property Uri() As Uri
            Get
                ' Unlike Text, which returns an empty string, this getter throws when no address
                ' is held.
                If _localUri IsNot Nothing Then
                    Return _localUri
                Else
                    Throw New InvalidOperationException("El objeto URI es nothing")
                End If
            End Get
            Private Set(ByVal value As Uri)
                _localUri = value
                OnPropertyChanged("Uri")
            End Set
        End Property
#End Region

#Region "Propiedades ReadOnly"

        ''' <summary>
        ''' GetProtolo - Propiedad [READ] - que devuelve las cadena que contiene el tipo de protocolo 
        ''' que tiene como esquima la Uri 
        '''</summary>
        Public ReadOnly Property GetProtocolo() As String
            Get
                ' These read-only properties need a held address; with _localUri Nothing they
                ' throw NullReferenceException.
                Return _localUri.Scheme
            End Get
        End Property


        ''' <summary>
        ''' Devuelve el usuario de dohnio si lo hubiera
        ''' Sino será Empty
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property GetUsuario As String
            Get
                Return _localUri.UserInfo
            End Get
        End Property

        ''' <summary>
        ''' GetServidor - Propiedad [READ] - devuelve una cadena que puede estar con 
        ''' un servidor DNS o una IP numerica 
        ''' </summary>
        Public ReadOnly Property GetHost() As String
            Get
                Return _localUri.Host
            End Get
        End Property

        ''' <summary>
        ''' GetAnclaInterna - Propiedad [READ] - Devuelve cadenas internas que se encuentran después
        ''' del dominio y despues de cierto caracteres. 
        ''' </summary>
        ''' <remarks>
        ''' NOTA: Entre las funciones de este tipo está la de colocar 
        ''' dentro de la funcionalidad el poder acceder a estar marcas internas. 
        ''' Por ejemplo será este caso : colocamos esta funcionalidad para poder acceder
        ''' por referencia a una parte interna de un webpaga regular. 
        ''' 
        ''' Las anclas son partes que pueden estar internas de una web y que 
        ''' con este tipo de estructura podemos llegar a ellas. 
        ''' </remarks>'
        Public ReadOnly Property GetAnclaInterna As String
            Get
                ' Fragment includes the leading "#" and is empty when the address has none;
                ' GetFragment returns the same value.
                Return _localUri.Fragment
            End Get
        End Property

        Public ReadOnly Property GetFragment As String
            Get
                Return _localUri.Fragment
            End Get
        End Property
#End Region

#Region "Constructores"

        ''' <summary>
        ''' Leaves the object empty; the Text setter is the only path that validates an address.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            _localUri = Nothing
        End Sub

        ''' <summary>
        ''' Validation runs through Text, so null or empty text throws UriFormatException and
        ''' unparseable text ArgumentNullException.
        ''' </summary>
        Sub New(ByVal paramUnaDireccionURIAbsoluta As String)
            Me.New()
            Try
                Me.Text = paramUnaDireccionURIAbsoluta

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The instance starts empty; Uri and the Get* properties fail until Text is set.
        ''' </summary>
        Public Shared Function CreateNew() As UtilUnaUri
            Return New UtilUnaUri
        End Function

        Public Shared Function Create(paramUnaDireccionURIAbsoluta As String) As UtilUnaUri

            ' The initializer sets Text after construction, so the same validation and exceptions
            ' apply as with the string constructor.
            Return New UtilUnaUri With {.Text = paramUnaDireccionURIAbsoluta}

        End Function
#End Region

#Region "Clone"

        Public Sub New(ByVal paramObjetoUtilUnaUri As UtilUnaUri)
            MyBase.New()
            Me.FromClone(paramObjetoUtilUnaUri)
        End Sub

        Public Sub FromClone(ByVal paramObjetoUtilUnaUri As UtilUnaUri)
            If (paramObjetoUtilUnaUri Is Nothing) Then
                Throw New ArgumentNullException("FromClone - El objeto [UtilUnaUri] tiene un valor [Nothing]")
            End If
            ' Both objects share one Uri instance; System.Uri is immutable, so neither can change
            ' the other's address. No PropertyChanged is raised, and an empty source copies
            ' Nothing.
            Me._localUri = paramObjetoUtilUnaUri._localUri

        End Sub

        Public Function ToClone() As UtilUnaUri
            ' Only the address is copied; subscribers and the disposed flag are not.
            Dim elClone As UtilUnaUri = New UtilUnaUri()

            elClone._localUri = Me._localUri

            Return elClone
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.ToClone()
        End Function

#End Region

#Region "ToString"

        Public Overrides Function ToString() As String
            ' Devolvemos la versión entera con la cadena URI cmpleta. 
            ' Con todas las protecciones y modificaciones.
            If (_localUri Is Nothing) Then
                Return String.Empty
            End If
            Return _localUri.ToString()
        End Function

#End Region

#Region "Protocolos"

        Public Function IsMailto() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    ' The scheme comparison ignores case; an empty object returns False instead of
                    ' throwing.
                    If (String.Compare(Uri.UriSchemeMailto, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function


        Public Shared Function IsMailto(ByVal paramUnaDireccionURIAbsoluta As String) As Boolean
            ' Nothing is False for a Boolean. Any exception from building the object, including
            ' null, empty or unparseable text, is swallowed, so the result is False.
            Dim isEncontrado As Boolean = Nothing
            Try
                Dim objAux As UtilUnaUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
                isEncontrado = objAux.IsMailto()

            Catch ex As Exception

            Finally

            End Try
            Return isEncontrado
        End Function


        Public Function IsHttp() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeHttp, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Shared Function IsHttp(ByVal paramUnaDireccionURIAbsoluta As String) As Boolean
            Dim isEncontrado As Boolean = Nothing
            Try
                ' Same rule as the shared IsMailto: every failure gives False.
                Dim objAux As UtilUnaUri = New UtilUnaUri(paramUnaDireccionURIAbsoluta)
                isEncontrado = objAux.IsHttp()
            Catch ex As Exception

            Finally

            End Try
            Return isEncontrado
        End Function

        Public Function IsFile() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeFile, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Function IsFtp() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeFtp, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If
                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Function IsGopher() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeGopher, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Function IsHttps() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeHttps, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If

                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Function IsNews() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeNews, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If
                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

        Public Function IsNntp() As Boolean
            Dim isEncontrado As Boolean = False
            If (_localUri IsNot Nothing) Then
                Try
                    If (String.Compare(Uri.UriSchemeNntp, _localUri.Scheme, True) = 0) Then
                        isEncontrado = True
                    End If
                Catch ex As Exception
                    Throw
                End Try
            End If

            Return isEncontrado
        End Function

#End Region


#Region "Funciones Hacia URIS Absolutas y Relativas"


        ''' <summary>
        ''' Turns free text into an absolute address. On success IsValid is True and ErrorContent
        ''' holds the canonical string; on a parse failure IsValid is False and ErrorContent holds
        ''' the parser's message. Null or empty input throws instead. The first match wins, in this
        ''' order: file, ftp, gopher, https, news, nntp, mailto, any "@" without "/", then http as the fallback.
        ''' </summary>
        Friend Shared Function CorregirComprobarURI(ByVal pUnaDireccionURI As String) As ValidationResult

            If (pUnaDireccionURI Is Nothing) Then
                Throw New UriFormatException("Dirección URI - No se permiten cadenas nulas")
            ElseIf (pUnaDireccionURI = String.Empty) Then
                Throw New UriFormatException("Dirección URI - No se permiten cadenas vacías")
            End If

            Dim unaURLCorrecta_aStringAux As String = String.Empty
            Dim comprobacionYaRealizada As Boolean = False
            Dim esMailto_realizada As Boolean = False

            If (Not comprobacionYaRealizada) Then
                ''
                '' Esta es la parte dónde comprobamos si fuera una sola direccion
                ''
                Try
                    Dim objAuxUri As New Uri(pUnaDireccionURI)
                    If (objAuxUri.IsFile) Then
                        comprobacionYaRealizada = True
                        unaURLCorrecta_aStringAux = objAuxUri.GetLeftPart(UriPartial.Path).ToString()
                    End If
                Catch exista As Exception
                    ''
                    '' Todavia no estamos preparados
                    ''
                    comprobacionYaRealizada = False
                End Try
            End If

            Dim binputAux As String
            Dim inputMinusculasAux As String

            If (Not comprobacionYaRealizada) Then
                ''
                '' Es un caso para asegurarnos que el protocolo comenzara bien. 
                '' 1.- Cuando comienza con el protocolo [ftp.]
                '' 2.- Cuando comienza con la declaracion del protocolo [ftp:]
                ''
                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeFtp.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeFtp & ".") Then
                    '' si tiene las estructuras normales y solo falta meter el [.] que le diferencia del 
                    '' esquema lo introducimos
                    unaURLCorrecta_aStringAux = Uri.UriSchemeFtp & Uri.SchemeDelimiter & pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If

                If (inputMinusculasAux = Uri.UriSchemeFtp & ":") Then
                    '' Y si tiene la estructura completa la dejamos.
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeGopher.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeGopher & ".") Then
                    '' si tiene las estructuras normales y solo falta meter el [.] que le diferencia del 
                    '' esquema lo introducimos
                    unaURLCorrecta_aStringAux = Uri.UriSchemeGopher & Uri.SchemeDelimiter & pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If

                If (inputMinusculasAux = Uri.UriSchemeGopher & ":") Then
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeHttps.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                ' There is no "https." host form; only text already starting with "https:" is
                ' kept.
                If (inputMinusculasAux = Uri.UriSchemeHttps & ":") Then
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeNews.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeNews & ".") Then
                    '' si tiene las estructuras normales y solo falta meter el [.] que le diferencia del 
                    '' esquema lo introducimos
                    unaURLCorrecta_aStringAux = Uri.UriSchemeNews & Uri.SchemeDelimiter & pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If

                If (inputMinusculasAux = Uri.UriSchemeNews & ":") Then
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeNntp.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeNntp & ":") Then
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI, Uri.UriSchemeMailto.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeMailto & ":") Then
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                    comprobacionYaRealizada = True
                    esMailto_realizada = True
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                If pUnaDireccionURI.IndexOf("@", 0) <> -1 AndAlso pUnaDireccionURI.IndexOf("/"c) = -1 Then
                    comprobacionYaRealizada = True
                    unaURLCorrecta_aStringAux = Uri.UriSchemeMailto & ":" & pUnaDireccionURI
                    esMailto_realizada = True
                End If
            End If

            ''
            '' Si es @ MAIL hay que eliminar - el añadido del Ancla
            '' y si la hubiera hay que quitarla
            ''
            If esMailto_realizada Then
                Dim i_nLen = unaURLCorrecta_aStringAux.IndexOf("#"c, 0)
                If i_nLen <> -1 Then
                    unaURLCorrecta_aStringAux = unaURLCorrecta_aStringAux.Substring(0, i_nLen)
                End If
            End If

            If (Not comprobacionYaRealizada) Then

                binputAux = PrefijoAux(pUnaDireccionURI,
                                                       Uri.UriSchemeHttp.Length + 1)

                inputMinusculasAux = binputAux.ToLower

                If (inputMinusculasAux = Uri.UriSchemeHttp & ":") Then
                    '' Si ya tiene la declaracion del protocolo la dejamos como está.
                    unaURLCorrecta_aStringAux = pUnaDireccionURI
                Else
                    ''
                    '' Si no, le añadimos el protocolo [http://]
                    ''
                    unaURLCorrecta_aStringAux = Uri.UriSchemeHttp & Uri.SchemeDelimiter &
                                              pUnaDireccionURI
                End If

                comprobacionYaRealizada = True
            End If

            Dim resultadoValidacion As ValidationResult
            Dim uriAuxResult As Uri

            Try
                uriAuxResult = New Uri(unaURLCorrecta_aStringAux)
                unaURLCorrecta_aStringAux = uriAuxResult.ToString
                resultadoValidacion = New ValidationResult(True, unaURLCorrecta_aStringAux)

            Catch ex As Exception
                ' A parse failure is returned, not thrown; the Text setter turns it into an
                ' exception.
                resultadoValidacion = New ValidationResult(False, ex.Message)
            End Try
            Return resultadoValidacion


        End Function

        Private Shared Function PrefijoAux(ByVal cadena As String, ByVal longitud As Integer) As String
            Return cadena.Substring(0, Math.Min(longitud, cadena.Length))
        End Function

        ''' <summary>
        ''' Produce un [Uri] absoluto.
        ''' </summary>
        ''' <param name="paramUriLlegada">String que se transforma en absoluta.</param>
        ''' <returns>String - Descripcion:  </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function MakeAbsoluta(ByVal paramUriLlegada As String) As String
            Return MakeAbsoluta(paramUriLlegada,
                                Nothing)
        End Function

        ''' <summary>
        ''' Produce un [Uri] absoluto.
        ''' </summary>
        ''' <param name="paramUriLlegada">String que se transforma en absoluta.</param>
        ''' <param name="paramAncla">String con el ancla que se anadira con su cabecera incluida
        ''' a la Uri absoluta seleccionada.</param>
        ''' <returns>String - Descripcion:  </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function MakeAbsoluta(ByVal paramUriLlegada As String, ByVal paramAncla As String) As String
            Try
                Dim unaUriMakeAbsoluta As String = String.Empty
                Dim resultadoValidacion As ValidationResult = ValidationResult.ValidResult
                Dim Uri_localParaTrabajar As UtilUnaUri = Nothing

                ' Null or empty returns an error text instead of throwing, so callers must check
                ' the string. Any other text is validated by the constructor, which throws if it
                ' does not parse.
                If ((paramUriLlegada IsNot Nothing) AndAlso (paramUriLlegada.Length > 0)) Then
                    Uri_localParaTrabajar = New UtilUnaUri(paramUriLlegada)
                End If

                If Uri_localParaTrabajar Is Nothing Then
                    Return "ERROR - La dirección Uri tiene un valor [NULL] o [Empty] "
                End If

                ' The text is normalized a second time to get the string; it already passed in the
                ' constructor, so this result is valid.
                resultadoValidacion = CorregirComprobarURI(paramUriLlegada)

                ' The anchor is applied only to http and https addresses; for mail, file, ftp and
                ' the rest it is ignored.
                unaUriMakeAbsoluta = resultadoValidacion.ErrorContent.ToString

                ''
                '' Aqui la que pudiera contener el ancla junto a la Uri base
                ''

                If Uri_localParaTrabajar.IsHttp OrElse Uri_localParaTrabajar.IsHttps Then
                    Dim anclaSinErrores As String = String.Empty

                    Dim anclaPorDefecto As String = "#"

                    If (paramAncla IsNot Nothing) AndAlso (paramAncla.Length > 0) Then
                        '' Si viene de salida con cabecera del ancla, la limpiamos
                        '' de la cabecera.
                        anclaSinErrores = paramAncla

                        If anclaSinErrores.StartsWith(anclaPorDefecto) Then
                            anclaSinErrores = anclaSinErrores.Substring(1)
                        End If

                        '' Lo coloco a piñón en la propiedad.
                        unaUriMakeAbsoluta = String.Format("{0}{1}{2}",
                                                           CStr(resultadoValidacion.ErrorContent),
                                                           anclaPorDefecto,
                                                           anclaSinErrores)
                    End If
                End If
                Return unaUriMakeAbsoluta
            Catch ex As Exception
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Dos uris relativas dan una relativa entre ellas.
        ''' </summary>
        ''' <param name="paramUriLlegada">String que se transforma en relativa.</param>
        ''' <param name="paramUriSalida">String ya transformada en relativa y sobre la que se va a trabajar.</param>
        ''' <returns>String - Descripcion: Devuelve una [uri] relativa. </returns>
        ''' <remarks>
        ''' </remarks>
        Public Shared Function MakeRelativa(ByVal paramUriSalida As String, ByVal paramUriLlegada As String, ByVal paramAncla As String) As String

            ' Blank means null, empty or whitespace. All three blank returns an error text, not an
            ' exception.
            If String.IsNullOrWhiteSpace(paramUriSalida) AndAlso
                String.IsNullOrWhiteSpace(paramUriLlegada) AndAlso
                String.IsNullOrWhiteSpace(paramAncla) Then
                Return "ERROR - TODOS los valores (salida), (llegada), (ancla) tienen un valor [NULL] O  [Empty] ."
            End If

            If (String.IsNullOrWhiteSpace(paramUriSalida)) AndAlso
                String.IsNullOrWhiteSpace(paramUriLlegada) Then

                ' With no addresses the result is only the anchor, trimmed and given a leading
                ' "#": " sec " gives "#sec".
                If (Not String.IsNullOrWhiteSpace(paramAncla)) Then
                    paramAncla = paramAncla.Trim()

                    If Not paramAncla.StartsWith("#") Then
                        paramAncla = "#" & paramAncla
                    End If
                End If

                Return paramAncla
            End If

            ' A start address with no destination is an error text; the opposite case is handled
            ' below.
            If String.IsNullOrWhiteSpace(paramUriLlegada) Then
                Return "ERROR - Uri DE llegada tiene un valor [NULL] O  [Empty] ."
            End If

            Try
                Dim unaUriMakeRelativa As String = String.Empty
                Dim objUriSalida As UtilUnaUri = Nothing

                If ((paramUriSalida IsNot Nothing) AndAlso
                    (paramUriSalida.Length > 0)) Then
                    objUriSalida = New UtilUnaUri(paramUriSalida)
                End If

                Dim objUriLlegada As UtilUnaUri = New UtilUnaUri(paramUriLlegada)

                ' With no start address the destination comes back absolute, with its anchor,
                ' through MakeAbsoluta.
                If objUriSalida Is Nothing Then
                    unaUriMakeRelativa = MakeAbsoluta(paramUriLlegada,
                                                      paramAncla)
                    Return unaUriMakeRelativa
                End If

                unaUriMakeRelativa = MakeRelativa(objUriSalida.Uri,
                                                  objUriLlegada.Uri)
                ''
                '' Si esta marcado como Http o https entonces se le
                '' añade el ancla interna del archivo.
                '' 

                If objUriLlegada.IsHttp OrElse objUriLlegada.IsHttps Then
                    If Not String.IsNullOrWhiteSpace(paramAncla) Then
                        paramAncla = paramAncla.Trim()

                        ' The anchor is trimmed and given a "#" here, and the scheme test looks at
                        ' the destination, not the start.
                        If Not paramAncla.StartsWith("#") Then
                            paramAncla = "#" & paramAncla
                        End If
                        unaUriMakeRelativa = String.Format("{0}{1}",
                                                           unaUriMakeRelativa,
                                                           paramAncla)
                    End If
                End If
                Return unaUriMakeRelativa
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Shared Function MakeRelativa(ByVal paramUriSalida As String, ByVal paramUriLlegada As String) As String
            Return MakeRelativa(paramUriSalida,
                                paramUriLlegada,
                                Nothing)
        End Function

        Public Function MakeRelativa(ByVal uriLlegada As Uri) As String
            Try

                ' Me.Uri throws InvalidOperationException when this object holds no address.
                Return MakeRelativa(Me.Uri,
                                    uriLlegada)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Shared Function MakeRelativa(ByVal paramUriSalida As Uri, ByVal paramUriLlegada As Uri) As String
            Try
                ' When scheme, host or port differ, MakeRelativeUri returns the destination in
                ' absolute form instead of a relative path.
                Return paramUriSalida.MakeRelativeUri(paramUriLlegada).ToString()


            Catch ex As Exception
                Throw
            End Try
        End Function

#End Region

#Region "IDisposable Support"
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Only drops the Uri reference, with no PropertyChanged. Afterwards the object behaves as
        ''' empty: Text returns an empty string, Uri throws and the Get* properties fail. Setting
        ''' Text still works afterwards.
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                    If _localUri IsNot Nothing Then
                        _localUri = Nothing
                    End If
                End If

            End If
        End Sub

        ' Visual Basic agregó este código para implementar correctamente el modelo desechable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
