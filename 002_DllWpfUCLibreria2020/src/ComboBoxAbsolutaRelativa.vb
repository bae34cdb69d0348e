Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.Enumeraciones

''' <summary>
''' ComboBox filled from the DescriptionAttributes of ETipoDireccion. The list cannot be typed into.
''' </summary>
Class ComboBoxAbsolutaRelativa
    Inherits ComboBox

    '-- parámetro de entrada de la función genérica ENUMERACIONES
    Private ReadOnly campoEnumeracionType As ETipoDireccion

    Public Sub New()
        ' campoEnumeracionType keeps its default value here.
        Me.InicializarElComponente()
    End Sub

    Protected Sub New(paramEnumeracionType As ETipoDireccion)
        campoEnumeracionType = paramEnumeracionType

        Me.InicializarElComponente()
    End Sub

    ''' <summary>
    ''' rellenar un COMBOBOX Heredado de WPF con la ENUMERACION asociada
    ''' </summary>
    Private Sub InicializarElComponente()
        '-- vaciar lista
        Me.Items.Clear()

        '-- recoger la colección de "literales" de la enumeración
        '      Y RELLENAR la lista con los DESCRIPTORES RECOGIDOS
        Dim lstDescripcionesPorCadaItem As String() = UtilEnumHelper.GetDescriptionAttributes(campoEnumeracionType)
        ' Items are the descriptions of the single member campoEnumeracionType, one item per
        ' attribute, not one item per enum member.
        For Each Descripciones As String In lstDescripcionesPorCadaItem
            Me.AddText(Descripciones)
        Next

        Me.SelectedIndex = 0
        '-- determinar o no que el combobox se pueda editar directamente en su
        '       campo de edición o solo desde los elementos de la lista
        Me.IsEditable = False

    End Sub

    Public Property ZValorEnumeracion As ETipoDireccion
        Get
            '--recogemos el VALOR (texto descriptivo) del elemento seleccionado en la ENUMERACION
            Dim valorDescripcionElegido As String = CStr(MyBase.SelectedItem)
            ' The local serves only for its type, since an unset ETipoDireccion still reports that
            ' enum type. Enum.Parse matches member names, not descriptions, so the selected text
            ' must equal a member name.
            Dim valorEnumeracionRetornadoDevuelto As ETipoDireccion

            If valorDescripcionElegido Is Nothing Then
                '-- como valor predeterminado sugiero este
                Return ETipoDireccion.Absoluta
            End If

            '-- desde el valor del nombre (descriptor) del elemento seleccionado,
            ' recojo el valor real relacionado
            valorEnumeracionRetornadoDevuelto = CType([Enum].Parse(valorEnumeracionRetornadoDevuelto.[GetType](), valorDescripcionElegido), ETipoDireccion)
            Return valorEnumeracionRetornadoDevuelto
        End Get
        Set(value As ETipoDireccion)

            ' Writes the member name, not its description, into Text.
            Me.Text = value.ToString()

        End Set
    End Property

End Class
