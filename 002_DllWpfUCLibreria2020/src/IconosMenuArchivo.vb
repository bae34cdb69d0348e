Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

''' <summary>
''' Clase que retorna los iconos de 16 x 16 del menú Archivo, gemela de
''' <see cref="IconosMenuEdicion"/> y <see cref="IconosMenuHerramientas"/>. Cada llamada construye
''' un objeto nuevo, porque un elemento de WPF solo puede tener un padre.
''' </summary>
Public Class IconosMenuArchivo

    Private Const PAGINA As String = "F1M3,1L10,1 13,4 13,15 3,15z"
    Private Const PAGINA_INTERIOR As String = "F1M4,2L9,2 9,5 12,5 12,14 4,14z"
    Private Const CARPETA As String = "F1M1,3L6,3 7,4 14,4 14,13 1,13z"
    Private Const DISCO As String = "F1M2,2L12,2 14,4 14,14 2,14z"
    Private Const DISCO_ETIQUETAS As String = "F1M4,3L11,3 11,6 4,6z M4,9L12,9 12,13 4,13z"

    ''' <summary>
    ''' Monta el icono con las capas recibidas por parejas (color, geometría), pintadas en ese
    ''' orden sobre un cuadrado transparente que fija los límites del dibujo a 0,0 - 16,16.
    ''' </summary>
    Private Shared Function Icono(ParamArray paramCapas As String()) As Viewbox
        Dim myDrawingGroup As New DrawingGroup
        myDrawingGroup.Children.Add(New GeometryDrawing(Brushes.Transparent, Nothing, Geometry.Parse("F1M16,16L0,16 0,0 16,0z")))
        For i As Integer = 0 To paramCapas.Length - 2 Step 2
            Dim brocha As Brush = CType(New BrushConverter().ConvertFromString(paramCapas(i)), Brush)
            myDrawingGroup.Children.Add(New GeometryDrawing(brocha, Nothing, Geometry.Parse(paramCapas(i + 1))))
        Next
        Dim myRectangle As New Rectangle With {.Width = 16, .Height = 16, .Fill = New DrawingBrush(myDrawingGroup)}
        Return New Viewbox With {.Width = 16, .Height = 16, .Child = myRectangle}
    End Function

    Public Shared Function IconoArchivoNuevo() As Viewbox
        Return Icono("#FF424242", PAGINA, "#FFF0EFF1", PAGINA_INTERIOR)
    End Function

    Public Shared Function IconoArchivoOpen() As Viewbox
        Return Icono("#FFDCB67A", CARPETA)
    End Function

    Public Shared Function IconoArchivoInsertarTexto() As Viewbox
        Return Icono("#FF424242", PAGINA, "#FFF0EFF1", PAGINA_INTERIOR,
                     "#FF00539C", "F1M5,7L11,7 11,8 5,8z M5,9L11,9 11,10 5,10z M5,11L11,11 11,12 5,12z")
    End Function

    Public Shared Function IconoArchivoSave() As Viewbox
        Return Icono("#FF00539C", DISCO, "#FFF0EFF1", DISCO_ETIQUETAS)
    End Function

    Public Shared Function IconoArchivoSaveAs() As Viewbox
        Return Icono("#FF388A34", DISCO, "#FFF0EFF1", DISCO_ETIQUETAS)
    End Function

    Public Shared Function IconoArchivoOpenSoap() As Viewbox
        Return Icono("#FF1BA1E2", CARPETA)
    End Function

    Public Shared Function IconoArchivoSaveSoap() As Viewbox
        Return Icono("#FF1BA1E2", DISCO, "#FFF0EFF1", DISCO_ETIQUETAS)
    End Function

    Public Shared Function IconoArchivoImprimir() As Viewbox
        Return Icono("#FF424242", "F1M2,6L14,6 14,12 12,12 12,10 4,10 4,12 2,12z",
                     "#FFF0EFF1", "F1M4,1L12,1 12,6 4,6z M4,10L12,10 12,15 4,15z")
    End Function

    Public Shared Function IconoArchivoSendMail() As Viewbox
        Return Icono("#FF424242", "F1M1,3L15,3 15,13 1,13z", "#FFF0EFF1", "F1M2,4L14,4 14,12 2,12z",
                     "#FF424242", "F1M2,4L8,9 14,4 14,5 8,10 2,5z")
    End Function

End Class
