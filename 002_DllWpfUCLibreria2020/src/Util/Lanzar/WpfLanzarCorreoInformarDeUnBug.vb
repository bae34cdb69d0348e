Namespace Util.Lanzar

''' <summary>
''' Abre el gestor de correo con un mensaje para informar de un error del programa en marcha.
''' </summary>
Public NotInheritable Class WpfLanzarCorreoInformarDeUnBug

    ''' <summary>
    ''' Evita que se creen instancias de esta clase
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' El mensaje nombra el programa y su versión; el usuario escribe después la descripción.
    ''' </summary>
    Public Shared Sub InformarDeUnBug()
        Dim nombrePrograma As System.Reflection.AssemblyName = System.Reflection.Assembly.GetEntryAssembly().GetName()
        Using correo As WpfSendCorreo = WpfSendCorreo.Create(
            String.Format("Informe de un error en [{0}] versión [{1}]. Descripción del error: ", nombrePrograma.Name, nombrePrograma.Version))
            correo.SendMensajeCorreoEToGestorCorreos()
        End Using
    End Sub

End Class
End Namespace
