' Assembly-level attribute that stores a compile date, supplied as text and parsed into a Date.
Imports System.Reflection

<AttributeUsage(System.AttributeTargets.Assembly)>
Public Class FechaCompilacionAttribute
    Inherits System.Attribute

    Public Property FechaDeCompilacion As Date
    Public Sub New(paramFechaCompilacion As String)

        ' Date.Parse follows the current culture and throws FormatException on unparseable text.
        FechaDeCompilacion = Date.Parse(paramFechaCompilacion)

    End Sub
End Class
