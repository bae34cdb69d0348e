Namespace Util.Log

    ''' <summary>
    ''' Log de la aplicación: un LogSencillo2020 con el nombre que se le da (p.ej. el del módulo).
    ''' </summary>
    Public Class LogAplicacion2020
        Inherits LogSencillo2020

        Public Sub New(ByVal paramNombreFichero As String)
            MyBase.New(paramNombreFichero)
        End Sub

    End Class

End Namespace
