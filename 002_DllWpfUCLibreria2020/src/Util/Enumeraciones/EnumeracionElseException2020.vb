Namespace Util.Enumeraciones

    ''' <summary>
    ''' Se lanza en el Case Else de un Select Case sobre una enumeración: el valor recibido no
    ''' tiene rama, porque se han cambiado los miembros de la enumeración y no el código que los trata.
    ''' </summary>
    Public Class EnumeracionElseException2020
        Inherits System.ComponentModel.InvalidEnumArgumentException

        Public Sub New(paramValor As [Enum])
            MyBase.New(String.Format("Problemas en la enumeración: {0}. Valor recibido: {1}", paramValor.GetType().Name, paramValor))
        End Sub

    End Class

End Namespace
