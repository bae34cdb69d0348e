Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Log

Namespace Util.Interfaces

    ''' <summary>
    ''' Clase base de las tareas: guarda el resultado del trabajo como un ValidationResult de WPF,
    ''' con el texto del resultado en su ErrorContent.
    ''' </summary>
    Public MustInherit Class ImplementacionValidationResult

        Public Property ResultadoValidacion As ValidationResult

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Me.ResultadoValidacion.IsValid
            End Get
        End Property

        ''' <summary>
        ''' Una línea para el texto del resultado, con el formato de las líneas del log.
        ''' </summary>
        Protected Shared Function ComponerMensajeParaErrorContent(ByVal isOk As Boolean, ByVal informacionFichero As FileInfo, ByVal metodoOrigen As String, ByVal lineaMetodoOigen As String, ByVal mensajeError As String) As String
            Return TextoInformativoLog.ComponerMensaje(isOk, informacionFichero, metodoOrigen, lineaMetodoOigen, mensajeError)
        End Function

    End Class
End Namespace
