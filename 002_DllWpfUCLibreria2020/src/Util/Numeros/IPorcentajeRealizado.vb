Namespace Util.Numeros
''' <summary>
''' Valor100Por100 = 200 and ValorParcial = 50 leave ValorParcialNoRealizado at 150. The done and
''' not-done percentages are complements of each other.
''' </summary>
Public Interface IPorcentajeRealizado
    ''' <summary>
    ''' Identificador de a que hace referencia el porcentaje
    ''' </summary>
    Property Identificador As String
    ''' <summary>
    ''' Porcentage del total que queda por realizar. Es el contrario del porcentaje realizado
    ''' </summary>
    ReadOnly Property ProcentajeTareaNoRealizada As Decimal
    ''' <summary>
    ''' Porcentage realizado respecto el valor 100% del total. Es un valor decimal
    ''' </summary>
    ReadOnly Property ProcentajeRealizado As Decimal
    ''' <summary>
    ''' Valor en formato Int32 del porcentage realizado para que pueda ser mostrado perfectamente en la barra de progreso
    ''' </summary>
    ReadOnly Property ProcentajeRealizadoValorInt32 As Integer
    ''' <summary>
    ''' Valor del 100%
    ''' </summary>
    Property Valor100Por100 As Int64
    ''' <summary>
    ''' Este valor equivale a lo estimado o realizado hasta el momento
    ''' </summary>
    Property ValorParcial As Int64
    ''' <summary>
    ''' Valor restante que queda por realizar
    ''' </summary>
    ReadOnly Property ValorParcialNoRealizado As Int64
End Interface
End Namespace
