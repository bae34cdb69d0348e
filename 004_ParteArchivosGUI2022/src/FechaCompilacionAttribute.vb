<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=False)>
Public Class FechaCompilacionAttribute
    Inherits Attribute


    Public Property FechaDeCompilacion As Date

    Public Sub New(paramFechaCompilacion As String)
        ' Parsed with the current culture, so a string it cannot read throws when the
        ' attribute is read.
        FechaDeCompilacion = Date.Parse(paramFechaCompilacion)
    End Sub
End Class
