''' <summary>
''' Code-behind for the main control. A close event from either process control, or a ZClear call,
''' returns the tab control to its first tab and focuses it; ZClear first clears both process
''' controls.
''' </summary>
Public Class UC_ControlPrincipal

    Private Sub ControlProcesoPartir_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlProcesoPartir.ZBotonClosePulsado
        Me.TabControlPrincipal.SelectedIndex = 0
        TabControlPrincipal.Focus()
        e.Handled = True
    End Sub
    Private Sub ControlProcesoUnir_ZBotonClosePulsado(sender As Object, e As RoutedEventArgs) Handles ControlProcesoUnir.ZBotonClosePulsado
        Me.TabControlPrincipal.SelectedIndex = 0
        TabControlPrincipal.Focus()
        e.Handled = True
    End Sub

    Public Sub ZClear()
        Me.ControlProcesoPartir.ZClear()
        Me.ControlProcesoUnir.ZClear()
        Me.TabControlPrincipal.SelectedIndex = 0
        TabControlPrincipal.Focus()

    End Sub

End Class
