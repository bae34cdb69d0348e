Imports Dll_ColorearCodigo2022.LayerAccesoDatos
Imports Dll_ColorearCodigo2022.LayerModelo
Imports Dll_ColorearCodigo2022.LayerModelo.Xhtml.Etiquetas

''' <summary>
''' Colorear VB.NET y XAML, localizar una etiqueta y guardar los colores en el INI.
''' Una sola clase: las pruebas comparten los colores globales y no corren en paralelo.
''' </summary>
Public Class ColorearCodigoTests

    ''' <summary>
    ''' Builds only the opening span tag with its colour followed by the text, with no closing tag,
    ''' so a test can look for "Grid&lt;/span&gt;" when it needs the tag closed right after the
    ''' word. The colour goes after a '#' that this helper adds, so the colour values are written
    ''' without their own '#'.
    ''' </summary>
    Private Shared Function Span(color As String, texto As String) As String
        Return String.Format("<span style = ""color:#{0}"">{1}", color, texto)
    End Function

    ''' <summary>
    ''' Reads TextoColoreado inside the Using block, so the value is taken before the colourer is
    ''' disposed.
    ''' </summary>
    Private Shared Function ColorearVb(texto As String) As String
        Using cqs As New ColorearVbNetCqs(texto)
            cqs.ExecuteOperacion()
            Return cqs.TextoColoreado
        End Using
    End Function

    <Fact>
    Public Sub ColorearVbNet_PalabrasClaveEnSuColor()
        Dim colores = GlobalAccesoColores.GlobalColoresDisponibles
        Dim salida = ColorearVb("Dim x As Integer")
        ' Whatever the input, the expected output sits inside a pre element with the class
        ' Pre_Class.
        Assert.Contains("<pre class=""Pre_Class"">", salida)
        Assert.Contains(Span(colores.ColorVbNetPalabraClave, "Dim"), salida)
        Assert.Contains(Span(colores.ColorVbNetPalabraClave, "As"), salida)
        Assert.Contains(Span(colores.ColorVbNetPalabraClave, "Integer"), salida)
    End Sub

    <Fact>
    Public Sub ColorearVbNet_ComentarioYTextoEntreComillas()
        Dim colores = GlobalAccesoColores.GlobalColoresDisponibles
        ' Four leading spaces go in, but the coloured fragment is expected to start at the
        ' apostrophe.
        Assert.Contains(Span(colores.ColorVbNetComentarioNormal, "' un comentario"), ColorearVb("    ' un comentario"))
        Assert.Contains(Span(colores.ColorVbNetTextoEntreComillas, """hola"""), ColorearVb("Dim s = ""hola"""))
        ' An equals sign inside a quoted string is expected to come out as the numeric entity
        ' &#61;, while the quotes stay as they are.
        Assert.Contains(Span(colores.ColorVbNetTextoEntreComillas, """a&#61;b"""), ColorearVb("Dim s = ""a=b"""))
    End Sub

    <Fact>
    Public Sub ColorearVbNet_PalabraDeControlConUnaSolaAlmohadilla()
        Dim salida = ColorearVb("If x Then")
        ' Compares against the reset colour, not the global one. The second assert checks that the
        ' colour is not written with a doubled '#', which would happen if the stored value already
        ' had one in front of Span's own.
        Assert.Contains(Span(ColoresDisponiblesSingleton.ResetColorVbNetPalabraClaveDeControl, "If"), salida)
        Assert.DoesNotContain("##", salida)
    End Sub

    <Fact>
    Public Sub ColorearXaml_EtiquetaYAtributo()
        Dim colores = GlobalAccesoColores.GlobalColoresDisponibles
        Using cqs As New ColorearXamlCqs("<Grid Width=""10""/>")
            cqs.ExecuteOperacion()
            ' The tag name and the attribute key are each expected in their own span, closed
            ' straight after the word.
            Assert.Contains(Span(colores.ColorXamlEtiqueta, "Grid</span>"), cqs.TextoColoreado)
            Assert.Contains(Span(colores.ColorXamlAtributoClave, "Width</span>"), cqs.TextoColoreado)
            Assert.DoesNotContain("ERROR", cqs.TextoColoreado)
        End Using
    End Sub

    <Fact>
    Public Sub ColorearXaml_ErrorMuestraElTextoEscapado()
        ' Attribute values in single quotes are expected to make the XAML colourer report ERROR
        ' and show the input escaped, so the raw "<Grid" must not appear.
        Using cqs As New ColorearXamlCqs("<Grid Width='10'/>")
            cqs.ExecuteOperacion()
            Assert.Contains("ERROR", cqs.TextoColoreado)
            Assert.DoesNotContain("<Grid", cqs.TextoColoreado)
        End Using
    End Sub

    <Fact>
    Public Sub LocalizarPrimeraEtiqueta_SeparaTextoEtiquetaYResto()
        ' The self-closing tag with a quoted attribute is expected whole in the second part, with
        ' the text before and after it kept exactly, spaces included.
        Dim cqs As New Una_01LocalizarPrimeraEtiquetaEnTexto("antes <Grid Width=""10""/> <Label/>")
        cqs.ExecuteOperacion()
        Assert.Equal("antes ", cqs.Texto_1_AntesDeLaEtiqueta)
        Assert.Equal("<Grid Width=""10""/>", cqs.Texto_2_EtiquetaConAngulitos)
        Assert.Equal(" <Label/>", cqs.Texto_3_DespuesDeLaEtiqueta)
    End Sub

    <Fact>
    Public Sub LocalizarPrimeraEtiqueta_ComentarioTrasUnCierreSuelto()
        ' A closing "-->" with no opening before it is expected to stay in the plain text before
        ' the tag; the real comment found later is the tag.
        Dim cqs As New Una_01LocalizarPrimeraEtiquetaEnTexto("a --> b <!-- c -->")
        cqs.ExecuteOperacion()
        Assert.Equal("a --> b ", cqs.Texto_1_AntesDeLaEtiqueta)
        Assert.Equal("<!-- c -->", cqs.Texto_2_EtiquetaConAngulitos)
    End Sub

    <Fact>
    Public Sub ColoresGuardadosSeLeenDelIni()
        Dim colores = GlobalAccesoColores.GlobalColoresDisponibles
        Dim previo = colores.ColorXamlTexto
        ' Round trip: save "123456", overwrite the value in memory, then load it back from the
        ' INI. The Finally block puts the previous colour back and saves again, so the shared
        ' global colours and the INI file are left as the other tests expect.
        Try
            colores.ColorXamlTexto = "123456"
            colores.SaveMemento()
            colores.ColorXamlTexto = previo
            colores.LoadMemento()
            Assert.Equal("123456", colores.ColorXamlTexto)
        Finally
            colores.ColorXamlTexto = previo
            colores.SaveMemento()
        End Try
    End Sub

End Class
