' Tells whether a piece of text is one of a fixed list of JavaScript reserved words. The
' constructor fills the list once, and the check compares text against it without regard to case.
' Before comparing, the check strips one surrounding tag bracket from each end, in literal or
' HTML-encoded form, plus an adjacent slash. Dispose clears and releases the list, so the check
' must not be called afterwards.
Namespace LayerAccesoDatos
    Friend Class PalabrasReservadasJavaScript
        Implements IDisposable

        ''' <summary>
        ''' Filled only by the constructor and set to Nothing by Dispose; the check walks it in
        ''' order and stops at the first match.
        ''' </summary>
        Private ListaEtiquetasJavaScript As List(Of String)
        ''' <summary>
        ''' Adds each word once; duplicates would not change results, since matching stops at the
        ''' first hit.
        ''' </summary>
        Private Sub CargaColeccionListaEtiquetasJavaScript()
            Me.ListaEtiquetasJavaScript.Add("abstract")
            Me.ListaEtiquetasJavaScript.Add("await")
            Me.ListaEtiquetasJavaScript.Add("boolean")
            Me.ListaEtiquetasJavaScript.Add("break")
            Me.ListaEtiquetasJavaScript.Add("byte")
            Me.ListaEtiquetasJavaScript.Add("case")
            Me.ListaEtiquetasJavaScript.Add("catch")
            Me.ListaEtiquetasJavaScript.Add("char")
            Me.ListaEtiquetasJavaScript.Add("class")
            Me.ListaEtiquetasJavaScript.Add("const")
            Me.ListaEtiquetasJavaScript.Add("continue")
            Me.ListaEtiquetasJavaScript.Add("debugger")
            Me.ListaEtiquetasJavaScript.Add("default")
            Me.ListaEtiquetasJavaScript.Add("delete")
            Me.ListaEtiquetasJavaScript.Add("do")
            Me.ListaEtiquetasJavaScript.Add("double")
            Me.ListaEtiquetasJavaScript.Add("else")
            Me.ListaEtiquetasJavaScript.Add("enum")
            Me.ListaEtiquetasJavaScript.Add("eval")
            Me.ListaEtiquetasJavaScript.Add("export")
            Me.ListaEtiquetasJavaScript.Add("extends")
            Me.ListaEtiquetasJavaScript.Add("false")
            Me.ListaEtiquetasJavaScript.Add("final")
            Me.ListaEtiquetasJavaScript.Add("finally")
            Me.ListaEtiquetasJavaScript.Add("float")
            Me.ListaEtiquetasJavaScript.Add("for")
            Me.ListaEtiquetasJavaScript.Add("function")
            Me.ListaEtiquetasJavaScript.Add("goto")
            Me.ListaEtiquetasJavaScript.Add("if")
            Me.ListaEtiquetasJavaScript.Add("import")
            Me.ListaEtiquetasJavaScript.Add("in")
            Me.ListaEtiquetasJavaScript.Add("instanceof")
            Me.ListaEtiquetasJavaScript.Add("int")
            Me.ListaEtiquetasJavaScript.Add("interface")
            Me.ListaEtiquetasJavaScript.Add("let")
            Me.ListaEtiquetasJavaScript.Add("long")
            Me.ListaEtiquetasJavaScript.Add("native")
            Me.ListaEtiquetasJavaScript.Add("new")
            Me.ListaEtiquetasJavaScript.Add("null")
            Me.ListaEtiquetasJavaScript.Add("package")
            Me.ListaEtiquetasJavaScript.Add("private")
            Me.ListaEtiquetasJavaScript.Add("protected")
            Me.ListaEtiquetasJavaScript.Add("public")
            Me.ListaEtiquetasJavaScript.Add("return")
            Me.ListaEtiquetasJavaScript.Add("short")
            Me.ListaEtiquetasJavaScript.Add("static")
            Me.ListaEtiquetasJavaScript.Add("super")
            Me.ListaEtiquetasJavaScript.Add("switch")
            Me.ListaEtiquetasJavaScript.Add("synchronized")
            Me.ListaEtiquetasJavaScript.Add("this")
            Me.ListaEtiquetasJavaScript.Add("throw")
            Me.ListaEtiquetasJavaScript.Add("throws")
            Me.ListaEtiquetasJavaScript.Add("transient")
            Me.ListaEtiquetasJavaScript.Add("true")
            Me.ListaEtiquetasJavaScript.Add("try")
            ' Stored with a capital O, but both sides are upper-cased before comparing, so
            ' "typeof" still matches.
            Me.ListaEtiquetasJavaScript.Add("typeOf")
            Me.ListaEtiquetasJavaScript.Add("var")
            Me.ListaEtiquetasJavaScript.Add("void")
            Me.ListaEtiquetasJavaScript.Add("volatile")
            Me.ListaEtiquetasJavaScript.Add("while")
            Me.ListaEtiquetasJavaScript.Add("with")
            Me.ListaEtiquetasJavaScript.Add("yield")
        End Sub
        ''' <summary>
        ''' Loads the word list immediately, so a new instance is ready to query.
        ''' </summary>
        Public Sub New()
            Me.ListaEtiquetasJavaScript = New List(Of String)

            Me.CargaColeccionListaEtiquetasJavaScript()

        End Sub
        ''' <summary>
        ''' Gives the same result as calling New directly.
        ''' </summary>
        Public Shared Function CreateNew() As PalabrasReservadasJavaScript
            Dim miInstancia As PalabrasReservadasJavaScript = Nothing

            miInstancia = New PalabrasReservadasJavaScript

            Return miInstancia
        End Function

        ''' <summary>
        ''' paramTexto must not be Nothing, because StartsWith would throw. The instance must not be
        ''' disposed, because the loop would then run over a Nothing list.
        ''' </summary>
        Protected Friend Function EsUnaEtiquetasJavaScript(ByVal paramTexto As String) As Boolean
            Dim ReturnValue As Boolean = False

            ' quito angulitos
            If paramTexto.StartsWith("&#60;") = True Then
                ' The encoded opening bracket is five characters; one following slash is also
                ' dropped, so "&#60;/if" becomes "if".
                paramTexto = paramTexto.Remove(0, 5)
                If paramTexto.StartsWith("/") = True Then paramTexto = paramTexto.Remove(0, 1)
            End If
            ' Each strip runs at most once and independently of the others, so "&#60;<if" loses
            ' both prefixes, but "<<if" keeps one bracket.
            If paramTexto.StartsWith("<") = True Then
                paramTexto = paramTexto.Remove(0, 1)
                If paramTexto.StartsWith("/") = True Then paramTexto = paramTexto.Remove(0, 1)
            End If
            If paramTexto.EndsWith("&#62;") = True Then
                paramTexto = paramTexto.Remove(paramTexto.Length - 5, 5)
                If paramTexto.EndsWith("/") = True Then paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
            End If
            ' Example: "<br/>" loses "<" to give "br/>", then ">" to give "br/", then "/" to give
            ' "br", which is not in the list.
            If paramTexto.EndsWith(">") = True Then
                paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
                If paramTexto.EndsWith("/") = True Then paramTexto = paramTexto.Remove(paramTexto.Length - 1, 1)
            End If
            ' Trimming comes after stripping, so leading spaces block it. " <if>" loses only ">"
            ' and trims to "<if", which does not match.
            paramTexto = paramTexto.Trim

            ' Example: "&#60;/await&#62;" reduces to "await", upper-cases to "AWAIT" and matches
            ' the stored "await".
            Dim textoUpper As String = paramTexto.ToUpper
            For Each item As String In Me.ListaEtiquetasJavaScript
                If String.Equals(item.ToUpper, textoUpper) = True Then
                    ReturnValue = True
                    Exit For
                End If
            Next
            ' False when no word matches, including text that is empty after stripping.
            Return ReturnValue
        End Function

#Region "Fin Implements IDisposable"

        ''' <summary>
        ''' Becomes True only after Dispose() has run.
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean
        ''' <summary>
        ''' Only a call with True releases the list; with False nothing happens. Once the flag is
        ''' set, any further call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    Me.campoDisposedValue = True
                    If Me.ListaEtiquetasJavaScript IsNot Nothing Then
                        Me.ListaEtiquetasJavaScript.Clear()
                        Me.ListaEtiquetasJavaScript = Nothing
                    End If
                Else
                    '  free your own state (unmanaged objects).
                End If
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put the cleanup code in the dispose method above.
            Me.Dispose(True)
            ' Tells the garbage collector to skip finalization, since cleanup has already run.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
