' Classifies one token of source text into a TipoPalabrasE category. Execute and AnalizaPalabra
' run a fixed-precedence cascade: null or empty input is rejected, then single-character
' punctuation, quoted text, VB keywords, HTML5 attributes, tags and events, and JavaScript tags
' are tried in turn, with TextoNormal as the fallback. Each stage runs only while the type is
' still None, so the first match wins. The three reserved-word lookups belong to the instance and
' are reused across calls, while UnaPalabraAnalizada keeps only the latest result.
Imports Dll_ColorearCodigo2022.LayerAccesoDatos
Imports Dll_ColorearCodigo2022.LayerModelo.VbNet

Public Class AnalizaUnaPalabraCqs
    Implements IDisposable

    ''' <summary>
    ''' Nothing until Execute or AnalizaPalabra runs, then replaced by the newest classification on
    ''' every call.
    ''' </summary>
    Friend ReadOnly Property UnaPalabraAnalizada As UnaPalabraInfoVb
    Private ReadOnly objPalabrasReservadasVB As PalabrasReservadasVB = New PalabrasReservadasVB()
    Private ReadOnly objPalabrasReservadasHtml5 As PalabrasReservadasHtml5 = New PalabrasReservadasHtml5()
    Private ReadOnly objPalabrasReservadasJavaScript As PalabrasReservadasJavaScript = New PalabrasReservadasJavaScript()

    Sub New()
        objPalabrasReservadasVB = New PalabrasReservadasVB
        objPalabrasReservadasHtml5 = New PalabrasReservadasHtml5
        objPalabrasReservadasJavaScript = New PalabrasReservadasJavaScript()
    End Sub
    Public Shared Function CreateNew() As AnalizaUnaPalabraCqs
        Return New AnalizaUnaPalabraCqs()
    End Function

    ''' <summary>
    ''' AnalizaPalabra already sets this property itself, so this assignment stores the same object
    ''' it just returned.
    ''' </summary>
    Public Sub Execute(paramUnaPalabraString As String)
        Me._UnaPalabraAnalizada = AnalizaPalabra(paramUnaPalabraString)
    End Sub

    Friend Function AnalizaPalabra(ByVal paramUnaPalabraString As String) As UnaPalabraInfoVb

        ' The type starts as None, and every later stage checks for None, which is what makes
        ' earlier stages win over later ones.
        Dim unaPalabraNueva As UnaPalabraInfoVb = New UnaPalabraInfoVb With {
          .Palabra = paramUnaPalabraString,
          .TipoPalabrasEnum = TipoPalabrasE.None
        }

        If paramUnaPalabraString Is Nothing Then
            Throw New ArgumentNullException("La palabra a analizar es NULL. (Regla de negocio)")
        End If

        If paramUnaPalabraString.Length = 0 Then
            Throw New ArgumentException("La palabra a analizar  es [Empty ], (Regla de negocio)")
        End If

        ' These single-character checks are mutually exclusive, so at most one applies; any other
        ' character, such as ";", stays None and continues to the later stages.
        If paramUnaPalabraString.Length = 1 Then
            If paramUnaPalabraString = Constantes.COMILLAS_DOBLES Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.UnaComillaDoble
            End If
            If paramUnaPalabraString = Constantes.UN_ESPACIO Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.UnEspacio
            End If
            If paramUnaPalabraString = "(" OrElse paramUnaPalabraString = "[" Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.ParentesisApertura
            End If
            If paramUnaPalabraString = ")" OrElse paramUnaPalabraString = "]" Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.ParentesisCierre
            End If
            If paramUnaPalabraString = "." Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.UnPunto
            End If
            If paramUnaPalabraString = "," Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.UnaComa
            End If
        End If

        If unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.None Then
            ' A lone quote was already typed as UnaComillaDoble above, so only longer words get
            ' here. For example, "hola" wrapped in quotes starts and ends with a quote and becomes
            ' TextoEntreComillas. A bare pair of quotes also matches.
            If paramUnaPalabraString.StartsWith(Constantes.COMILLAS_DOBLES) AndAlso paramUnaPalabraString.EndsWith(Constantes.COMILLAS_DOBLES) Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.TextoEntreComillas
            End If
        End If

        If unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.None Then
            ' A VB keyword is first marked PalabraClave and then refined. The control-instruction
            ' test runs first, so a word on both the control and operator lists ends as
            ' PalabraClaveDeControl.
            If objPalabrasReservadasVB.EsUnaPalabraClaveVb(paramUnaPalabraString) Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.PalabraClave
                If objPalabrasReservadasVB.EsUnaInstruccionDeControl(paramUnaPalabraString) Then
                    unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.PalabraClaveDeControl
                Else
                    If objPalabrasReservadasVB.EsUnOperador(paramUnaPalabraString) Then
                        unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.PalabraClaveOperador
                    End If
                End If

            End If
        End If


        If unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.None Then
            ' The order is attribute, then tag, then event, so a word found in more than one HTML5
            ' list takes the earliest category.
            If objPalabrasReservadasHtml5.EsUnAtributoHtml5(paramUnaPalabraString) Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.Html5Atributo
            Else
                If objPalabrasReservadasHtml5.EsUnaEtiquetaHtml5(paramUnaPalabraString) Then
                    unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.Html5Etiqueta
                Else
                    If objPalabrasReservadasHtml5.EsUnventoHtml5(paramUnaPalabraString) Then
                        unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.Html5Evento
                    End If
                End If
            End If
        End If

        If unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.None Then
            If objPalabrasReservadasJavaScript.EsUnaEtiquetasJavaScript(paramUnaPalabraString) Then
                unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.JavastriptEtiqueta
            End If
        End If

        ' Because null and empty input throw, every word that reaches here leaves with a type
        ' other than None.
        If unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.None Then
            unaPalabraNueva.TipoPalabrasEnum = TipoPalabrasE.TextoNormal
        End If

        Me._UnaPalabraAnalizada = unaPalabraNueva
        Return unaPalabraNueva

    End Function

#Region "IDisposable Support"   ' Física	COMPLETA

    ''' <summary>
    ''' Becomes True only after Dispose(True) has run.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean ' Para buscar llamadas redundantes
    ' IDisposable
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)   'paramQuienMeLLama_True: Llamada por Main.  paramQuienMeLLama_False Llamada por la run time.
        ' Nothing is released here; the managed path only sets the flag, a repeated call does
        ' nothing, and a call with False leaves the flag unset.
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True
            Else
            End If
        End If
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza anterior en Dispose (bDisposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region


End Class
