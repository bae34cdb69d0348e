Namespace Util.Numeros
''' <summary>
''' Each member here has a TimeSpan twin in IPorcentajeRealizadoTiemposTimeSpan. Add or change
''' measures in both to keep them paired.
''' </summary>
Public Interface IPorcentajeRealizadoTiemposString
    ''' <summary>
    ''' Tiempo invertido hasta el momento actual
    ''' </summary>
    Function TiempoInvertidoToString() As String
    ''' <summary>
    ''' Tiempo restante hasta finalizar el 100% del proceso
    ''' </summary>
    Function TiempoRestanteParaAcabarToString() As String
    ''' <summary>
    ''' Tiempo al que va a durar todo el proceso del 100% estimado
    ''' </summary>
    Function TiempoEstimadoDuracionProcesoToString() As String

End Interface
Public Interface IPorcentajeRealizadoTiemposTimeSpan
    ''' <summary>
    ''' Tiempo invertido hasta el momento actual
    ''' </summary>
    Function TiempoInvertidoToTimeSpan() As TimeSpan
    ''' <summary>
    ''' Tiempo restante hasta finalizar el 100% del proceso
    ''' </summary>
    Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan
    ''' <summary>
    ''' Tiempo al que va a durar todo el proceso del 100% estimado
    ''' </summary>
    Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan
End Interface
End Namespace
