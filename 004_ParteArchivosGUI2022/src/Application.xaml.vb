Class Application

    ''' <summary>
    ''' The main screen is a UserControl: a plain window hosts it.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs)
        Dim ventana As New Window With {.Title = "ParteArchivosGUI2022", .SizeToContent = SizeToContent.WidthAndHeight, .Content = New UC_ControlPrincipal}
        ventana.Show()
    End Sub

End Class
