Class Application

    ''' <summary>
    ''' The main screen is a UserControl: a plain window hosts it and closes when the control
    ''' raises ZBotonClosePulsado.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs)
        Dim control As New UC_Principal
        Dim ventana As New Window With {.Title = "HConvertEntidades2022", .Width = 800, .Height = 600, .Content = control}
        AddHandler control.ZBotonClosePulsado, Sub() ventana.Close()
        ventana.Show()
    End Sub

End Class
