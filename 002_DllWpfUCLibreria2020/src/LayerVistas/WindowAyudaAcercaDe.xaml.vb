Imports System.Reflection

Namespace LayerVistas

''' <summary>
''' Ventana [Acerca de] del programa en marcha. Muestra lo que dan sus propias clases
''' Util.Menus.GetVersionInfo y Util.Menus.TextoDescripcionAplicacion; esta librería no las conoce
''' al compilar, así que se buscan en el ensamblado de entrada.
''' </summary>
Partial Public Class WindowAyudaAcercaDe

    ''' <summary>
    ''' Un programa sin alguna de las dos clases deja vacía la línea que le corresponde.
    ''' </summary>
    Private Sub WindowAyudaAcercaDe_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim tiposDelPrograma As Type() = Assembly.GetEntryAssembly().GetTypes()

        Dim tipoVersion As Type = tiposDelPrograma.FirstOrDefault(Function(t) t.FullName.EndsWith("Util.Menus.GetVersionInfo"))
        If tipoVersion IsNot Nothing Then
            Dim versionInfo As Object = Activator.CreateInstance(tipoVersion)
            TextBlockVersion.Text = versionInfo.GetNombreVersionFechaCompilacion
            versionInfo.Dispose()
        End If

        Dim tipoDescripcion As Type = tiposDelPrograma.FirstOrDefault(Function(t) t.FullName.EndsWith("Util.Menus.TextoDescripcionAplicacion"))
        If tipoDescripcion IsNot Nothing Then
            TextBoxDescripcion.Text = CStr(tipoDescripcion.GetMethod("GetDescripcion").Invoke(Nothing, Nothing))
        End If
    End Sub

End Class
End Namespace
