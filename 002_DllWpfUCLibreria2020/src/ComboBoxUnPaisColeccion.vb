Imports System.Windows.Controls
Imports System.Windows.Media
Public Class ComboBoxUnPaisColeccion
    Inherits ComboBox

    Public Sub New()


        ZCargaColeccionMinima()
        ' Item 0 exists only because the minimal list was loaded on the line above.
        SelectedIndex = 0

        ' A fixed-width font keeps the padded columns from UnPaisVo.ToString aligned from one row
        ' to the next.
        FontFamily = New FontFamily("Courier New")
    End Sub

    ''' <summary>
    ''' Asigna el primer item; Portugal por defecto
    ''' </summary>
    Friend Sub ZPaisPorDefecto()
        SelectedIndex = (0)
    End Sub


    ''' <summary>
    ''' Carga la colección minima; Portugal,Italia,España,Francia...
    '''  
    ''' </summary>
    Friend Sub ZCargaColeccionMinima()
        ' Clearing the items also drops the selection, so callers set SelectedIndex again after a
        ' reload.
        Items.Clear()
        Dim auxColeccion As UnPaisColeccion = New UnPaisColeccion
        auxColeccion.ZCargaColeccionMinima()

        ' Each item is the UnPaisVo itself, and the list shows its ToString text.
        For Each unItemPais As UnPaisVo In auxColeccion
            Me.Items.Add(unItemPais)

        Next
    End Sub


    ''' <summary>
    ''' Carga la colección al completo
    ''' </summary>
    Friend Sub ZCargaColeccionTodaLa()
        Items.Clear()
        Dim auxColeccion As UnPaisColeccion = New UnPaisColeccion
        auxColeccion.ZCargaColeccionTodaLa()

        For Each unItemPais As UnPaisVo In auxColeccion
            Items.Add(unItemPais)
        Next
    End Sub


End Class
