''' <summary>
''' Pestaña de presentación: muestra la descripción de la herramienta; no tiene datos propios.
''' </summary>
Public Class UC_CalculosHashPestañaPresentacion

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' No tiene datos que borrar; está para que el control principal borre todas las pestañas igual.
    ''' </summary>
    Public Sub ZClear()
    End Sub

End Class
