' Moves search options between a modal WPF dialog's checkboxes and size-filter controls and an
' OpcionesDeBusquedaVO object. FromVO loads an existing object into the controls, and ToVO builds
' a new one from them. A round trip keeps every option except the two disk-existence flags, which
' ToVO always sets to False. The accept and cancel commands end the dialog through DialogResult,
' and two menu actions overwrite all controls at once: one clears them, the other applies a
' preset.
Imports System.Windows
Imports System.ComponentModel

Partial Class VentanaOpcionesDeBusquedaDialog

    ''' <summary>
    ''' Returns a new object on every call. Reading .Value requires each checkbox to hold True or
    ''' False; a checkbox left in the indeterminate (Nothing) state would throw here.
    ''' </summary>
    Public Function ToVO() As Util.Ficheros.Busquedas.OpcionesDeBusquedaVO
        Dim RetVal As New Util.Ficheros.Busquedas.OpcionesDeBusquedaVO()
        With RetVal
            .PermitirBusquedasRecursivasEnSubdirectorios = CheckBoxBuscarEnSubdirectorios.IsChecked.Value
            .PermitirDirectoriosRaizDeUnidades = CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked.Value
            .PermitirDirectoriosVacios = CheckBoxPermitirDirectoriosVacios.IsChecked.Value
            .PermitirDirectoriosReadOnly = CheckBoxPermitirDirectoriosReadOnly.IsChecked.Value
            .PermitirDirectoriosOcultos = CheckBoxPermitirDirectoriosOcultos.IsChecked.Value
            ' No control exists for this flag, so it is fixed to False whatever value FromVO
            ' received earlier; the same holds for the file flag below.
            .PermitirDirectoriosQueNoExistenEnDisco = False
            .PermitirFicherosVacios = CheckBoxPermitirFicherosVacios.IsChecked.Value
            .PermitirFicherosReadOnly = CheckBoxPermitirFicherosReadOnly.IsChecked.Value
            .PermitirFicherosOcultos = CheckBoxPermitirFicherosOcultos.IsChecked.Value
            .PermitirFicherosQueNoExistenEnDisco = False
            ' Minimum and maximum come from two independent controls, and nothing here checks that
            ' the minimum does not exceed the maximum.
            .TamañoMaximo = UCFiltroTamañoMaximo.ZValor
            .TamañoMinimo = UCFiltroTamañoMinimo.ZValor
        End With
        Return RetVal
    End Function

    Public Sub FromVO(paramObjetoVentanaOpcionesDeBusquedaVO As Util.Ficheros.Busquedas.OpcionesDeBusquedaVO)
        ' A Nothing argument leaves every control with its current state instead of clearing it.
        If paramObjetoVentanaOpcionesDeBusquedaVO Is Nothing Then Return
        With paramObjetoVentanaOpcionesDeBusquedaVO
            CheckBoxBuscarEnSubdirectorios.IsChecked = .PermitirBusquedasRecursivasEnSubdirectorios
            CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = .PermitirDirectoriosRaizDeUnidades
            CheckBoxPermitirDirectoriosVacios.IsChecked = .PermitirDirectoriosVacios
            CheckBoxPermitirDirectoriosReadOnly.IsChecked = .PermitirDirectoriosReadOnly
            CheckBoxPermitirDirectoriosOcultos.IsChecked = .PermitirDirectoriosOcultos
            CheckBoxPermitirFicherosVacios.IsChecked = .PermitirFicherosVacios
            CheckBoxPermitirFicherosReadOnly.IsChecked = .PermitirFicherosReadOnly
            CheckBoxPermitirFicherosOcultos.IsChecked = .PermitirFicherosOcultos
            UCFiltroTamañoMinimo.ZValor = .TamañoMinimo
            UCFiltroTamañoMaximo.ZValor = .TamañoMaximo
        End With
    End Sub


    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
    End Sub

    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' On a window opened with ShowDialog, setting DialogResult closes it and makes ShowDialog
        ' return this value; Closing then fires and calls GuardarDatosVentanaEnIni.
        DialogResult = True
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        ' Accept is always available, with no validation of the entered values.
        e.CanExecute = True
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        DialogResult = False
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub FileNewCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Unchecks every option, including recursive search, and resets both size filters, so a
        ' following ToVO yields all flags False.
        CheckBoxBuscarEnSubdirectorios.IsChecked = False
        CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = False
        CheckBoxPermitirDirectoriosVacios.IsChecked = False
        CheckBoxPermitirDirectoriosReadOnly.IsChecked = False
        CheckBoxPermitirDirectoriosOcultos.IsChecked = False
        CheckBoxPermitirFicherosVacios.IsChecked = False
        CheckBoxPermitirFicherosReadOnly.IsChecked = False
        CheckBoxPermitirFicherosOcultos.IsChecked = False
        UCFiltroTamañoMinimo.ZReset()
        UCFiltroTamañoMaximo.ZReset()
    End Sub

    Private Sub FileNewCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub MenuHerramientasValoresPorDefecto_Click(sender As Object, e As RoutedEventArgs)
        ' Preset that allows everything except hidden directories and hidden files. For example,
        ' ToVO right after this gives PermitirBusquedasRecursivasEnSubdirectorios = True and
        ' PermitirDirectoriosOcultos = False.
        CheckBoxBuscarEnSubdirectorios.IsChecked = True
        CheckBoxPermitirDirectoriosRaizDeUnidades.IsChecked = True
        CheckBoxPermitirDirectoriosVacios.IsChecked = True
        CheckBoxPermitirDirectoriosReadOnly.IsChecked = True
        CheckBoxPermitirDirectoriosOcultos.IsChecked = False
        CheckBoxPermitirFicherosVacios.IsChecked = True
        CheckBoxPermitirFicherosReadOnly.IsChecked = True
        CheckBoxPermitirFicherosOcultos.IsChecked = False
        UCFiltroTamañoMinimo.ZReset()
        UCFiltroTamañoMaximo.ZReset()
    End Sub
End Class
