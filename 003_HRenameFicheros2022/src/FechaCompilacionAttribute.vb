<AttributeUsage(AttributeTargets.Assembly)> _
Public Class FechaCompilacionAttribute
    Inherits Attribute

    Public Property FechaDeCompilacion As DateTime

    Public Sub New(paramFechaCompilacion As String)
        ' DateTime.Parse uses the current culture. A string it cannot read throws FormatException,
        ' and Nothing throws ArgumentNullException.
        FechaDeCompilacion = DateTime.Parse(paramFechaCompilacion)
    End Sub

End Class
