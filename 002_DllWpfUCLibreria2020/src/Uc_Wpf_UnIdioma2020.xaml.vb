Imports System.Windows
Imports System.Windows.Controls

Partial Public Class Uc_Wpf_UnIdioma2020
    Inherits UserControl

#Region "declaraciones"
    Public Event ZSelectionChanged As EventHandler(Of EventArgs)

    Protected Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ZSelectionChanged(sender, e)
    End Sub

    ''' <summary>
    ''' This overload uses this control as the sender, unlike the forwarded one.
    ''' </summary>
    Protected Sub OnSelectionChanged()
        RaiseEvent ZSelectionChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Re-raises the inner combo's event with its original sender, so handlers receive the
    ''' combo rather than this control.
    ''' </summary>
    Private Sub ComboBoxUnIdiomaColeccion_ZSelectionChanged(sender As Object, e As EventArgs) Handles ComboBoxUnIdiomaColeccion.ZSelectionChanged
        OnSelectionChanged(sender, e)
    End Sub


    ''' <summary>
    ''' Reads and writes go straight to the inner combo. This control keeps no copy of the
    ''' selection.
    ''' </summary>
    Public Property ZUnIdiomaVO As UnIdiomaVO
        Get
            Return ComboBoxUnIdiomaColeccion.ZUnIdiomaVO
        End Get
        Set(ByVal Value As UnIdiomaVO)
            ComboBoxUnIdiomaColeccion.ZUnIdiomaVO = Value
        End Set
    End Property

    Public Property ZText As String
        Get
            Return ComboBoxUnIdiomaColeccion.ZText()
        End Get

        Set(ByVal value As String)
            ComboBoxUnIdiomaColeccion.ZText = value
        End Set
    End Property


    Public ReadOnly Property ZSelectedItem() As UnIdiomaVO
        Get
            Return ComboBoxUnIdiomaColeccion.ZSelectedItem
        End Get
    End Property

    Friend Sub ZIdiomaPorDefecto()
        ComboBoxUnIdiomaColeccion.ZIdiomaPorDefecto()
    End Sub


#End Region

#Region "constructor"
    Public Sub New()
        MyBase.New()

        ' Llamada necesaria al Diseñador.

        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
#End Region

#Region "Metodos"

    Friend Function ZLocalizaIndiceEspañol() As Integer
        Dim variableRetorno As Integer = ComboBoxUnIdiomaColeccion.ZLocalizaIndiceEspañol()
        Return variableRetorno
    End Function


    Private Sub ButtonValorPorDefecto_Click(sender As Object, e As RoutedEventArgs)

        ComboBoxUnIdiomaColeccion.ZIdiomaPorDefecto()

    End Sub

    Private Sub ButtonCargaCompleta_Click(sender As Object, e As RoutedEventArgs)

        ' The selection is read before reloading so it can be put back afterwards.
        Dim seleccionAntes As UnIdiomaVO = ComboBoxUnIdiomaColeccion.ZUnIdiomaVO

        ComboBoxUnIdiomaColeccion.ZCargaColeccionTodaLa()

        ' Only an exact UnIdiomaVONothing counts as "no selection". In that case the default
        ' language is chosen instead of restoring the placeholder.
        If seleccionAntes.GetType = GetType(UnIdiomaVONothing) Then
            ZIdiomaPorDefecto()
        Else
            ComboBoxUnIdiomaColeccion.ZUnIdiomaVO = seleccionAntes
        End If


    End Sub

    Private Sub ButtonCargaRestringida_Click(sender As Object, e As RoutedEventArgs)

        ' Unlike the other reload buttons, this one does not keep the previous choice and
        ' always falls back to the default language.
        ComboBoxUnIdiomaColeccion.ZCargaColeccionMinima()
        ZIdiomaPorDefecto()
    End Sub

    Private Sub ButtonCargaCodigoDosCaracteres_Click(sender As Object, e As RoutedEventArgs)


        ' Same pattern as the full reload: remember the selection, reload, then restore it or
        ' fall back to the default.
        Dim seleccionAntes As UnIdiomaVO = ComboBoxUnIdiomaColeccion.ZUnIdiomaVO

        ComboBoxUnIdiomaColeccion.ZCargaColeccionCodigoDosCarateres()

        If seleccionAntes.GetType = GetType(UnIdiomaVONothing) Then
            ZIdiomaPorDefecto()
        Else
            ComboBoxUnIdiomaColeccion.ZUnIdiomaVO = seleccionAntes
        End If
    End Sub

    Public Function ZGetElementById(paramCodigo_ISO_3166_ALPHA As String) As UnIdiomaVO

        Return ComboBoxUnIdiomaColeccion.ZGetElementById(paramCodigo_ISO_3166_ALPHA)

    End Function

#End Region

End Class


''' <summary>
''' the codes of the 41 languages,
'''                    the English and French names (as *adopted* by the ISO 639 Joint Advisory
'''                    Committee (JAC), and the appropriate ISO 3166-1 code of the country best
'''                    associated with the language (note that some languages can have more than
'''                    one associated country)
''' </summary>
<Serializable()> _
Public Class UnIdiomaVONothing
    Inherits UnIdiomaVO

    ''' <summary>
    ''' forces use of Factory methods
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        ' Placeholder values used to mean "no language chosen". The buttons detect it by its
        ' exact type, not by these values.
        MyBase.Codigo_ISO_3166_ALPHA_3 = "---"
        MyBase.Codigo_ISO_3166_ALPHA_3_Terminologico = "---"
        MyBase.Codigo_ISO_3166_ALPHA_2 = "--"
        MyBase.Nombre_Ingles = "none"
        MyBase.Nombre_Frances = String.Empty
        MyBase.Nombre_Español = String.Empty

    End Sub

    ''' <summary>
    ''' forces use of Factory methods
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function CreateNew() As UnIdiomaVONothing
        Dim objPaisVo As New UnIdiomaVONothing
        Return objPaisVo
    End Function

    ''' <summary>
    ''' Ignores every argument and always returns a new placeholder.
    ''' </summary>
    Public Overloads Shared Function Create(paramID639_Alfa3Char As String, paramID639_Alfa3Char_Term As String, paramID639_Alfa2Char As String, paramNombreIngles As String, paramNombreFrances As String) As UnIdiomaVO
        Dim objPaisVo As New UnIdiomaVONothing
        Return objPaisVo
    End Function

    ''' <summary>
    ''' needed as string contain multiple fields
    ''' </summary>
    ''' <param name="paramcadenaEntrada"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Parse(paramcadenaEntrada As String) As UnIdiomaVO

        ' Ignores the input string and always returns a new placeholder.
        Dim Variableretorno As UnIdiomaVO = UnIdiomaVONothing.CreateNew()

        Return Variableretorno

    End Function

    Public Overrides Function ToString() As String
        ' The placeholder has no text, unlike the padded layout of UnIdiomaVO.ToString.
        Return String.Empty
    End Function

End Class


''' <summary>
''' the codes of the 41 languages,
'''                    the English and French names (as *adopted* by the ISO 639 Joint Advisory
'''                    Committee (JAC), and the appropriate ISO 3166-1 code of the country best
'''                    associated with the language (note that some languages can have more than
'''                    one associated country)
''' </summary>
<Serializable()> _
Public Class UnIdiomaVO
#Region "declaraciones"
    Implements System.IDisposable
    Implements System.IEquatable(Of UnIdiomaVO)
    ''' <summary>
    ''' Codigo_ISO_3166_ALPHA_2 : alphabetique de deux caractères compris dans l'intervalle [a-z] ou [A-Z] 
    '''                Alphabétisation de 26 lettres de l'alphabet. Chaque symbole alphabétique pesant deux caractères. 
    '''                C'est la première norme alphabétique à être largement utilisée, et survit dans l'ASCII, ISO 8859, Unicode et CLDR
    ''' 	Par exemple, les erreurs de domaine web sont présentées dans des pays à deux lettres (par exemple eu, fr et de)
    ''' </summary>
    Public Property Codigo_ISO_3166_ALPHA_3 As String = String.Empty
    Public Property Codigo_ISO_3166_ALPHA_3_Terminologico As String = String.Empty
    Public Property Codigo_ISO_3166_ALPHA_2 As String = String.Empty
    Public Property Nombre_Ingles As String = String.Empty
    Public Property Nombre_Frances As String = String.Empty
    Public Property Nombre_Español As String = String.Empty
#End Region

#Region "constructores"
    ''' <summary>
    ''' forces use of Factory methods
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' forces use of Factory methods
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function CreateNew() As UnIdiomaVO
        Dim objPaisVo As New UnIdiomaVO
        Return objPaisVo
    End Function

    ''' <summary>
    ''' Nombre_Español keeps its empty default. Equals still compares it, so it must be set
    ''' afterwards if it matters.
    ''' </summary>
    Public Overloads Shared Function Create(paramID639_Alfa3Char As String, paramID639_Alfa3Char_Term As String, paramID639_Alfa2Char As String, paramNombreIngles As String, paramNombreFrances As String) As UnIdiomaVO

        Return New UnIdiomaVO() With {.Codigo_ISO_3166_ALPHA_3 = paramID639_Alfa3Char,
                                     .Codigo_ISO_3166_ALPHA_3_Terminologico = paramID639_Alfa3Char_Term,
                                     .Codigo_ISO_3166_ALPHA_2 = paramID639_Alfa2Char,
                                     .Nombre_Ingles = paramNombreIngles,
                                     .Nombre_Frances = paramNombreFrances}

    End Function

    ''' <summary>
    ''' Nombre_Español is not copied. The copy equals its source only when the source's
    ''' Nombre_Español is empty.
    ''' </summary>
    Public Overloads Shared Function Create(paramUnIdiomaVo As UnIdiomaVO) As UnIdiomaVO

        Return New UnIdiomaVO() With {.Codigo_ISO_3166_ALPHA_3 = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_3,
                                     .Codigo_ISO_3166_ALPHA_3_Terminologico = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_3_Terminologico,
                                     .Codigo_ISO_3166_ALPHA_2 = paramUnIdiomaVo.Codigo_ISO_3166_ALPHA_2,
                                     .Nombre_Ingles = paramUnIdiomaVo.Nombre_Ingles,
                                     .Nombre_Frances = paramUnIdiomaVo.Nombre_Frances}

    End Function

    Public Sub New(paramID639_Alfa3Char As String, paramID639_Alfa3Char_Term As String, paramID639_Alfa2Char As String, paramNombreIngles As String, paramNombreFrances As String)

        Codigo_ISO_3166_ALPHA_3 = paramID639_Alfa3Char

        Codigo_ISO_3166_ALPHA_3_Terminologico = paramID639_Alfa3Char_Term

        Codigo_ISO_3166_ALPHA_2 = paramID639_Alfa2Char

        Nombre_Ingles = paramNombreIngles

        Nombre_Frances = paramNombreFrances

    End Sub
#End Region

#Region "Metodos"

    Public Overrides Function ToString() As String
        Dim variableRetorno As String
        ' Pads the three-letter code right-aligned to width 3, the two-letter code to width 2,
        ' and the English name left-aligned to width 35. For example "spa", "es", "Spanish"
        ' gives "| spa | es | Spanish" followed by 28 spaces. Longer values are not cut.
        variableRetorno = String.Format("| {0,3} | {1,2} | {2,-35}", Codigo_ISO_3166_ALPHA_3, Codigo_ISO_3166_ALPHA_2, Nombre_Ingles)
        Return variableRetorno
    End Function

    ''' <summary>
    ''' Compares all six fields with ordinal, case-sensitive String.Equals, so "ES" and "es"
    ''' differ. Two Nothing fields count as equal. The runtime type is not checked here, so the
    ''' = and &lt;&gt; operators and IEquatable ignore it too.
    ''' </summary>
    Public Overloads Shared Function Equals(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean

        Dim resultado As Boolean = False

        If item1 Is Nothing OrElse item2 Is Nothing Then
            Return item1 Is item2
        End If

        If (String.Equals(item1.Codigo_ISO_3166_ALPHA_2, item2.Codigo_ISO_3166_ALPHA_2) AndAlso
            String.Equals(item1.Codigo_ISO_3166_ALPHA_3, item2.Codigo_ISO_3166_ALPHA_3) AndAlso
            String.Equals(item1.Codigo_ISO_3166_ALPHA_3_Terminologico, item2.Codigo_ISO_3166_ALPHA_3_Terminologico) AndAlso
            String.Equals(item1.Nombre_Ingles, item2.Nombre_Ingles) AndAlso
            String.Equals(item1.Nombre_Frances, item2.Nombre_Frances) AndAlso
            String.Equals(item1.Nombre_Español, item2.Nombre_Español)) Then

            resultado = True

        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Hashes only the three-letter code. Items that are equal under the field-by-field Equals
    ''' always share that code, so equal items always get the same hash.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer

        Dim resultadoDouble As Double
        resultadoDouble = Codigo_ISO_3166_ALPHA_3.GetHashCode()

        While resultadoDouble > Integer.MaxValue
            resultadoDouble -= Integer.MaxValue
        End While

        While resultadoDouble < Integer.MinValue
            resultadoDouble += Integer.MaxValue
        End While

        Return Convert.ToInt32(resultadoDouble)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean

        ' This overload also requires the exact same runtime type. A UnIdiomaVONothing never
        ' equals a plain UnIdiomaVO here, even when every field matches.
        If (obj Is Nothing OrElse obj.GetType IsNot Me.GetType) Then
            Return False
        End If

        Dim temporal As UnIdiomaVO = CType(obj, UnIdiomaVO)
        Return Equals(Me, temporal)

    End Function

    Public Overloads Function Equals(other As UnIdiomaVO) As Boolean Implements IEquatable(Of UnIdiomaVO).Equals
        Return Equals(Me, other)
    End Function

    Public Shared Operator =(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean
        Return Equals(item1, item2)
    End Operator

    Public Shared Operator <>(item1 As UnIdiomaVO, item2 As UnIdiomaVO) As Boolean
        Return Not Equals(item1, item2)
    End Operator

    ''' <summary>
    ''' devuelve la cabecera para el futuro fichero csv
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToCsvCabeceras() As String

        Dim variableRetorno As String
        Using sw As New IO.StringWriter()

            sw.WriteLine("; -----------------------------------")
            sw.WriteLine("; Idiomas según el código ISO-639-2  ")
            sw.WriteLine("; Fecha de creación [2020-01-03]     ")
            sw.WriteLine("; -----------------------------------")


            ' The column-name row also starts with ";", like the banner lines. Column order
            ' must match ToCsvRegistro.
            sw.Write(";{0}{1}{0},", ControlChars.Quote, "Codigo_ISO_3166_ALPHA_3")
            sw.Write("{0}{1}{0},", ControlChars.Quote, "Codigo_ISO_3166_ALPHA_3_Term")
            sw.Write("{0}{1}{0},", ControlChars.Quote, "Codigo_ISO_3166_ALPHA_2")
            sw.Write("{0}{1}{0},", ControlChars.Quote, "Nombre_Ingles")
            sw.Write("{0}{1}{0},", ControlChars.Quote, "Nombre_Frances")
            sw.WriteLine()
            sw.Flush()
            variableRetorno = sw.ToString
        End Using

        Return variableRetorno

    End Function

    Public Function ToCsvRegistro() As String

        Dim variableRetorno As String
        Using sw As New IO.StringWriter()

            ' Every field is quoted and followed by a comma, so each record ends with a
            ' trailing comma. Nombre_Español is not exported.
            sw.Write("{0}{1}{0},", ControlChars.Quote, Codigo_ISO_3166_ALPHA_3)
            sw.Write("{0}{1}{0},", ControlChars.Quote, Codigo_ISO_3166_ALPHA_3_Terminologico)
            sw.Write("{0}{1}{0},", ControlChars.Quote, Codigo_ISO_3166_ALPHA_2)
            sw.Write("{0}{1}{0},", ControlChars.Quote, Nombre_Ingles)
            sw.Write("{0}{1}{0},", ControlChars.Quote, Nombre_Frances)
            sw.WriteLine()
            sw.Flush()
            variableRetorno = sw.ToString
        End Using

        Return variableRetorno

    End Function
#End Region

#Region "Destructores"
    ''' <summary>
    ''' el campo >disposeValue< nos va a indicar si ya se han liberado
    ''' </summary>
    ''' <remarks></remarks>
    Private campoDisposedValue As Boolean ' To detect redundant calls


    ''' <summary>
    ''' el campo >disposeValue< nos va a indicar si ya se han liberado
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' lo único que hacemos es activar el concepto de objeto destruido
    ''' en cada uno de los campos de la clase
    ''' </summary>
    ''' <param name="paramQuienMeLLama"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        ' Only the first call clears the fields. Later calls do nothing.
        If Not Me.campoDisposedValue Then

            Me.campoDisposedValue = True

            If paramQuienMeLLama Then

            End If

            ' After disposal every field is Nothing, so code that reads them must check
            ' IsDisposed first.
            Codigo_ISO_3166_ALPHA_3 = Nothing

            Codigo_ISO_3166_ALPHA_3_Terminologico = Nothing

            Codigo_ISO_3166_ALPHA_2 = Nothing

            Nombre_Ingles = Nothing

            Nombre_Frances = Nothing

            Nombre_Español = Nothing

        End If

    End Sub


    ''' <summary>
    ''' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código, coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
