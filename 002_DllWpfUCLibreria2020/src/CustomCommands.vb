''' <summary>
''' Comandos propios de <see cref="Uc_Wpf_TxtBoxMultiLinea2021"/>: los de sus menús y barras que
''' no están entre los comandos de WPF.
''' </summary>
Public NotInheritable Class CustomCommands

    ''' <summary>
    ''' The private constructor leaves the class holding only its shared command fields, so it is
    ''' never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each command pairs its text with a name that NameOf takes from the field itself, so renaming
    ''' a field keeps the command's Name in step; a MenuItem bound to it shows that text when it
    ''' sets no Header.
    ''' </summary>
    Public Shared ReadOnly LoadAsSoap As New RoutedUICommand("Abrir Soap", NameOf(LoadAsSoap), GetType(CustomCommands))
    Public Shared ReadOnly SaveAsSoap As New RoutedUICommand("Guardar Soap", NameOf(SaveAsSoap), GetType(CustomCommands))
    Public Shared ReadOnly EnviarEmail As New RoutedUICommand("E-mail", NameOf(EnviarEmail), GetType(CustomCommands))
    ''' <summary>
    ''' No input gestures are given to these commands, so any key such as F3 has to be bound by the
    ''' window or control that handles them.
    ''' </summary>
    Public Shared ReadOnly BuscarSiguiente As New RoutedUICommand("Buscar siguiente", NameOf(BuscarSiguiente), GetType(CustomCommands))
    Public Shared ReadOnly BuscarAnterior As New RoutedUICommand("Buscar anterior", NameOf(BuscarAnterior), GetType(CustomCommands))
    Public Shared ReadOnly ReemplazarTodo As New RoutedUICommand("Reemplazar todo", NameOf(ReemplazarTodo), GetType(CustomCommands))
    ''' <summary>
    ''' CopyAll and SelectAll are new command objects, distinct from ApplicationCommands.SelectAll;
    ''' a CommandBinding for one never handles the other.
    ''' </summary>
    Public Shared ReadOnly CopyAll As New RoutedUICommand("Copiar todo", NameOf(CopyAll), GetType(CustomCommands))
    Public Shared ReadOnly BuscarEnGoogle As New RoutedUICommand("Buscar en Google", NameOf(BuscarEnGoogle), GetType(CustomCommands))
    Public Shared ReadOnly SelectAll As New RoutedUICommand("Seleccionar todo", NameOf(SelectAll), GetType(CustomCommands))
    Public Shared ReadOnly QuitarSeleccion As New RoutedUICommand("Anular la selección", NameOf(QuitarSeleccion), GetType(CustomCommands))
    ''' <summary>
    ''' AjusteLineaCmd and AjusteDeLineaCmd are two separate command objects with near-identical
    ''' texts; a binding for one does not fire for the other.
    ''' </summary>
    Public Shared ReadOnly AjusteLineaCmd As New RoutedUICommand("Ajustar línea", NameOf(AjusteLineaCmd), GetType(CustomCommands))
    Public Shared ReadOnly CorrectorOrtograficoCmd As New RoutedUICommand("Corrector ortográfico", NameOf(CorrectorOrtograficoCmd), GetType(CustomCommands))
    Public Shared ReadOnly AjusteDeLineaCmd As New RoutedUICommand("Ajuste de línea", NameOf(AjusteDeLineaCmd), GetType(CustomCommands))
    Public Shared ReadOnly VerModificarFuente As New RoutedUICommand("Fuente", NameOf(VerModificarFuente), GetType(CustomCommands))
    Public Shared ReadOnly VerModificarColor As New RoutedUICommand("Color", NameOf(VerModificarColor), GetType(CustomCommands))
    ''' <summary>
    ''' The Herramientas commands only declare the routed command; what each opens is decided by the
    ''' handler bound to it.
    ''' </summary>
    Public Shared ReadOnly HerramientasCalculadora As New RoutedUICommand("Calculadora", NameOf(HerramientasCalculadora), GetType(CustomCommands))
    Public Shared ReadOnly HerramientasNotepad As New RoutedUICommand("Bloc de notas", NameOf(HerramientasNotepad), GetType(CustomCommands))
    Public Shared ReadOnly HerramientasNavegador As New RoutedUICommand("Navegador web", NameOf(HerramientasNavegador), GetType(CustomCommands))
    Public Shared ReadOnly HerramientasOpcionesCmd As New RoutedUICommand("Configuración", NameOf(HerramientasOpcionesCmd), GetType(CustomCommands))
    Public Shared ReadOnly HerramientasContarPalabras As New RoutedUICommand("Contar palabras", NameOf(HerramientasContarPalabras), GetType(CustomCommands))

End Class
