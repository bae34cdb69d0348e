Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports Microsoft.VisualBasic.Devices
Imports System.Diagnostics

Namespace Util.Lanzar
Public NotInheritable Class WpfLanzarLink
    ''' <summary>
    ''' Private so the class is used only through its shared function.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function TryDobleClick(ByVal RecursoALanzar As String) As ValidationResult

        'Resuelve el doble clic para lanzar tanto el explorador de un directorio como un archivo de Office, pdf, etc.

        If String.IsNullOrEmpty(RecursoALanzar) Then
            Return New ValidationResult(False, "Problema - Parámetro 'RecursoALanzar' con valor Nothing o Empty")
        Else
            Dim comp As New Computer
            ' This check is skipped for local folders and files that exist.
            If comp.Network.IsAvailable = False AndAlso Not System.IO.Directory.Exists(RecursoALanzar) AndAlso Not System.IO.File.Exists(RecursoALanzar) Then
                Return New ValidationResult(False, "Problema - No hay conexión con Internet. No se puede cargar el recurso")
            Else
                ' Opens the resource with its default program; a failure to start it throws rather
                ' than returning a ValidationResult.
                Process.Start(RecursoALanzar, Nothing)

                Return New ValidationResult(True, String.Empty)
            End If
        End If
    End Function


End Class
End Namespace
