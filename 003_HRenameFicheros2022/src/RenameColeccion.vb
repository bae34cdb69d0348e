' Holds RenameItem entries and answers whether every one has a valid name, caching that answer
' until the next Add made through this class.
Imports System.Collections.ObjectModel

''' <summary>
''' 
''' </summary>
''' <remarks>
''' Es la colección de nombres de ficheros restantes .....
''' </remarks>
Public Class RenameColeccion
    Inherits ObservableCollection(Of RenameItem)

    Private campoIsUnNombreValido As Boolean? = Nothing

    Public ReadOnly Property IsUnNombreValido As Boolean
        Get
            ' Computed on first read and stopped at the first invalid item; an empty collection
            ' gives True.
            If campoIsUnNombreValido.HasValue = False Then
                campoIsUnNombreValido = True
                For Each item As RenameItem In Me
                    If item.IsUnNombreValido = False Then
                        campoIsUnNombreValido = False
                        Exit For
                    End If
                Next
            End If
            Return campoIsUnNombreValido
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Sub Add(ByVal paramRenameItem As RenameItem)
        MyBase.Add(paramRenameItem)
        ' Only this Add clears the cache; changes made through other members, or to an item's own
        ' validity, leave the stored answer as it was.
        campoIsUnNombreValido = Nothing
    End Sub

End Class
