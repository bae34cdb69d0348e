''' <summary>
''' Tamaños comunes de los controles de la herramienta, para usar desde el XAML con x:Static.
''' </summary>
Public NotInheritable Class ComunTamañosDeControlesConstantes

    ''' <summary>Anchura máxima de un control de usuario (pestaña).</summary>
    Public Const UserControlAnchuraGlobalMaxima As Double = 1024

    ''' <summary>Altura máxima de un control de usuario (pestaña).</summary>
    Public Const UserControlAltluraGlobalMaxima As Double = 768

    Private Sub New()
    End Sub

End Class
