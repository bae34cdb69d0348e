Imports System.IO

Namespace Util.FileSystem

    ''' <summary>
    ''' Directorio de trabajo (por ejemplo donde se escriben los Log): un objeto con el path del
    ''' directorio en lugar de una cadena sencilla
    ''' </summary>
    Public Class DirectoryDeTrabajo

        Public ReadOnly Property DirectorioDI As DirectoryInfo

        Public Sub New(paramDirectorioDI As DirectoryInfo)
            _DirectorioDI = New DirectoryInfo(paramDirectorioDI.FullName)
        End Sub

        ''' <summary>
        ''' Copia: guarda un DirectoryInfo nuevo con el mismo path, no el del argumento
        ''' </summary>
        Public Sub New(paramDirectoryDeTrabajo As DirectoryDeTrabajo)
            Me.New(paramDirectoryDeTrabajo.DirectorioDI)
        End Sub

    End Class

End Namespace
