#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Controls
Imports System.IO
Imports System.Windows.Media.Effects

#End Region

Namespace Util.Lanzar


''' <summary>
''' Busca el programa que muestra la solucion de problemas de windows [control.exe]
''' Si lo encuentra intenta lanzarlo.
''' Devuelve el resultado de éxito o de fracaso.
''' </summary>
''' <remarks>
''' si [control.exe] se elimina el efecto es el mismo que si no existiera
''' y habria que instalarlo en la carpeta del sistema
''' </remarks>
Public NotInheritable Class WpfLanzarAyudaHerramientaPanelDeControl

    ''' <summary>
    ''' Evita que se creen instancias de esta clase
    ''' </summary>
    Private Sub New()

    End Sub


    ''' <summary>
    ''' Tratamos de lanzar el programa que muestra la solucion de problemas de windows [control.exe]
    ''' </summary>
    ''' <returns>
    '''  Un ValidationResult válido si se ha podido alcanzar el objetivo, no válido en caso contrario.
    ''' </returns>
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult

        ' Creamos el objeto FileInfo que hace referencia al programa control.exe
        ' que se supone que reside en el directorio del sistema ( normalemnte c:\windows\syswow64 o c:\windows\system32)
        Dim f As FileInfo = New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "control.exe"))
        ' Comprobamos si el objeto representa un fichero que realmente existe
        ' y actuamos de forma consecuente
        If Not f.Exists Then
            ' El fichero No existe

            Using strWriter As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                ' A missing file is reported through an invalid result holding the full path
                ' searched; nothing is thrown in this case.
                strWriter.WriteLine("No encuentro el programa [control.exe] en la carpeta del sistema")
                strWriter.WriteLine("La he buscado en el directorio del sistema ")
                strWriter.WriteLine("Buscando el fichero [{0}]", f.FullName)
                strWriter.Flush()
                ' Returning inside Using still disposes the writer.
                Return New ValidationResult(False, strWriter.ToString)
            End Using


        Else
            ' El fichero existe
            ' Intentamos lanzarlo.
            Try
                ' Usamos el comando Lanzador LanzarLink
                Using lanzador As New LanzarLinkProcessStartCqs(f.FullName)
                    ' Lo ejecutamos
                    DirectCast(lanzador, Util.Command.DelegateCommand).Execute(f.FullName)
                    ' Analizamos ahora el resultado de la operacion
                    Return New ValidationResult(True, lanzador.ResultadoOperacion.ErrorContent.ToString)

                End Using

            Catch ex As Exception
                ' Launch failures do not become an invalid result: they are rethrown as
                ' InvalidOperationException, so callers must handle both outcomes.
                Dim strMens As String
                Using strWriter As New StringWriter
                    strWriter.WriteLine("----")
                    strWriter.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                    ' Module, type and method names come from reflection on this method, so the
                    ' text names the failing call.
                    strWriter.WriteLine("ERROR {0} > {1} > {2}",
                                 System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                                 System.Reflection.MethodBase.GetCurrentMethod().Name)
                    strWriter.WriteLine("Problemas al cargar el programa que muestra la solución de problemas de Windows [control.exe]")
                    strWriter.WriteLine("Error no previsto.")
                    strWriter.WriteLine("Mensaje de error del sistema:")
                    strWriter.WriteLine("[{0}]", ex.Message)
                    strWriter.WriteLine("/ Eof")
                    strWriter.Flush()
                    strMens = strWriter.ToString

                End Using
                ' The original exception is kept as InnerException.
                Throw New InvalidOperationException(strMens, ex)

            End Try

        End If

    End Function


End Class
End Namespace
