''' <summary>
''' Has no logic of its own; the XAML shows one fixed text block.
''' </summary>
Public Class UcControlInformacion

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

End Class
