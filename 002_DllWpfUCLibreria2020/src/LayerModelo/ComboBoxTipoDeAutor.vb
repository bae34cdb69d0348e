' Fills a non-editable WPF combo box with the member names of EnumTipoAutor, selects the first
' one, and lets ZValorEnumeracion read the selection back as an enum value by parsing its name.
Imports System.Windows.Controls

Namespace LayerModelo
''' <summary>
''' Creado el 25 de Julio 2020
''' </summary>
<Serializable>
Friend Class ComboBoxTipoDeAutor
    Inherits ComboBox

    Public Sub New()
        MyBase.New

        ComboBoxTipoDeAutorInicializacion()
    End Sub

    Private Sub ComboBoxTipoDeAutorInicializacion()

        Dim opcionesAcciones As EnumTipoAutor

        ' The variable is only used for its type, so its value does not matter.
        Dim myEnumTypes() As String = System.Enum.GetNames(opcionesAcciones.GetType())

        For Each itemEnumB As String In myEnumTypes
            AddText(itemEnumB)
        Next

        SelectedIndex = 0
        IsEditable = False
    End Sub

    Public Property ZValorEnumeracion As EnumTipoAutor
        Get
            Dim valorAuxS As String = CStr(SelectedItem)
            Dim valorAuxUC As EnumTipoAutor
            ' The items are exactly the names from GetNames, so a selected item parses back to its
            ' own member.
            valorAuxUC = CType(System.Enum.Parse(valorAuxUC.GetType(), valorAuxS), EnumTipoAutor)
            Return valorAuxUC
        End Get
        Set(value As EnumTipoAutor)
            Me.Text = value.ToString
        End Set
    End Property

End Class
End Namespace
