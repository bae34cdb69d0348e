' Holds the result of locating one tag in a text: the text before it, the opening tag with and
' without its angle brackets, the bracket positions, the text after it, and the original text.
' Property setters are protected, so only this class and derived classes fill the parts. Outside
' code gets instances through Create or CreateNew and reads the parts back. ToString rejoins the
' three texts, LengthCalculada sums their lengths, and ToInforme prints both next to the original
' for checking. Reset returns the parts to their unset values, which IsEmpty tests for.
Imports System.IO

Namespace LayerModelo.Xhtml.Etiquetas

  Public Class Una_00LocalizarUnaEtiqueta_VO
    Implements IDisposable


#Region " ------- Declaraciones  ------   "

    ''' <summary>
    ''' The unset state for the parts is an empty string for each text and -1 for the two positions
    ''' below; Reset and IsEmpty rely on these same values.
    ''' </summary>
    Protected campoTextoAntesEtiquetaApertura As String = String.Empty
    Protected campoEtiquetaAperturaPosicionAngulito_Inicio As Integer = -1
    Protected campoEtiquetaAperturaPosicionAngulito_Cierre As Integer = -1
    Protected campoTextoEtiquetaAperturaConAngulitos As String = String.Empty
    Protected campoTextoEtiquetaAperturaSinAngulitos As String = String.Empty
    Protected campoTextoDespuesEtiquetaCierre As String = String.Empty

#End Region ' ---------------------------------------------------------------------------------------- REgion declaraciones ----

#Region " -------------- Propiedads  ------------------------   "

#Region "Los 3 Textos"

    ''' <summary>
    ''' Texto_1, Texto_2 and Texto_3 are the pieces that ToString and LengthCalculada join; the
    ''' positions and the bracketless tag are reported but are not part of that join.
    ''' </summary>
    Public Property Texto_1_AntesDeLaEtiqueta As String
      Get
        Return campoTextoAntesEtiquetaApertura
      End Get
      Protected Set(value As String)
        campoTextoAntesEtiquetaApertura = value
      End Set
    End Property

    Public Property Etiqueta_PosicionAngulito_Inicio As Integer
      Protected Set(value As Integer)
        campoEtiquetaAperturaPosicionAngulito_Inicio = value
      End Set
      Get
        Return campoEtiquetaAperturaPosicionAngulito_Inicio
      End Get
    End Property

    Public Property Etiqueta_PosicionAngulito_Cierre As Integer
      Protected Set(value As Integer)
        campoEtiquetaAperturaPosicionAngulito_Cierre = value
      End Set
      Get
        Return campoEtiquetaAperturaPosicionAngulito_Cierre
      End Get
    End Property

    Public Property Texto_2_EtiquetaConAngulitos As String
      Get
        Return campoTextoEtiquetaAperturaConAngulitos
      End Get
      Protected Set(value As String)
        campoTextoEtiquetaAperturaConAngulitos = value
      End Set
    End Property

    Public Property Etiqueta_TextoEtiquetaSinAngulitos As String
      Get
        Return campoTextoEtiquetaAperturaSinAngulitos
      End Get
      Protected Set(value As String)
        campoTextoEtiquetaAperturaSinAngulitos = value
      End Set
    End Property

    Public Property Texto_3_DespuesDeLaEtiqueta As String
      Get
        Return campoTextoDespuesEtiquetaCierre
      End Get
      Protected Set(value As String)
        campoTextoDespuesEtiquetaCierre = value
      End Set
    End Property

#End Region ' -------------   Los 3 Textos  ----------------------------------------

    ''' <summary>
    ''' Set by the constructor and by CopiarValores; Reset does not clear it, so an instance keeps
    ''' its source text across resets.
    ''' </summary>
    Property TextoOriginal As String
    Property TextoOriginal1 As String


#End Region ' ------------------------------------------------------ Region propiedades ----------

