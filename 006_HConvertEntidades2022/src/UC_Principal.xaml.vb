' Implements a text-conversion panel. Changing a destination radio button or a conversion
' checkbox, or switching to the converted view, runs AccionConvertirTexto. It builds a flag set
' from the checkboxes and passes the plain text through the ConvertEntidades routine for the
' chosen destination. The result goes into the converted-text control and is copied to the
' clipboard straight away. The Close command raises the bubbling routed event ZBotonClosePulsado
' so an enclosing element can react, and ZClear restores the defaults; because that changes check
' states, it can fire the same conversion handlers.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter

Public Class UC_Principal

    ''' <summary>
    ''' Registered with the Bubble strategy, so the event travels from this control up through its
    ''' ancestors, and handlers receive plain RoutedEventArgs.
    ''' </summary>
    Private Shared ReadOnly ZBotonClosePulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonClosePulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Principal))
    ''' <summary>
    ''' Add and remove are forwarded to the routed-event system, so handlers attached in code or
    ''' markup share one store; the empty RaiseEvent block means raising must go through
    ''' ZOnBotonClosePulsado.
    ''' </summary>
    Public Custom Event ZBotonClosePulsado As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonClosePulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonClosePulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    Protected Sub ZOnBotonClosePulsado()
        ' The args carry the registered event, so routing starts at this control as the source.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonClosePulsadoEventArgs))
    End Sub

    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ZOnBotonClosePulsado()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Close is always available, whatever the panel's state.
        e.CanExecute = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionCopiarTodo()
        ' Marking the command handled stops it from routing further up the tree.
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Copy-all is enabled only when the converted text has non-whitespace content and the
        ' converted view is selected.
        If String.IsNullOrWhiteSpace(Me.ControltextoConvertido.ZText) Then
            e.CanExecute = False
        Else
            e.CanExecute = Me.RadioButtonVerTextoConvertido.IsChecked.Value
        End If
        e.Handled = True
    End Sub

    Private Sub AccionCopiarTodo()
        ' The clipboard is cleared, filled with the converted text, then flushed so the data stays
        ' there independently of this application.
        Clipboard.Clear()
        Clipboard.SetText(ControltextoConvertido.ZText)
        Clipboard.Flush()
        ' The whole converted text is then selected so it shows what was copied.
        Me.ControltextoConvertido.ZSelectionStart = 0
        Me.ControltextoConvertido.ZSelectionLength = Me.ControltextoConvertido.ZText.Length
    End Sub

    Private Sub RadioButtonVerTextoOriginal_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonVerTextoOriginal.Checked
    End Sub

    Private Sub RadioButtonVerTextoConvertido_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonVerTextoConvertido.Checked
        ' Switching to the converted view reconverts, so it reflects the current input and
        ' options; the original-view handler above does nothing.
        Me.AccionConvertirTexto()
    End Sub

    Private Sub AccionConvertirTexto()

        ' Checked handlers can run while the element tree is still being built, before every named
        ' control is assigned; these guards return early until all of them exist.
        If Me.CheckBoxConvertirAmpersand Is Nothing Then Exit Sub
        If Me.CheckBoxConvertirAngulitos Is Nothing Then Exit Sub
        If Me.CheckBoxConvertirComillasDobles Is Nothing Then Exit Sub
        If Me.CheckBoxConvertirComillasSencillas Is Nothing Then Exit Sub
        If Me.RadioButtonEntidadDeDestinoTXT Is Nothing Then Exit Sub
        If Me.RadioButtonEntidadDeDestinoHTML Is Nothing Then Exit Sub
        If Me.RadioButtonEntidadDeDestinoXML Is Nothing Then Exit Sub
        If Me.RadioButtonEntidadDeDestinoURL Is Nothing Then Exit Sub

        Dim zEConvertir As EConvertir = EConvertir.Todo

        If Me.CheckBoxConvertirAmpersand.IsChecked = True Then zEConvertir = zEConvertir Or EConvertir.SoloAmpersand
        If Me.CheckBoxConvertirAngulitos.IsChecked = True Then zEConvertir = zEConvertir Or EConvertir.SoloAngulitos
        If Me.CheckBoxConvertirComillasDobles.IsChecked = True Then zEConvertir = zEConvertir Or EConvertir.SoloComilasDobles
        If Me.CheckBoxConvertirComillasSencillas.IsChecked = True Then zEConvertir = zEConvertir Or EConvertir.SoloComilasSencillas

        Dim zEEntidadDestino As EEntidades = EEntidades.None

        ' The four destination tests are independent Ifs that each overwrite the output, so with
        ' one radio button checked, only that branch's result remains.
        If Me.RadioButtonEntidadDeDestinoTXT.IsChecked = True Then
            Me.ControltextoConvertido.ZText = Dll_Wpf_UC_Libreria_2020.Util.UtilConverter.ConvertEntidades.CaracterToURL(Me.ControlTextoEnClaro.ZText)
            ' The TXT destination turns entities back into characters, using the same flag set.
            Me.ControltextoConvertido.ZText = Dll_Wpf_UC_Libreria_2020.Util.UtilConverter.ConvertEntidades.EntidadToCaracter(Me.ControlTextoEnClaro.ZText, zEConvertir)
        End If
        If Me.RadioButtonEntidadDeDestinoHTML.IsChecked = True Then
            Me.ControltextoConvertido.ZText = Dll_Wpf_UC_Libreria_2020.Util.UtilConverter.ConvertEntidades.CaracterToEntidad(Me.ControlTextoEnClaro.ZText, zEConvertir, EEntidades.HTML)
        End If
        If Me.RadioButtonEntidadDeDestinoXML.IsChecked = True Then
            Me.ControltextoConvertido.ZText = Dll_Wpf_UC_Libreria_2020.Util.UtilConverter.ConvertEntidades.CaracterToEntidad(Me.ControlTextoEnClaro.ZText, zEConvertir, EEntidades.XML)
        End If
        If Me.RadioButtonEntidadDeDestinoURL.IsChecked = True Then
            ' URL conversion takes only the text, so the checkbox flags have no effect here.
            Me.ControltextoConvertido.ZText = Dll_Wpf_UC_Libreria_2020.Util.UtilConverter.ConvertEntidades.CaracterToURL(Me.ControlTextoEnClaro.ZText)
        End If

        ' Every successful conversion ends with a copy and full selection of the result.
        Me.AccionCopiarTodo()

    End Sub

    Private Sub RadioButtonEntidadDeDestinoHTML_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoHTML.Checked
        ' Each destination change reconverts immediately.
        Me.AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoTXT_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoTXT.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoURL_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoURL.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub RadioButtonEntidadDeDestinoXML_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonEntidadDeDestinoXML.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAmpersand_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAmpersand.Checked
        ' Both the Checked and the Unchecked handler of every checkbox reconvert, so the output
        ' always matches the current flags.
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAmpersand_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAmpersand.Unchecked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAngulitos_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAngulitos.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirAngulitos_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirAngulitos.Unchecked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasDobles_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasDobles.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasDobles_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasDobles.Unchecked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasSencillas_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasSencillas.Checked
        Me.AccionConvertirTexto()
    End Sub

    Private Sub CheckBoxConvertirComillasSencillas_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBoxConvertirComillasSencillas.Unchecked
        Me.AccionConvertirTexto()
    End Sub

    Public Sub ZClear()
        Me.ControlTextoEnClaro.ZClear()
        Me.ControltextoConvertido.ZClear()
        ' Resetting the check states fires the handlers above: XML becoming checked, or a checkbox
        ' being unchecked, reruns the conversion on the now-empty text.
        Me.RadioButtonVerTextoOriginal.IsChecked = True
        Me.RadioButtonEntidadDeDestinoXML.IsChecked = True
        Me.CheckBoxConvertirAmpersand.IsChecked = False
        Me.CheckBoxConvertirAngulitos.IsChecked = False
        Me.CheckBoxConvertirComillasDobles.IsChecked = False
        Me.CheckBoxConvertirComillasSencillas.IsChecked = False
    End Sub


End Class
