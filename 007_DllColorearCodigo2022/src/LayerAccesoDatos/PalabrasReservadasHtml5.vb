Namespace LayerAccesoDatos
    ''' <summary>
    ''' Keeps three fixed word lists: HTML tags, attributes and event handler names. They are filled
    ''' once in the constructor, and single words are tested against each, ignoring case.
    ''' </summary>
    Friend Class PalabrasReservadasHtml5
        Implements IDisposable

        ''' <summary>
        ''' Tag names looked up by EsUnaEtiquetaHtml5. Dispose sets this to Nothing, and any later
        ''' tag lookup then fails on it.
        ''' </summary>
        Private ListaEtiquetasHtml As List(Of String)
        ''' <summary>
        ''' Several names appear here and also in the attribute list (abbr, cite, data, form, label,
        ''' slot, span, style, title), so a bare word can pass both tests. Which one wins depends on
        ''' the order in which the caller checks.
        ''' </summary>
        Private Sub CargaColeccionListaEtiquetasHtml()
            ' Matched after brackets are stripped, so "<!DOCTYPE>" matches. "<!DOCTYPE html>" does
            ' not, because the whole remaining text must equal an entry.
            Me.ListaEtiquetasHtml.Add("!DOCTYPE")
            ' Single-letter names match only when the whole stripped text is that letter. "<a>"
            ' gives "a" and matches, but "<a href='x'>" gives "a href='x'", which equals no entry
            ' and is False.
            Me.ListaEtiquetasHtml.Add("a")
            Me.ListaEtiquetasHtml.Add("abbr")
            Me.ListaEtiquetasHtml.Add("address")
            Me.ListaEtiquetasHtml.Add("area")
            Me.ListaEtiquetasHtml.Add("article")
            Me.ListaEtiquetasHtml.Add("aside")
            Me.ListaEtiquetasHtml.Add("audio")
            ' Comparison is whole-string equality, so "b" never matches "br", "body" or "base" by
            ' prefix. Each of those needs its own entry.
            Me.ListaEtiquetasHtml.Add("b")
            Me.ListaEtiquetasHtml.Add("base")
            Me.ListaEtiquetasHtml.Add("bdi")
            Me.ListaEtiquetasHtml.Add("bdo")
            Me.ListaEtiquetasHtml.Add("blockquote")
            Me.ListaEtiquetasHtml.Add("body")
            Me.ListaEtiquetasHtml.Add("br")
            Me.ListaEtiquetasHtml.Add("button")
            Me.ListaEtiquetasHtml.Add("canvas")
            Me.ListaEtiquetasHtml.Add("caption")
            Me.ListaEtiquetasHtml.Add("cite")
            Me.ListaEtiquetasHtml.Add("code")
            Me.ListaEtiquetasHtml.Add("col")
            Me.ListaEtiquetasHtml.Add("colgroup")
            Me.ListaEtiquetasHtml.Add("data")
            Me.ListaEtiquetasHtml.Add("datalist")
            Me.ListaEtiquetasHtml.Add("dd")
            Me.ListaEtiquetasHtml.Add("del")
            Me.ListaEtiquetasHtml.Add("details")
            Me.ListaEtiquetasHtml.Add("dfn")
            Me.ListaEtiquetasHtml.Add("dialog")
            Me.ListaEtiquetasHtml.Add("div")
            Me.ListaEtiquetasHtml.Add("dl")
            Me.ListaEtiquetasHtml.Add("dt")
            Me.ListaEtiquetasHtml.Add("em")
            Me.ListaEtiquetasHtml.Add("embed")
            Me.ListaEtiquetasHtml.Add("fieldset")
            Me.ListaEtiquetasHtml.Add("figcaption")
            ' Casing of entries is irrelevant, since both sides are upper-cased before comparing.
            Me.ListaEtiquetasHtml.Add("Figure")
            Me.ListaEtiquetasHtml.Add("footer")
            Me.ListaEtiquetasHtml.Add("form")
            ' Headings are listed one by one, since no pattern or range check is done. A name such
            ' as "h7" matches nothing unless it is added here.
            Me.ListaEtiquetasHtml.Add("h1")
            Me.ListaEtiquetasHtml.Add("h2")
            Me.ListaEtiquetasHtml.Add("h3")
            Me.ListaEtiquetasHtml.Add("h4")
            Me.ListaEtiquetasHtml.Add("h5")
            Me.ListaEtiquetasHtml.Add("h6")
            Me.ListaEtiquetasHtml.Add("head")
            Me.ListaEtiquetasHtml.Add("header")
            Me.ListaEtiquetasHtml.Add("hgroup")
            Me.ListaEtiquetasHtml.Add("hr")
            Me.ListaEtiquetasHtml.Add("html")
            Me.ListaEtiquetasHtml.Add("i")
            Me.ListaEtiquetasHtml.Add("iframe")
            Me.ListaEtiquetasHtml.Add("img")
            Me.ListaEtiquetasHtml.Add("Input")
            Me.ListaEtiquetasHtml.Add("ins")
            Me.ListaEtiquetasHtml.Add("kbd")
            Me.ListaEtiquetasHtml.Add("Label")
            Me.ListaEtiquetasHtml.Add("legend")
            Me.ListaEtiquetasHtml.Add("li")
            Me.ListaEtiquetasHtml.Add("link")
            Me.ListaEtiquetasHtml.Add("main")
            Me.ListaEtiquetasHtml.Add("map")
            Me.ListaEtiquetasHtml.Add("mark")
            Me.ListaEtiquetasHtml.Add("math")
            Me.ListaEtiquetasHtml.Add("meta")
            Me.ListaEtiquetasHtml.Add("nav")
            Me.ListaEtiquetasHtml.Add("noscript")
            Me.ListaEtiquetasHtml.Add("Object")
            Me.ListaEtiquetasHtml.Add("ol")
            Me.ListaEtiquetasHtml.Add("optgroup")
            Me.ListaEtiquetasHtml.Add("option")
            Me.ListaEtiquetasHtml.Add("output")
            Me.ListaEtiquetasHtml.Add("p")
            Me.ListaEtiquetasHtml.Add("picture")
            Me.ListaEtiquetasHtml.Add("pre")
            Me.ListaEtiquetasHtml.Add("Progress")
            Me.ListaEtiquetasHtml.Add("q")
            Me.ListaEtiquetasHtml.Add("rp")
            Me.ListaEtiquetasHtml.Add("rt")
            Me.ListaEtiquetasHtml.Add("ruby")
            Me.ListaEtiquetasHtml.Add("s")
            Me.ListaEtiquetasHtml.Add("samp")
            ' Only the tag word itself is recognised. Text between "<script>" and "</script>"
            ' reaches this class only as separate words, each checked on its own.
            Me.ListaEtiquetasHtml.Add("script")
            Me.ListaEtiquetasHtml.Add("search")
            Me.ListaEtiquetasHtml.Add("section")
            Me.ListaEtiquetasHtml.Add("select")
            Me.ListaEtiquetasHtml.Add("slot")
            Me.ListaEtiquetasHtml.Add("small")
            Me.ListaEtiquetasHtml.Add("source")
            Me.ListaEtiquetasHtml.Add("span")
            Me.ListaEtiquetasHtml.Add("strong")
            Me.ListaEtiquetasHtml.Add("style")
            Me.ListaEtiquetasHtml.Add("sub")
            Me.ListaEtiquetasHtml.Add("summary")
            Me.ListaEtiquetasHtml.Add("sup")
            Me.ListaEtiquetasHtml.Add("svg")
            Me.ListaEtiquetasHtml.Add("table")
            Me.ListaEtiquetasHtml.Add("tbody")
            Me.ListaEtiquetasHtml.Add("td")
            Me.ListaEtiquetasHtml.Add("template")
            Me.ListaEtiquetasHtml.Add("textarea")
            Me.ListaEtiquetasHtml.Add("tfoot")
            Me.ListaEtiquetasHtml.Add("th")
            Me.ListaEtiquetasHtml.Add("thead")
            Me.ListaEtiquetasHtml.Add("time")
            Me.ListaEtiquetasHtml.Add("title")
            Me.ListaEtiquetasHtml.Add("tr")
            Me.ListaEtiquetasHtml.Add("track")
            Me.ListaEtiquetasHtml.Add("u")
            Me.ListaEtiquetasHtml.Add("ul")
            Me.ListaEtiquetasHtml.Add("var")
            Me.ListaEtiquetasHtml.Add("video")
            ' The lookup scans the whole list until it finds an equal entry, so position has no
            ' effect on the result. A new tag can be inserted anywhere, and a duplicate changes
            ' nothing.
            Me.ListaEtiquetasHtml.Add("wbr")

        End Sub

        ''' <summary>
        ''' Attribute names looked up by EsUnAtributoHtml5. They match only for bare words, never
        ''' for text that had brackets removed.
        ''' </summary>
        Private ListaAtributosHtml As List(Of String)
        Private Sub CargaColeccionAtributosHtml()
            Me.ListaAtributosHtml.Add("abbr")
            Me.ListaAtributosHtml.Add("accept")
            ' Hyphenated names are stored whole, so the caller must pass the complete
            ' "accept-charset". Passing "accept" and "charset" separately matches the two other
            ' entries instead.
            Me.ListaAtributosHtml.Add("accept-charset")
            Me.ListaAtributosHtml.Add("accesskey")
            Me.ListaAtributosHtml.Add("action")
            Me.ListaAtributosHtml.Add("allow")
            Me.ListaAtributosHtml.Add("allowfullscreen")
            Me.ListaAtributosHtml.Add("alt")
            Me.ListaAtributosHtml.Add("as")
            Me.ListaAtributosHtml.Add("async")
            Me.ListaAtributosHtml.Add("autocapitalize")
            Me.ListaAtributosHtml.Add("autocomplete")
            Me.ListaAtributosHtml.Add("autofocus")
            Me.ListaAtributosHtml.Add("autoplay")
            Me.ListaAtributosHtml.Add("blocking")
            Me.ListaAtributosHtml.Add("charset")
            Me.ListaAtributosHtml.Add("checked")
            Me.ListaAtributosHtml.Add("cite")
            Me.ListaAtributosHtml.Add("class")
            Me.ListaAtributosHtml.Add("color")
            Me.ListaAtributosHtml.Add("cols")
            Me.ListaAtributosHtml.Add("colspan")
            Me.ListaAtributosHtml.Add("content")
            Me.ListaAtributosHtml.Add("contenteditable")
            Me.ListaAtributosHtml.Add("controls")
            Me.ListaAtributosHtml.Add("coords")
            Me.ListaAtributosHtml.Add("crossorigin")
            ' There is no prefix matching, so custom attributes such as "data-id" or "data-role"
            ' are False. Only the exact word "data" matches.
            Me.ListaAtributosHtml.Add("data")
            Me.ListaAtributosHtml.Add("datetime")
            Me.ListaAtributosHtml.Add("decoding")
            Me.ListaAtributosHtml.Add("default")
            Me.ListaAtributosHtml.Add("defer")
            Me.ListaAtributosHtml.Add("dir")
            Me.ListaAtributosHtml.Add("dirname")
            Me.ListaAtributosHtml.Add("disabled")
            Me.ListaAtributosHtml.Add("download")
            Me.ListaAtributosHtml.Add("draggable")
            Me.ListaAtributosHtml.Add("enctype")
            Me.ListaAtributosHtml.Add("enterkeyhint")
            Me.ListaAtributosHtml.Add("fetchpriority")
            Me.ListaAtributosHtml.Add("for")
            Me.ListaAtributosHtml.Add("form")
            Me.ListaAtributosHtml.Add("formaction")
            Me.ListaAtributosHtml.Add("formenctype")
            Me.ListaAtributosHtml.Add("formmethod")
            Me.ListaAtributosHtml.Add("formnovalidate")
            Me.ListaAtributosHtml.Add("formtarget")
            Me.ListaAtributosHtml.Add("headers")
            Me.ListaAtributosHtml.Add("height")
            Me.ListaAtributosHtml.Add("hidden")
            Me.ListaAtributosHtml.Add("high")
            Me.ListaAtributosHtml.Add("href")
            Me.ListaAtributosHtml.Add("hreflang")
            Me.ListaAtributosHtml.Add("http-equiv")
            Me.ListaAtributosHtml.Add("id")
            Me.ListaAtributosHtml.Add("imagesizes")
            Me.ListaAtributosHtml.Add("imagesrcset")
            Me.ListaAtributosHtml.Add("inert")
            Me.ListaAtributosHtml.Add("inputmode")
            Me.ListaAtributosHtml.Add("integrity")
            Me.ListaAtributosHtml.Add("Is")
            Me.ListaAtributosHtml.Add("ismap")
            Me.ListaAtributosHtml.Add("itemid")
            Me.ListaAtributosHtml.Add("itemprop")
            Me.ListaAtributosHtml.Add("itemref")
            Me.ListaAtributosHtml.Add("itemscope")
            Me.ListaAtributosHtml.Add("itemtype")
            Me.ListaAtributosHtml.Add("kind")
            Me.ListaAtributosHtml.Add("label")
            Me.ListaAtributosHtml.Add("lang")
            Me.ListaAtributosHtml.Add("list")
            Me.ListaAtributosHtml.Add("loading")
            Me.ListaAtributosHtml.Add("loop")
            Me.ListaAtributosHtml.Add("low")
            Me.ListaAtributosHtml.Add("max")
            Me.ListaAtributosHtml.Add("maxlength")
            Me.ListaAtributosHtml.Add("media")
            Me.ListaAtributosHtml.Add("method")
            Me.ListaAtributosHtml.Add("min")
            Me.ListaAtributosHtml.Add("minlength")
            Me.ListaAtributosHtml.Add("multiple")
            Me.ListaAtributosHtml.Add("muted")
            Me.ListaAtributosHtml.Add("name")
            Me.ListaAtributosHtml.Add("nomodule")
            Me.ListaAtributosHtml.Add("nonce")
            Me.ListaAtributosHtml.Add("novalidate")
            Me.ListaAtributosHtml.Add("open")
            Me.ListaAtributosHtml.Add("optimum")
            Me.ListaAtributosHtml.Add("pattern")
            Me.ListaAtributosHtml.Add("ping")
            Me.ListaAtributosHtml.Add("placeholder")
            Me.ListaAtributosHtml.Add("playsinline")
            Me.ListaAtributosHtml.Add("popover")
            Me.ListaAtributosHtml.Add("popovertarget")
            Me.ListaAtributosHtml.Add("popovertargetaction")
            Me.ListaAtributosHtml.Add("poster")
            Me.ListaAtributosHtml.Add("preload")
            Me.ListaAtributosHtml.Add("readOnly")
            Me.ListaAtributosHtml.Add("referrerpolicy")
            Me.ListaAtributosHtml.Add("rel")
            Me.ListaAtributosHtml.Add("required")
            Me.ListaAtributosHtml.Add("reversed")
            Me.ListaAtributosHtml.Add("rows")
            Me.ListaAtributosHtml.Add("rowspan")
            Me.ListaAtributosHtml.Add("sandbox")
            Me.ListaAtributosHtml.Add("scope")
            Me.ListaAtributosHtml.Add("selected")
            Me.ListaAtributosHtml.Add("shadowrootmode")
            Me.ListaAtributosHtml.Add("shadowrootdelegatesfocus")
            Me.ListaAtributosHtml.Add("shape")
            Me.ListaAtributosHtml.Add("sizes")
            Me.ListaAtributosHtml.Add("slot")
            Me.ListaAtributosHtml.Add("span")
            Me.ListaAtributosHtml.Add("spellcheck")
            Me.ListaAtributosHtml.Add("src")
            Me.ListaAtributosHtml.Add("srcdoc")
            Me.ListaAtributosHtml.Add("srclang")
            Me.ListaAtributosHtml.Add("srcset")
            Me.ListaAtributosHtml.Add("start")
            Me.ListaAtributosHtml.Add("step")
            Me.ListaAtributosHtml.Add("style")
            Me.ListaAtributosHtml.Add("tabindex")
            Me.ListaAtributosHtml.Add("target")
            Me.ListaAtributosHtml.Add("title")
            Me.ListaAtributosHtml.Add("translate")
            Me.ListaAtributosHtml.Add("type")
            Me.ListaAtributosHtml.Add("usemap")
            Me.ListaAtributosHtml.Add("value")
            Me.ListaAtributosHtml.Add("width")
            ' Order has no effect here either. A new attribute can go anywhere, because the lookup
            ' compares against every entry until one is equal.
            Me.ListaAtributosHtml.Add("wrap")

        End Sub

        ''' <summary>
        ''' Event handler names looked up by EsUnventoHtml5. This list is independent of the other
        ''' two, so a word may be both an event and something else only if it is added to both.
        ''' </summary>
        Private ListaEventosHtml As List(Of String)
        ''' <summary>
        ''' Event names are compared as given, without bracket stripping or trimming.
        ''' </summary>
        Private Sub CargaColeccionListaEventosHtml()

            ' Entries are not in strict alphabetical order ("onauxclick" comes before
            ' "onafterprint"). This is harmless, since the scan compares all entries and stops
            ' only on an equal one.
            Me.ListaEventosHtml.Add("onauxclick")
            Me.ListaEventosHtml.Add("onafterprint")
            Me.ListaEventosHtml.Add("onbeforematch")
            Me.ListaEventosHtml.Add("onbeforeprint")
            Me.ListaEventosHtml.Add("onbeforeunload")
            Me.ListaEventosHtml.Add("onbeforetoggle")
            Me.ListaEventosHtml.Add("onblur")
            Me.ListaEventosHtml.Add("oncancel")
            Me.ListaEventosHtml.Add("oncanplay")
            Me.ListaEventosHtml.Add("oncanplaythrough")
            Me.ListaEventosHtml.Add("onchange")
            Me.ListaEventosHtml.Add("onclick")
            Me.ListaEventosHtml.Add("onclose")
            Me.ListaEventosHtml.Add("oncontextlost")
            Me.ListaEventosHtml.Add("oncontextmenu")
            Me.ListaEventosHtml.Add("oncontextrestored")
            Me.ListaEventosHtml.Add("oncopy")
            Me.ListaEventosHtml.Add("oncuechange")
            Me.ListaEventosHtml.Add("oncut")
            Me.ListaEventosHtml.Add("ondblclick")
            Me.ListaEventosHtml.Add("ondrag")
            Me.ListaEventosHtml.Add("ondragend")
            Me.ListaEventosHtml.Add("ondragenter")
            Me.ListaEventosHtml.Add("ondragleave")
            Me.ListaEventosHtml.Add("ondragover")
            Me.ListaEventosHtml.Add("ondragstart")
            Me.ListaEventosHtml.Add("ondrop")
            Me.ListaEventosHtml.Add("ondurationchange")
            Me.ListaEventosHtml.Add("onemptied")
            Me.ListaEventosHtml.Add("onended")
            Me.ListaEventosHtml.Add("onerror")
            Me.ListaEventosHtml.Add("onfocus")
            Me.ListaEventosHtml.Add("onformdata")
            Me.ListaEventosHtml.Add("onhashchange")
            Me.ListaEventosHtml.Add("oninput")
            Me.ListaEventosHtml.Add("oninvalid")
            Me.ListaEventosHtml.Add("onkeydown")
            Me.ListaEventosHtml.Add("onkeypress")
            Me.ListaEventosHtml.Add("onkeyup")
            Me.ListaEventosHtml.Add("onlanguagechange")
            Me.ListaEventosHtml.Add("onload")
            Me.ListaEventosHtml.Add("onloadeddata")
            Me.ListaEventosHtml.Add("onloadedmetadata")
            Me.ListaEventosHtml.Add("onloadstart")
            Me.ListaEventosHtml.Add("onmessage")
            Me.ListaEventosHtml.Add("onmessageerror")
            Me.ListaEventosHtml.Add("onmousedown")
            Me.ListaEventosHtml.Add("onmouseenter")
            Me.ListaEventosHtml.Add("onmouseleave")
            Me.ListaEventosHtml.Add("onmousemove")
            Me.ListaEventosHtml.Add("onmouseout")
            Me.ListaEventosHtml.Add("onmouseover")
            Me.ListaEventosHtml.Add("onmouseup")
            Me.ListaEventosHtml.Add("onoffline")
            Me.ListaEventosHtml.Add("ononline")
            Me.ListaEventosHtml.Add("onpagehide")
            Me.ListaEventosHtml.Add("onpageshow")
            Me.ListaEventosHtml.Add("onpaste")
            Me.ListaEventosHtml.Add("onpause")
            Me.ListaEventosHtml.Add("onplay")
            Me.ListaEventosHtml.Add("onplaying")
            Me.ListaEventosHtml.Add("onpopstate")
            Me.ListaEventosHtml.Add("onprogress")
            Me.ListaEventosHtml.Add("onratechange")
            Me.ListaEventosHtml.Add("onreset")
            Me.ListaEventosHtml.Add("onresize")
            Me.ListaEventosHtml.Add("onrejectionhandled")
            Me.ListaEventosHtml.Add("onscroll")
            Me.ListaEventosHtml.Add("onscrollend")
            Me.ListaEventosHtml.Add("onsecuritypolicyviolation")
            Me.ListaEventosHtml.Add("onseeked")
            Me.ListaEventosHtml.Add("onseeking")
            Me.ListaEventosHtml.Add("onselect")
            Me.ListaEventosHtml.Add("onslotchange")
            Me.ListaEventosHtml.Add("onstalled")
            Me.ListaEventosHtml.Add("onstorage")
            Me.ListaEventosHtml.Add("onsubmit")
            Me.ListaEventosHtml.Add("onsuspend")
            Me.ListaEventosHtml.Add("ontimeupdate")
            Me.ListaEventosHtml.Add("ontoggle")
            Me.ListaEventosHtml.Add("onunhandledrejection")
            Me.ListaEventosHtml.Add("onunload")
            Me.ListaEventosHtml.Add("onvolumechange")
            Me.ListaEventosHtml.Add("onwaiting")
            ' Adding an event only needs a new Add line in this method, because the list is loaded
            ' once by the constructor. Instances created earlier keep their old contents.
            Me.ListaEventosHtml.Add("onwheel")
        End Sub

        ''' <summary>
        ''' All three lists must exist before the loaders run, since each loader adds to its list
        ''' directly.
        ''' </summary>
        Public Sub New()
            ' Each instance gets its own three lists, so instances share no word data and no
            ' bracket flag with one another.
            Me.ListaEtiquetasHtml = New List(Of String)
            Me.ListaAtributosHtml = New List(Of String)
            Me.ListaEventosHtml = New List(Of String)

            ' Each loader writes only to its own list, so the three calls may run in any order.
            ' They must all come after the three assignments above.
            Me.CargaColeccionListaEtiquetasHtml()
            Me.CargaColeccionAtributosHtml()
            Me.CargaColeccionListaEventosHtml()
        End Sub
        ''' <summary>
        ''' Returns the same fully loaded object as New. Each call gives an independent instance,
        ''' which the caller is expected to Dispose when finished.
        ''' </summary>
        Public Shared Function CreateNew() As PalabrasReservadasHtml5
            Dim miInstancia As PalabrasReservadasHtml5 = Nothing

            miInstancia = New PalabrasReservadasHtml5

            Return miInstancia
        End Function

        ''' <summary>
        ''' Set by each QuitarAngulitos call and read by EsUnAtributoHtml5 right after it. Because
        ''' the flag lives on the instance, another call on the same instance in between would
        ''' overwrite it.
        ''' </summary>
        Private campoHeQuitadoAngulitos As Boolean = False
        ''' <summary>
        ''' Removes one opening "&amp;#60;" or "&lt;" and one closing "&amp;#62;" or "&gt;", each
        ''' with an adjoining slash, then trims. "&lt;br/&gt;" and "&lt;br /&gt;" both give "br",
        ''' and "&amp;#60;/div&amp;#62;" gives "div". Text with no brackets is only trimmed and
        ''' leaves the flag False.
        ''' </summary>
        Private Function QuitarAngulitos(ByVal paramTexto As String) As String

            ' Reset first so the result of a previous call never carries into this one.
            Me.campoHeQuitadoAngulitos = False
            ' quito angulitos
            If paramTexto.StartsWith("&#60;") = True Then
                ' Five is the length of "&#60;". For "&#60;/p&#62;" this leaves "/p&#62;", the
                ' next line drops the slash, and the closing check below reduces it to "p".
                paramTexto = paramTexto.Remove(0, 5)
                Me.campoHeQuitadoAngulitos = True
                ' Only one slash is removed, so "<//p>" becomes "/p", which matches no entry.
                If paramTexto.StartsWith("/") = True Then paramTexto = paramTexto.Remove(0, 1)
            End If
            ' This runs even after the entity check has stripped something, so text opening with
            ' both forms loses both. "&#60;<b>" becomes "<b>", then "b>", and finally "b".
            If paramTexto.StartsWith("<") = True Then
                paramTexto = paramTexto.Remove(0, 1)
                Me.campoHeQuitadoAngulitos = True
                If paramTexto.StartsWith("/") = True Then paramTexto = paramTexto.Remove(0, 1)
            End If
            ' EndsWith guarantees at least five characters, so Length - 5 is never negative.
            ' "&#60;hr /&#62;" reaches here as "hr /&#62;" and becomes "hr /".
            If paramTexto.EndsWith("&#62;") = True Then
                paramTexto = paramTexto.Remove(paramTexto.Length - 5, 5)
                Me.campoHeQuitadoAngulitos = True
                ' Dropping the slash before the blank works because Trim runs last. "hr /" loses
                ' the slash to give "hr ", and Trim then gives "hr".
                If paramTexto.EndsWith("/") = True Then paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
            End If
            ' Only one closing bracket is removed. "<p>>" becomes "p>", which matches no tag, and
            ' the flag is still True.
            If paramTexto.EndsWith(">") = True Then
                paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
                Me.campoHeQuitadoAngulitos = True
                If paramTexto.EndsWith("/") = True Then paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
            End If
            ' Trim comes last, so blanks outside a bracket keep it from being removed: " <p>"
            ' becomes "<p".
            paramTexto = paramTexto.Trim
            ' The returned text has no brackets at its ends only when each bracket form appeared
            ' at most once and touched the text directly.
            Return paramTexto
        End Function
        ''' <summary>
        ''' True when the text, once brackets are stripped, equals a tag name ignoring case.
        ''' paramTexto must not be Nothing and the instance must not be disposed, or this throws
        ''' NullReferenceException.
        ''' </summary>
        Protected Friend Function EsUnaEtiquetaHtml5(ByVal paramTexto As String) As Boolean
            ' This stays False unless the scan finds an equal entry, so an empty list after
            ' loading would make every answer False.
            Dim ReturnValue As Boolean = False

            ' The bracket flag set here is ignored by this method. Because of that, "div",
            ' "<div>", "</div>" and "&#60;div&#62;" are all True.
            paramTexto = Me.QuitarAngulitos(paramTexto)

            ' The input is upper-cased once, but each entry is upper-cased on every comparison.
            ' Both sides use the same ToUpper call, so letter case on either side is ignored.
            Dim textoUpper As String = paramTexto.ToUpper
            ' A linear scan that ends at the first equal entry through Exit For. Its cost grows
            ' with the list length.
            For Each item As String In Me.ListaEtiquetasHtml
                If String.Equals(item.ToUpper, textoUpper) = True Then
                    ReturnValue = True
                    Exit For
                End If
            Next
            ' True means a tag name. The caller decides what to do when EsUnAtributoHtml5 is also
            ' True for the same word.
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Only bare words count as attributes. If any bracket was removed the result is False, so
        ''' "title" is True but "&lt;title&gt;" is False. Blanks around a bare word are still
        ''' trimmed away.
        ''' </summary>
        Protected Friend Function EsUnAtributoHtml5(ByVal paramTexto As String) As Boolean
            ' Remains False whenever brackets were stripped, so the scan below is skipped entirely
            ' for bracketed text.
            Dim ReturnValue As Boolean = False
            Dim textoUpper As String

            paramTexto = Me.QuitarAngulitos(paramTexto)
            ' Must be read straight after QuitarAngulitos on this instance, before any other call
            ' can reset it.
            If Me.campoHeQuitadoAngulitos = False Then
                ' Reached only with a bare word that has already been trimmed. " href " becomes
                ' "href", which matches, while "href=" keeps its equals sign and is False.
                textoUpper = paramTexto.ToUpper
                ' Same linear scan as for tags, but over the attribute list, ending at the first
                ' entry equal to the input ignoring case.
                For Each item As String In Me.ListaAtributosHtml
                    If String.Equals(item.ToUpper, textoUpper) = True Then
                        ReturnValue = True
                        Exit For
                    End If
                Next
            End If

            ' The words that are in both lists, such as "title", make this True and
            ' EsUnaEtiquetaHtml5 True for the same bare word.
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Exact match ignoring case, with no stripping or trimming: "onClick" is True, while "
        ''' onclick" and "onclick=" are False. paramTexto must not be Nothing.
        ''' </summary>
        Protected Friend Function EsUnventoHtml5(ByVal paramTexto As String) As Boolean
            ' Without a match this stays False, so an unknown "on" word is not treated as an
            ' event.
            Dim ReturnValue As Boolean = False

            ' QuitarAngulitos is not called here, so the bracket flag is left untouched. Calling
            ' this between QuitarAngulitos and the flag read in EsUnAtributoHtml5 does not disturb
            ' it.
            Dim textoUpper As String = paramTexto.ToUpper
            ' Scans event names only. A word such as "onclick" gives False from the other two
            ' lookups unless it is also added to those lists.
            For Each item As String In Me.ListaEventosHtml
                If String.Equals(item.ToUpper, textoUpper) = True Then
                    ReturnValue = True
                    Exit For
                End If
            Next
            Return ReturnValue
        End Function

#Region "Fin Implements IDisposable"

        ''' <summary>
        ''' True after Dispose() or Dispose(True). Dispose(False) leaves it False, because that path
        ''' changes nothing.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Starts False. Once set to True it is never reset, so an instance cannot be reused after
        ''' disposal.
        ''' </summary>
        Private campoDisposedValue As Boolean
        ''' <summary>
        ''' Only the managed lists are released, and only when called with True. Once disposed, any
        ''' lookup that reaches its list throws NullReferenceException because the list is Nothing.
        ''' IsDisposed lets callers check first.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Guard that makes disposal happen once. A second Dispose call falls through without
            ' touching the already released lists.
            If Not Me.campoDisposedValue Then
                ' When the argument is False nothing is released and the flag stays unset, so a
                ' later Dispose(True) still cleans up.
                If paramQuienMeLLama Then
                    ' Set before releasing, so a repeated Dispose does nothing.
                    Me.campoDisposedValue = True
                    ' Each list is emptied and then dropped. The Nothing checks mean a list that
                    ' was never assigned cannot make disposal fail.
                    If Me.ListaEtiquetasHtml IsNot Nothing Then
                        Me.ListaEtiquetasHtml.Clear()
                        Me.ListaEtiquetasHtml = Nothing
                    End If
                    If Me.ListaAtributosHtml IsNot Nothing Then
                        Me.ListaAtributosHtml.Clear()
                        Me.ListaAtributosHtml = Nothing
                    End If
                    If Me.ListaEventosHtml IsNot Nothing Then
                        Me.ListaEventosHtml.Clear()
                        Me.ListaEventosHtml = Nothing
                    End If
                Else
                    '  free your own state (unmanaged objects).
                End If
            End If
        End Sub

        ''' <summary>
        ''' Public entry point, and the route that Using blocks take. It always passes True, so the
        ''' managed lists are always released here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put the cleanup code in the dispose method above.
            Me.Dispose(True)
            ' Tells the runtime not to run a finalizer for this object, since Dispose(True) has
            ' already done the release work.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
