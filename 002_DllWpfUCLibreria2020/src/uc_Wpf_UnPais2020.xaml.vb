Imports System.Windows
Imports System.Windows.Controls
Public Class Uc_Wpf_UnPais2020

    ''' <summary>
    ''' This only reselects the first item of the list already loaded. It does not reload the list.
    ''' </summary>
    Private Sub ButtonValorPorDefecto_Click(sender As Object, e As RoutedEventArgs)
        ComboBoxUnPaisColeccion.ZPaisPorDefecto()
    End Sub

    ''' <summary>
    ''' MessageBox.Show is modal, so item 0 is selected only after the user closes the message.
    ''' </summary>
    Private Sub ButtonCargaCompleta_Click(sender As Object, e As RoutedEventArgs)
        '' Carga la colección al completo.
        ComboBoxUnPaisColeccion.ZCargaColeccionTodaLa()

        '' Emito un mensaje
        MessageBox.Show("Se ha cargado la colección COMPLETA de idiomas",
                        "Información",
                        MessageBoxButton.OK,
                        MessageBoxImage.Information,
                        MessageBoxResult.OK,
                        MessageBoxOptions.None)

        '' Selecciono el primer valor por defecto.
        ComboBoxUnPaisColeccion.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Same order as the full load: reload, wait for the modal message, then select item 0.
    ''' </summary>
    Private Sub ButtonCargaRestringida_Click(sender As Object, e As RoutedEventArgs)
        '' Habitualmente esta será carga por defecto.
        '' El grid deberá tener una colección minima para cargar.

        '' Utilizo un método que sólo carga una colección minima.
        '' Podits pensar que esta colección minima puede estar configurada
        ''  por usuario accediendo a su perfil.
        ComboBoxUnPaisColeccion.ZCargaColeccionMinima()

        '' Emito un mensaje
        MessageBox.Show("Se ha cargado la colección MINIMA de idiomas",
                        "Información",
                        MessageBoxButton.OK,
                        MessageBoxImage.Information,
                        MessageBoxResult.OK,
                        MessageBoxOptions.None)


        '' Selecciono el primer valor por defecto.
        ComboBoxUnPaisColeccion.SelectedIndex = 0
    End Sub

End Class
