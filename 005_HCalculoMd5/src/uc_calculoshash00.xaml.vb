Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Lógica de interacción para UC_CalculosHash00.xaml
''' </summary>
Public Class UC_CalculosHash00

	Sub New()
		' Llamada necesaria para diseñador.
		InitializeComponent()
		' Agregue cualquier inicialización después de la llamada a InitializeComponent().
	End Sub 'New

	''' <summary>
	''' Borra las propiedades enlazadas de un modelo de vistas asociado a la vista
	''' </summary>
	Public Sub ZClear()
		' Borra controles de usuario de pestañas
		Me.ControlCalculosHashPestañaPresentacion.ZClear()
		' Each tab is cleared in turn. If one tab throws, the tabs after it keep their data.
		Me.ControlCalculosHashPestañaFichero.ZClear()
		Me.ControlCalculosHashPestañaString.ZClear()
		Me.ControlCalculosHashPestañaComprobar.ZClear()
	End Sub 'ZClear

	''' <summary>
	''' Vuelta a la pestaña principal al cerrar la pestaña de ficheros
	''' </summary>
	''' <param name="sender">
	''' </param>
	''' <param name="e">
	''' </param>
	Private Sub ControlCalculosHashPestañaFichero_ZBotonClosePulsado(ByVal sender As Object, e As RoutedEventArgs) Handles ControlCalculosHashPestañaFichero.ZBotonClosePulsado
		' Index 0 is the "Presentación" tab only while it stays first in the XAML. Reordering the
		' tabs changes where every close button leads.
		Me.TabControlPrincipal.SelectedIndex = 0
	End Sub 'ControlCalculosHashPestañaFichero_ZBotonClosePulsado

	''' <summary>
	''' Vuelta a la pestaña principal al cerrar la pestaña de comprobación
	''' </summary>
	''' <param name="sender">
	''' </param>
	''' <param name="e">
	''' </param>
	Private Sub ControlCalculosHashPestañaComprobar_ZBotonClosePulsado(ByVal sender As Object, e As RoutedEventArgs) Handles ControlCalculosHashPestañaComprobar.ZBotonClosePulsado
		' The verification tab returns to the same first tab.
		Me.TabControlPrincipal.SelectedIndex = 0
	End Sub 'ControlCalculosHashPestañaComprobar_ZBotonClosePulsado

	''' <summary>
	''' Vuelta a la pestaña principal al cerrar la pestaña de cadenas
	''' </summary>
	''' <param name="sender">
	''' </param>
	''' <param name="e">
	''' </param>
	Private Sub ControlCalculosHashPestañaString_ZBotonClosePulsado(ByVal sender As Object, e As RoutedEventArgs) Handles ControlCalculosHashPestañaString.ZBotonClosePulsado
		' The text tab also goes back to index 0.
		Me.TabControlPrincipal.SelectedIndex = 0
	End Sub 'ControlCalculosHashPestañaString_ZBotonClosePulsado

End Class 'UC_CalculosHash00
