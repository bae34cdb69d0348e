''' <summary>
''' Comandos propios de <see cref="WindowOpenFolderDialog"/>.
''' </summary>
Public NotInheritable Class Comandos

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Muestra u oculta el botón [Nueva carpeta].
    ''' </summary>
    Public Shared ReadOnly MenuCrearNuevaCarpetaVisibleCmd As New RoutedUICommand(
        "Mostrar botón añadir carpeta", NameOf(MenuCrearNuevaCarpetaVisibleCmd), GetType(Comandos))

    ''' <summary>
    ''' Es el comando Ayuda de la aplicación (F1), el que lleva el menú [Ayuda Contenidos].
    ''' </summary>
    Public Shared ReadOnly MenuAyudaContenidosCmd As RoutedUICommand = ApplicationCommands.Help

End Class
