' Locates powershell.exe under the system folder and starts it, reporting the outcome as a WPF
' ValidationResult. A missing executable does not throw: it returns an invalid result whose text
' names the path that was searched. Any exception raised on the way is formatted into a multi-line
' report, written to the application log and rethrown wrapped in an InvalidOperationException, so
' callers must handle both an invalid result and a throw.
Option Strict On

Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Util.Lanzar


    Public NotInheritable Class WpfLanzarAydaHerrWindowsPowerShell

        Private Sub New()
        End Sub


        Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult

            Try
                Dim cacheDirectorioLocalProgramData As String
                ' Despite its name the variable holds the Windows system directory, to which
                ' WindowsPowerShell and then v1.0 are appended.
                cacheDirectorioLocalProgramData = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
                cacheDirectorioLocalProgramData = System.IO.Path.Combine(cacheDirectorioLocalProgramData, "WindowsPowerShell")
                cacheDirectorioLocalProgramData = System.IO.Path.Combine(cacheDirectorioLocalProgramData, "v1.0")

                Dim cacheFncOriginal As New System.IO.FileInfo(
                        System.IO.Path.Combine(cacheDirectorioLocalProgramData, "powershell.exe"))

                ' Existence is checked first so that a missing executable yields a readable
                ' message instead of an exception from the launch step.
                If Not cacheFncOriginal.Exists Then

                    Using sr As New StringWriter(CultureInfo.CurrentCulture)

                        sr.WriteLine("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe].")
                        sr.WriteLine("No encuentro el programa [powershell.exe]  en la carpeta del sistema")
                        sr.WriteLine("La he buscado en el directorio del sistema ")
                        sr.WriteLine("Buscando el fichero [{0}]", cacheFncOriginal.FullName)
                        sr.Flush()

                        Return New ValidationResult(False, sr.ToString)

                    End Using

                End If

                Using tmpProcessStart As New Util.Command.InternetProcessStartUrlCommnad
                    tmpProcessStart.Execute(cacheFncOriginal.FullName)
                    ' The result is always marked valid here and its text is the command's
                    ' ErrorContent after Execute, converted with ToString; if that content is
                    ' Nothing, ToString throws and the catch block below reports it.
                    Return New ValidationResult(True, tmpProcessStart.ResultadoOperacion.ErrorContent.ToString)
                End Using

            Catch exFichero As Exception
                Dim msgError As String

                Using sr As New StringWriter
                    sr.WriteLine("----")
                    sr.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                    sr.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)

                    sr.WriteLine("Error no previsto.")
                    sr.WriteLine("Proceso mostrar la herramienta [Windows PowerShell] [powershell.exe]. ")
                    sr.WriteLine("Problemas al cargar  la herramienta [Windows PowerShell] [powershell.exe]")
                    sr.WriteLine("Mensaje de error del sistema:")
                    sr.WriteLine("[{0}]", exFichero.Message)

                    sr.WriteLine("/ Eof")
                    sr.Flush()
                    msgError = sr.ToString

                End Using

                ' The log source is the module name of the running method, and the report is
                ' logged before the rethrow so it is recorded whatever the caller does with the
                ' exception.
                Using tmpLogEx As New Util.Log.LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)

                    tmpLogEx.WriteEntryError(msgError,
                                             "D:\NET\Definitivos\lnfraestructura_2020\SharedInfraestructura_2020\04_Entity_Layer\04_22_Infraestructura\04_22_12_Util_Lanzar\04_22_12_02_Ayuda\WpfLanzarAydaHerrWindowsPowerShell.vb")

                End Using

                Throw New InvalidOperationException(msgError, exFichero)

            End Try

        End Function

    End Class

End Namespace
