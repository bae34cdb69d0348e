Option Explicit On
Option Strict On
Option Infer On

Imports System.IO
Imports System.Windows.Controls

Namespace Util.Lanzar

''' <summary>
''' Lanza el Bloc de notas de Windows [notepad.exe], vacío o mostrando un texto.
''' </summary>
Public NotInheritable Class WpfLanzarNotepad

    ''' <summary>
    ''' Evita que se creen instancias de esta clase
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function TryLanzarNotepad() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("notepad.exe", "Bloc de notas")
    End Function

    ''' <summary>
    ''' Graba el texto en un fichero temporal [*.txt] y lo abre en el Bloc de notas. El fichero se
    ''' queda en la carpeta temporal, para que el usuario pueda guardarlo o cerrarlo.
    ''' </summary>
    ''' <returns>Un ValidationResult no válido con el mensaje de error si algo falla.</returns>
    Public Shared Function MostarTextoToNotePad(paramTexto As String) As ValidationResult
        Try
            Dim rutaFichTemporal As String = Path.GetTempFileName
            Dim rutaFichTexto As String = Path.ChangeExtension(rutaFichTemporal, ".txt")
            File.Move(rutaFichTemporal, rutaFichTexto)
            File.WriteAllText(rutaFichTexto, If(paramTexto, "Texto con valor Nothing"), System.Text.Encoding.UTF8)
            Process.Start(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "notepad.exe"),
                          String.Format("""{0}""", rutaFichTexto))
            Return New ValidationResult(True, String.Empty)
        Catch ex As Exception
            Return New ValidationResult(False, ex.Message)
        End Try
    End Function

End Class
End Namespace
