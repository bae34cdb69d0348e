Imports System.Text
Imports System.Text.RegularExpressions

Namespace Util.UtilConverter

''' <summary>
''' Convierte los caracteres especiales de un texto en entidades (XML, HTML o numéricas), las
''' entidades otra vez en caracteres, y un texto en su codificación para una URL.
''' </summary>
Public NotInheritable Class ConvertEntidades

    ''' <summary>
    ''' Los caracteres que se convierten, en el orden de las tablas de entidades.
    ''' </summary>
    Private Const CARACTERES As String = "&<>""'"
    Private Shared ReadOnly Opciones As EConvertir() = {EConvertir.SoloAmpersand, EConvertir.SoloAngulitos, EConvertir.SoloAngulitos, EConvertir.SoloComilasDobles, EConvertir.SoloComilasSencillas}
    Private Shared ReadOnly Nombres As String() = {"amp", "lt", "gt", "quot", "apos"}
    Private Shared ReadOnly EntidadesXml As String() = {"&amp;", "&lt;", "&gt;", "&quot;", "&apos;"}
    Private Shared ReadOnly EntidadesHtml As String() = {"&amp;", "&lt;", "&gt;", "&quot;", "&#39;"}
    Private Shared ReadOnly EntidadesCS As String() = {"&#38;", "&#60;", "&#62;", Nothing, Nothing}
    Private Shared ReadOnly UnaEntidad As New Regex("\G&(#[0-9]+|#[xX][0-9a-fA-F]+|[A-Za-z][A-Za-z0-9]*);")
    Private Shared ReadOnly EntidadesConocidas As New Regex("&(amp|lt|gt|quot|apos|#38|#60|#62|#34|#39);")

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Los caracteres marcados; sin ninguno de los cuatro, Todo o Automatico marcan los cuatro.
    ''' </summary>
    Private Shared Function Marcados(paramConvertir As EConvertir) As EConvertir
        Dim cuatro As EConvertir = EConvertir.SoloAmpersand Or EConvertir.SoloAngulitos Or EConvertir.SoloComilasDobles Or EConvertir.SoloComilasSencillas
        If (paramConvertir And cuatro) = 0 AndAlso (paramConvertir And (EConvertir.Todo Or EConvertir.Automatico)) <> 0 Then Return cuatro
        Return paramConvertir And cuatro
    End Function

    ''' <summary>
    ''' Cambia cada caracter marcado por su entidad del tipo pedido (XML: &amp;apos;, HTML: &amp;#39;).
    ''' </summary>
    ''' <param name="paramTexto">Texto en claro</param>
    ''' <param name="paramConvertir">Caracteres que se convierten</param>
    ''' <param name="paramEntidades">Tipo de entidad; None deja el texto como está</param>
    Public Shared Function CaracterToEntidad(paramTexto As String, paramConvertir As EConvertir, paramEntidades As EEntidades) As String
        Dim tabla As String()
        Select Case paramEntidades
            Case EEntidades.Xml
                tabla = EntidadesXml
            Case EEntidades.Html
                tabla = EntidadesHtml
            Case EEntidades.CS
                tabla = EntidadesCS
            Case Else
                Return paramTexto
        End Select
        Dim marcas As EConvertir = Marcados(paramConvertir)
        ' Automatico sin NuevoConvert deja como está una entidad que ya trae el texto.
        Dim respetarEntidades As Boolean = (paramConvertir And (EConvertir.Automatico Or EConvertir.NuevoConvert)) = EConvertir.Automatico
        Dim salida As New StringBuilder(paramTexto.Length)
        For i As Integer = 0 To paramTexto.Length - 1
            Dim posicion As Integer = CARACTERES.IndexOf(paramTexto(i))
            If posicion < 0 OrElse (marcas And Opciones(posicion)) = 0 OrElse tabla(posicion) Is Nothing OrElse
               (posicion = 0 AndAlso respetarEntidades AndAlso UnaEntidad.IsMatch(paramTexto, i)) Then
                salida.Append(paramTexto(i))
            Else
                salida.Append(tabla(posicion))
            End If
        Next
        Return salida.ToString
    End Function

    ''' <summary>
    ''' Vuelve a caracter las entidades (con nombre o numéricas) de los caracteres marcados, en una
    ''' sola pasada: &amp;amp;lt; da &amp;lt;.
    ''' </summary>
    Public Shared Function EntidadToCaracter(paramTexto As String, paramConvertir As EConvertir) As String
        Dim marcas As EConvertir = Marcados(paramConvertir)
        Return EntidadesConocidas.Replace(paramTexto,
            Function(m As Match) As String
                Dim nombre As String = m.Groups(1).Value
                Dim caracter As Char = If(nombre.StartsWith("#"), ChrW(CInt(nombre.Substring(1))), CARACTERES(Array.IndexOf(Nombres, nombre)))
                Return If((marcas And Opciones(CARACTERES.IndexOf(caracter))) <> 0, CStr(caracter), m.Value)
            End Function)
    End Function

    ''' <summary>
    ''' Codifica el texto para una URL: cada octeto UTF-8 que no sea letra o cifra ASCII, '-', '_',
    ''' '.' o '~' pasa a %XX.
    ''' </summary>
    Public Shared Function CaracterToURL(paramTexto As String) As String
        Dim salida As New StringBuilder(paramTexto.Length)
        For Each octeto As Byte In Encoding.UTF8.GetBytes(paramTexto)
            Dim caracter As Char = ChrW(octeto)
            If octeto < 128 AndAlso (Char.IsLetterOrDigit(caracter) OrElse "-_.~".IndexOf(caracter) >= 0) Then
                salida.Append(caracter)
            Else
                salida.Append("%"c).Append(octeto.ToString("X2"))
            End If
        Next
        Return salida.ToString
    End Function

    ''' <summary>
    ''' Quita los caracteres que XML no admite en un nodo; el resto queda como está.
    ''' </summary>
    Public Shared Function MontarTextoParaNodoXml(paramTexto As String) As String
        Dim salida As New StringBuilder(paramTexto.Length)
        Dim i As Integer = 0
        Do While i < paramTexto.Length
            If System.Xml.XmlConvert.IsXmlChar(paramTexto(i)) Then
                salida.Append(paramTexto(i))
            ElseIf i + 1 < paramTexto.Length AndAlso System.Xml.XmlConvert.IsXmlSurrogatePair(paramTexto(i + 1), paramTexto(i)) Then
                salida.Append(paramTexto, i, 2)
                i += 1
            End If
            i += 1
        Loop
        Return salida.ToString
    End Function

    ''' <summary>
    ''' Texto para un valor de XHTML: sin caracteres que XML no admite y con los cuatro caracteres
    ''' especiales como entidades HTML.
    ''' </summary>
    Public Shared Function MontarTextoParaNodoXhtml(paramTexto As String) As String
        Return CaracterToEntidad(MontarTextoParaNodoXml(paramTexto), EConvertir.Todo, EEntidades.Html)
    End Function

End Class
End Namespace
