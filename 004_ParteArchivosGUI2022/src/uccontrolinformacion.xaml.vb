''' <summary>
''' Muestra la descripción de la aplicación en el texto de la pestaña Inicio.
''' </summary>
Public Class UcControlInformacion

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        TextBlockDescripcion.Text = Util.Menus.TextoDescripcionAplicacion.GetDescripcion()

    End Sub

End Class
