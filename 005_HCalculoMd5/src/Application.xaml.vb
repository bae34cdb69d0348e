Class Application

    ''' <summary>
    ''' The main screen is a UserControl: a plain window hosts it.
    ''' </summary>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs)
        Dim ventana As New Window With {.Title = "HCalculoMd5", .SizeToContent = SizeToContent.WidthAndHeight, .Content = New UC_CalculosHash00}
        ventana.Show()
    End Sub

End Class
