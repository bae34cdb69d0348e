Imports System.Collections.ObjectModel
Imports System.IO

''' <summary>
''' 
''' </summary>
''' <remarks>
''' Esta clase carga TODOS los ficheros del directorio.
''' Esto nos es muy conveniente ya que luego manipulamos la colección
''' y no el directorio físico ....
''' </remarks>
Public Class OriginalColeccion
    Inherits ObservableCollection(Of System.IO.FileInfo)


    ''' <summary>
    ''' Starts empty; nothing here reads the directory, callers fill it.
    ''' </summary>
    Public Sub New()

        MyBase.New

    End Sub

End Class
