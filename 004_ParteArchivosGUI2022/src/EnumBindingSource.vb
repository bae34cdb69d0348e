Imports System.Windows.Markup

''' <summary>
''' Extensión de marcado que da los valores de una enumeración, para usarlos como origen de una lista
''' </summary>
Public Class EnumBindingSource
    Inherits MarkupExtension

    Public Property EnumType As Type

    Public Sub New(paramEnumType As Type)
        EnumType = paramEnumType
    End Sub

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return [Enum].GetValues(EnumType)
    End Function

End Class