#Region "---------- Constructosres  ----------------"

    ''' <summary>
    ''' Campture por todo: con texto, o nada 
    ''' El único método que realmente crea instancias, usado por todos los demás
    ''' </summary>
    Protected Sub New(paramUnTexto As String)

      'Yo mismo
      Me.TextoOriginal = paramUnTexto

    End Sub


    ''' <summary>
    ''' Copy constructor: takes TextoOriginal and the six part fields from another instance through
    ''' CopiarValores.
    ''' </summary>
    Protected Sub New(paramUnObjetoLocalizaUnaEtiquetas As Una_00LocalizarUnaEtiqueta_VO)

      CopiarValores(paramUnObjetoLocalizaUnaEtiquetas)

    End Sub

    ''' <summary>
    ''' Public so an existing instance can be overwritten in place; it can read the protected fields
    ''' of the other instance because both are of this class. The strings are shared references,
    ''' which is harmless because String is immutable.
    ''' </summary>
    Public Sub CopiarValores(paramUnObjetoLocalizaUnaEtiquetas As Una_00LocalizarUnaEtiqueta_VO)

      Me.TextoOriginal = paramUnObjetoLocalizaUnaEtiquetas.TextoOriginal

      campoEtiquetaAperturaPosicionAngulito_Cierre = paramUnObjetoLocalizaUnaEtiquetas.campoEtiquetaAperturaPosicionAngulito_Cierre
      campoEtiquetaAperturaPosicionAngulito_Inicio = paramUnObjetoLocalizaUnaEtiquetas.campoEtiquetaAperturaPosicionAngulito_Inicio
      campoTextoAntesEtiquetaApertura = paramUnObjetoLocalizaUnaEtiquetas.campoTextoAntesEtiquetaApertura
      campoTextoEtiquetaAperturaConAngulitos = paramUnObjetoLocalizaUnaEtiquetas.campoTextoEtiquetaAperturaConAngulitos
      campoTextoEtiquetaAperturaSinAngulitos = paramUnObjetoLocalizaUnaEtiquetas.campoTextoEtiquetaAperturaSinAngulitos
      campoTextoDespuesEtiquetaCierre = paramUnObjetoLocalizaUnaEtiquetas.campoTextoDespuesEtiquetaCierre

    End Sub


#End Region ' ------------------------------------------------------------ Region Constructores --------------------------------

#Region " -------------  Metodos ----------------"

    ''' <summary>
    ''' Same as Create with an empty original text; every part starts unset.
    ''' </summary>
    Public Shared Function CreateNew() As Una_00LocalizarUnaEtiqueta_VO

      Return New Una_00LocalizarUnaEtiqueta_VO(String.Empty)

    End Function

    Public Shared Function Create(paramUnTextoOriginal As String) As Una_00LocalizarUnaEtiqueta_VO

      Return New Una_00LocalizarUnaEtiqueta_VO(paramUnTextoOriginal)

    End Function

    ''' <summary>
    ''' Brings the six part fields back to the same defaults their declarations give, so IsEmpty
    ''' returns True afterwards; TextoOriginal is left as it was.
    ''' </summary>
    Public Sub Reset()

      campoTextoAntesEtiquetaApertura = String.Empty
      campoEtiquetaAperturaPosicionAngulito_Inicio = -1
      campoEtiquetaAperturaPosicionAngulito_Cierre = -1
      campoTextoEtiquetaAperturaConAngulitos = String.Empty
      campoTextoEtiquetaAperturaSinAngulitos = String.Empty
      campoTextoDespuesEtiquetaCierre = String.Empty

    End Sub

    ''' <summary>
    ''' True only when every part is unset. A string counts as unset when it is null, empty or
    ''' whitespace, so a before-text of three spaces with everything else at default still gives
    ''' True. ExisteTexto_1_AntesDeLaEtiqueta uses IsNullOrEmpty and reports that same text as
    ''' present.
    ''' </summary>
    Public Function IsEmpty() As Boolean

      'No es vacío, si existe alguna de las partes, valga una de ellas 
      Dim flagEsVacio As Boolean
      flagEsVacio = String.IsNullOrWhiteSpace(campoTextoAntesEtiquetaApertura) AndAlso
                    campoEtiquetaAperturaPosicionAngulito_Inicio = -1 AndAlso
                    campoEtiquetaAperturaPosicionAngulito_Cierre = -1 AndAlso
                    String.IsNullOrWhiteSpace(campoTextoEtiquetaAperturaConAngulitos) AndAlso
                    String.IsNullOrWhiteSpace(campoTextoEtiquetaAperturaSinAngulitos) AndAlso
                    String.IsNullOrWhiteSpace(campoTextoDespuesEtiquetaCierre)

      If flagEsVacio Then
        Return True
      Else
        Return False
      End If

    End Function

    ''' <summary>
    ''' Sums the lengths of the three joined texts, which matches ToString().Length; for example
    ''' "ab", "&lt;p&gt;" and "cd" give 2 + 3 + 2 = 7. Each of the three strings needs a value,
    ''' since .Length is read on all of them.
    ''' </summary>
    Private Function LengthCalculada() As Integer

      Dim resultado As Integer = 0

      resultado = resultado + Texto_1_AntesDeLaEtiqueta.Length
      resultado = resultado + Texto_2_EtiquetaConAngulitos.Length
      resultado = resultado + Texto_3_DespuesDeLaEtiqueta.Length

      Return resultado

    End Function

  ''' <summary>
  ''' Builds a multi-line diagnostic text. Each missing part is shown as "[Empty]" but counted as 0,
  ''' so the placeholder never adds to lengthAcumulado.
  ''' </summary>
  Public Function ToInforme() As String

    Dim lengthAcumulado As Integer
    Dim lengthTexto_1_AntesEtiquetaApertura As Integer
    Dim InicialEtiquetaApertura_Antes As Integer
    Dim cierreEtiquetaApertura_antes As Integer
    Dim lengthTextoEtiquetaApertura As Integer
    Dim LengthTextoDespuesetiquetapertura As Integer

    Dim textoTexto_1_AntesEtiquetaApertura As String
    Dim textoTextoEtiquetaApertura As String
    Dim textoTextoDespuesetiquetapertura As String

    If ExisteTexto_1_AntesDeLaEtiqueta() Then
      textoTexto_1_AntesEtiquetaApertura = Texto_1_AntesDeLaEtiqueta
      lengthTexto_1_AntesEtiquetaApertura = Texto_1_AntesDeLaEtiqueta.Length
    Else
      textoTexto_1_AntesEtiquetaApertura = "[Empty]"
      lengthTexto_1_AntesEtiquetaApertura = 0
    End If

    ' lengthAcumulado is the running total of the three part lengths, compared with
    ' LengthCalculada at the end of the report.
    lengthAcumulado += lengthTexto_1_AntesEtiquetaApertura

    InicialEtiquetaApertura_Antes = Etiqueta_PosicionAngulito_Inicio
    cierreEtiquetaApertura_antes = Etiqueta_PosicionAngulito_Cierre

    ' Unlike the first part, this one is tested through Length directly, so it needs a non-Nothing
    ' value to reach the "[Empty]" branch.
    If Texto_2_EtiquetaConAngulitos.Length > 0 Then
      textoTextoEtiquetaApertura = Texto_2_EtiquetaConAngulitos
      lengthTextoEtiquetaApertura = Texto_2_EtiquetaConAngulitos.Length
    Else
      textoTextoEtiquetaApertura = "[Empty]"
      lengthTextoEtiquetaApertura = 0
    End If

    lengthAcumulado += lengthTextoEtiquetaApertura

    If Texto_3_DespuesDeLaEtiqueta.Length > 0 Then
      textoTextoDespuesetiquetapertura = Texto_3_DespuesDeLaEtiqueta
      LengthTextoDespuesetiquetapertura = Texto_3_DespuesDeLaEtiqueta.Length
    Else
      textoTextoDespuesetiquetapertura = "[Empty]"
      LengthTextoDespuesetiquetapertura = 0
    End If

    lengthAcumulado += LengthTextoDespuesetiquetapertura


    Using swSalida As New System.IO.StringWriter
      swSalida.WriteLine()

      swSalida.WriteLine("===========  Situación================ ")
      ' GetCurrentMethod().DeclaringType names the class where ToInforme is declared, so this
      ' prints Una_00LocalizarUnaEtiqueta_VO even when the instance is of a derived class.
      swSalida.WriteLine("{0} ", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

      swSalida.WriteLine("===========  Original ================ ")
      ' {0,4} right-aligns the length in four characters, so a length of 12 prints as "[  12]";
      ' TextoOriginal needs a value here.
      swSalida.WriteLine("[{0,4}] - {1}", TextoOriginal.Length, TextoOriginal)

      swSalida.WriteLine("===========  Calculada ================ ")
      ' The joined text shows placeholders, so with no before-text the line starts with "[Empty]"
      ' while the number beside it still counts that part as 0.
      swSalida.WriteLine("[{0,4}] - {1}{2}{3}", LengthCalculada, textoTexto_1_AntesEtiquetaApertura, textoTextoEtiquetaApertura, textoTextoDespuesetiquetapertura)

      swSalida.WriteLine("===========  Calculada Desglose ======= ")
      swSalida.WriteLine("[----] - Texto Antes Etiqueta ")
      swSalida.WriteLine("[{0,4}] - [{1}]", lengthTexto_1_AntesEtiquetaApertura, textoTexto_1_AntesEtiquetaApertura)

      swSalida.WriteLine("[----] - Etiqueta  ")
      swSalida.WriteLine("[    ] - Posición angulitos [{0,4}], [{1,4}] ", InicialEtiquetaApertura_Antes, cierreEtiquetaApertura_antes)

      swSalida.WriteLine("[{0,4}] - Texto Etiqueta Apertura [{1}]", lengthTextoEtiquetaApertura, textoTextoEtiquetaApertura)

      swSalida.WriteLine("[----] - Texto Después Etiqueta ")
      swSalida.WriteLine("[{0,4}] - [{1}]", LengthTextoDespuesetiquetapertura, textoTextoDespuesetiquetapertura)

      swSalida.WriteLine("[----]")

      ' Compares the running total with LengthCalculada; when they differ, the line prints both
      ' along with the original length.
      If LengthCalculada() <> lengthAcumulado Then
        swSalida.WriteLine("[{0,4}] - No cuadran las sumas de los tamaños de las partes " _
                            & "[{0,4}] con el calculado [{1,4}], ni con el total del original [{2,4}]", lengthAcumulado, LengthCalculada, TextoOriginal.Length)
      Else
        swSalida.WriteLine("[{0,4}] - [{1}]", lengthAcumulado, "Sumas correctas")
      End If

      swSalida.WriteLine("'/Eof")
      swSalida.WriteLine()
      swSalida.WriteLine(" -------------------------------------- ")

      swSalida.Flush()
      Return swSalida.ToString()
    End Using

  End Function

    ''' <summary>
    ''' Joins the three parts in order, so "ab", "&lt;p&gt;" and "cd" give "ab&lt;p&gt;cd";
    ''' ToInforme prints the same sum of lengths next to TextoOriginal so the two can be compared.
    ''' </summary>
    Public Overrides Function ToString() As String

      Return Me.Texto_1_AntesDeLaEtiqueta & Me.Texto_2_EtiquetaConAngulitos & Me.Texto_3_DespuesDeLaEtiqueta

    End Function

    Public Function ExisteTexto_1_AntesDeLaEtiqueta() As Boolean
      Return Not (String.IsNullOrEmpty(Me.Texto_1_AntesDeLaEtiqueta))
    End Function

    ''' <summary>
    ''' Whitespace-only tag text counts as absent here, while the before and after checks accept
    ''' whitespace as present.
    ''' </summary>
    Public Function ExisteTexto_2_ExisteLaEtiqueta() As Boolean
      Return Not (String.IsNullOrWhiteSpace(Me.campoTextoEtiquetaAperturaConAngulitos))
    End Function

    Public Function ExisteTexto_3_DespuesDeLaEtiqueta() As Boolean
      Return Not (String.IsNullOrEmpty(Me.campoTextoDespuesEtiquetaCierre))
    End Function

#End Region ' ------------------------------------------------------------------------------- Metodos ------------------------

#Region " ------- Liberar recursos ------------"

    ''' <summary>
    ''' Set on the first managed Dispose and read back through IsDisposed.
    ''' </summary>
    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed() As Boolean
      Get
        Return campoDisposedValue
      End Get
    End Property

    ''' <summary>
    ''' The body runs only once, because later calls see campoDisposedValue already set. The True
    ''' branch also clears the part fields; assigning Nothing to the Integer positions stores 0 in
    ''' them.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

      If Not Me.campoDisposedValue Then
        If paramQuienMeLLama Then
          ' Liberar recursos Administrados

          ' recursos Administrados de la propia instancia, aquí

          campoDisposedValue = True

          'Libere otros estados (objetos administrados).
          LiberarRecursosNoAdministrados()

          campoTextoAntesEtiquetaApertura = Nothing
          campoEtiquetaAperturaPosicionAngulito_Inicio = Nothing
          campoEtiquetaAperturaPosicionAngulito_Cierre = Nothing
          campoTextoEtiquetaAperturaConAngulitos = Nothing
          campoTextoEtiquetaAperturaSinAngulitos = Nothing
          campoTextoDespuesEtiquetaCierre = Nothing

        Else
          'Hay que liberar recursos no Administrado ...
          LiberarRecursosNoAdministrados()
        End If

      End If

    End Sub

    Private Sub LiberarRecursosNoAdministrados()

      'No hay

    End Sub


    ''' <summary>
    ''' Disposes the managed state and tells the garbage collector not to run a finalizer for this
    ''' instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub


#End Region ' ------------------------------------------------------------------------- Region Liberar recursos --------------

  End Class

End Namespace
