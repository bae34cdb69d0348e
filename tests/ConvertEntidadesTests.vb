Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter

''' <summary>
''' La conversión de entidades de 002, por las llamadas que hace UC_Principal de 006 y 007.
''' </summary>
Public Class ConvertEntidadesTests

    ''' <summary>
    ''' Holds each character the conversion handles: angle brackets, ampersands, double quotes and
    ''' single quotes.
    ''' </summary>
    Private Const TEXTO As String = "a < b && c > ""d"" 'e'"

    ''' <summary>
    ''' Las mismas llamadas que UC_Principal.AccionConvertirTexto (el control no carga sin WPF).
    ''' </summary>
    Private Shared Function ComoUC_Principal(texto As String, destino As String, amp As Boolean, ang As Boolean, dob As Boolean, sen As Boolean) As String
        ' Mirrors the check boxes. The expected results below show that with no box ticked every
        ' character is converted, and that each ticked flag narrows the conversion to its own
        ' characters.
        Dim zEConvertir As EConvertir = EConvertir.Todo
        If amp Then zEConvertir = zEConvertir Or EConvertir.SoloAmpersand
        If ang Then zEConvertir = zEConvertir Or EConvertir.SoloAngulitos
        If dob Then zEConvertir = zEConvertir Or EConvertir.SoloComilasDobles
        If sen Then zEConvertir = zEConvertir Or EConvertir.SoloComilasSencillas
        Select Case destino
            Case "TXT" : Return ConvertEntidades.EntidadToCaracter(texto, zEConvertir)
            Case "HTML" : Return ConvertEntidades.CaracterToEntidad(texto, zEConvertir, EEntidades.HTML)
            Case "XML" : Return ConvertEntidades.CaracterToEntidad(texto, zEConvertir, EEntidades.XML)
            ' Any destination other than TXT, HTML or XML goes to URL encoding, which takes no
            ' flags.
            Case Else : Return ConvertEntidades.CaracterToURL(texto)
        End Select
    End Function

    ''' <summary>
    ''' XML writes the apostrophe as &amp;apos; and HTML as &amp;#39;. With only the angle-bracket
    ''' flag, "&amp;&amp;" and the quotes stay untouched. In the TXT case "&amp;amp;lt;" is decoded
    ''' once, to "&amp;lt;", not twice. The URL case expects UTF-8 percent encoding, so ñ becomes
    ''' %C3%B1 and a space becomes %20. Empty input gives empty output on each route.
    ''' </summary>
    <Theory>
    <InlineData(TEXTO, "XML", False, False, False, False, "a &lt; b &amp;&amp; c &gt; &quot;d&quot; &apos;e&apos;")>
    <InlineData(TEXTO, "HTML", False, False, False, False, "a &lt; b &amp;&amp; c &gt; &quot;d&quot; &#39;e&#39;")>
    <InlineData(TEXTO, "XML", False, True, False, False, "a &lt; b && c &gt; ""d"" 'e'")>
    <InlineData(TEXTO, "HTML", True, False, False, True, "a < b &amp;&amp; c > ""d"" &#39;e&#39;")>
    <InlineData("&lt;b&gt; &amp;lt; &quot;&#39;&apos;&#60;", "TXT", False, False, False, False, "<b> &lt; ""''<")>
    <InlineData("&lt;&amp;lt;&quot;", "TXT", False, True, False, False, "<&amp;lt;&quot;")>
    <InlineData(TEXTO & " ñ", "URL", False, False, False, False, "a%20%3C%20b%20%26%26%20c%20%3E%20%22d%22%20%27e%27%20%C3%B1")>
    <InlineData("", "XML", False, False, False, False, "")>
    <InlineData("", "TXT", False, False, False, False, "")>
    <InlineData("", "URL", False, False, False, False, "")>
    Public Sub ConvierteComoUC_Principal(texto As String, destino As String, amp As Boolean, ang As Boolean, dob As Boolean, sen As Boolean, esperado As String)
        Assert.Equal(esperado, ComoUC_Principal(texto, destino, amp, ang, dob, sen))
    End Sub

    <Fact>
    Public Sub CodigoParaColorear_AutomaticoRespetaEntidadesYNuevoConvertNo()
        Dim linea As String = "x &lt; <y> & ""z"" 'w'"
        ' In automatic mode with CS entities, an entity already present ("&lt;") is kept. New
        ' characters become numeric entities (&#60;, &#62;, &#38;), and the quotes are left alone.
        ' Adding NuevoConvert also converts the ampersand of the existing entity, which gives
        ' "&#38;lt;".
        Assert.Equal("x &lt; &#60;y&#62; &#38; ""z"" 'w'", ConvertEntidades.CaracterToEntidad(linea, EConvertir.Automatico, EEntidades.CS))
        Assert.Equal("x &#38;lt; &#60;y&#62; &#38; ""z"" 'w'", ConvertEntidades.CaracterToEntidad(linea, EConvertir.Automatico Or EConvertir.NuevoConvert, EEntidades.CS))
        ' The control character ChrW(1) is expected to be dropped from the text for an XML node.
        Assert.Equal("Dim a = 1", ConvertEntidades.MontarTextoParaNodoXml("Dim a" & ChrW(1) & " = 1"))
        ' For XHTML the trailing ChrW(0) is dropped and the apostrophe becomes &#39;, while &, <
        ' and > get named entities.
        Assert.Equal("O&#39;Neil &amp; &lt;Cia&gt;", ConvertEntidades.MontarTextoParaNodoXhtml("O'Neil & <Cia>" & ChrW(0)))
    End Sub

    <Fact>
    Public Sub LineasDeUnTexto()
        ' Lines end in CRLF, LF or a lone CR. By default empty lines are dropped, which leaves 3.
        ' With StringSplitOptions.None the empty line between the two LFs and the empty tail after
        ' the final CR are kept, which gives 5.
        Dim texto As String = "uno" & vbCrLf & "dos" & vbLf & vbLf & "tres" & vbCr
        Using lineas As New Util.Enumerable.CadenaToLineasEnumerable(texto)
            Assert.Equal(3, lineas.Count)
            Assert.Equal({"uno", "dos", "tres"}, lineas.ToArray())
        End Using
        Assert.Equal({"uno", "dos", "", "tres", ""}, New Util.Enumerable.CadenaToLineasEnumerable(texto, StringSplitOptions.None).ToArray())
    End Sub

    <Fact>
    Public Sub PalabrasDeUnaLineaVb()
        ' The quoted string, with its doubled quotes and inner comma, is expected as a single
        ' token. Most spaces are dropped, but the one after the comma and the one before the
        ' comment apostrophe come out as tokens of their own.
        Dim linea As String = "Dim s = ""a, """"b"""" c"".Split(x, y) ' fin"
        Assert.Equal({"Dim", "s", "=", """a, """"b"""" c""", ".", "Split", "(", "x", ",", " ", "y", ")", " ", "'", "fin"},
                     New Util.Enumeraciones.CadenaToPalabraConComillasEnumerable(linea).ToArray())
    End Sub

    <Fact>
    Public Sub FechaUtcIso8601Extendida()
        ' Extended ISO 8601 form: dashes in the date, colons in the time, and Z for UTC.
        Assert.Equal("2022-03-01T17:05:09Z", New Util.Fechas.Iso8601FechasMasHorasCompleta().FechaCompletaUtcFormatoExtendido(New Date(2022, 3, 1, 17, 5, 9, DateTimeKind.Utc)))
    End Sub

    <Fact>
    Public Sub IdiomaPorCodigo_DesconocidoDaNothing()
        ' Lookup by the two-letter code "ES" gives the three-letter code "spa". An unknown code
        ' gives a UnIdiomaVONothing object instead of Nothing.
        Assert.Equal("spa", New UnIdiomaColeccion().ZGetElementById("ES").Codigo_ISO_3166_ALPHA_3)
        Assert.IsType(Of UnIdiomaVONothing)(New UnIdiomaColeccion().ZGetElementById("zzz"))
    End Sub

End Class
