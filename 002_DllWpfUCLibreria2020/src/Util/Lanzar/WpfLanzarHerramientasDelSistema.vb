Option Explicit On
Option Strict On
Option Infer On

Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Util.Lanzar

''' <summary>
''' Busca un programa de Windows en la carpeta del sistema y, si lo encuentra, intenta lanzarlo.
''' Es el camino común de las herramientas que muestran los menús Herramientas y Ayuda.
''' </summary>
Friend NotInheritable Class WpfLanzarProgramaDelSistema

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Un programa que no está en la carpeta del sistema da un resultado no válido. Si el
    ''' lanzador falla, su resultado no válido lleva el texto del fallo.
    ''' </summary>
    ''' <param name="paramPrograma">Nombre del fichero del programa, por ejemplo [calc.exe]</param>
    ''' <param name="paramDescripcion">Nombre de la herramienta para los mensajes</param>
    Friend Shared Function TryLanzar(paramPrograma As String, paramDescripcion As String) As ValidationResult
        Dim f As New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), paramPrograma))
        If Not f.Exists Then
            Using strWriter As New StringWriter(CultureInfo.CurrentCulture)
                strWriter.WriteLine("Proceso mostrar la herramienta [{0}] [{1}].", paramDescripcion, paramPrograma)
                strWriter.WriteLine("No encuentro el programa [{0}] en la carpeta del sistema", paramPrograma)
                strWriter.WriteLine("Buscando el fichero [{0}]", f.FullName)
                strWriter.Flush()
                Return New ValidationResult(False, strWriter.ToString)
            End Using
        End If
        Using lanzador As New LanzarLinkProcessStartCqs(f.FullName)
            lanzador.Execute()
            Return lanzador.ResultadoOperacion
        End Using
    End Function

End Class

''' <summary>
''' Lanza la calculadora de Windows [calc.exe].
''' </summary>
Public NotInheritable Class WpfLanzarCalculadora
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarCalculadora() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("calc.exe", "Calculadora")
    End Function
End Class

''' <summary>
''' Lanza la herramienta [Información del sistema] [msinfo32.exe].
''' </summary>
Public NotInheritable Class WpfLanzarAyudaHerramientaInformacionDelSistema
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("msinfo32.exe", "Información del sistema")
    End Function
End Class

''' <summary>
''' Lanza el [Monitor de recursos] [resmon.exe].
''' </summary>
Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRecursos
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("resmon.exe", "Monitor de recursos")
    End Function
End Class

''' <summary>
''' Lanza el [Monitor de rendimiento] [perfmon.exe].
''' </summary>
Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRendimiento
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("perfmon.exe", "Monitor de rendimiento")
    End Function
End Class

''' <summary>
''' Lanza el [Símbolo del sistema] [cmd.exe].
''' </summary>
Public NotInheritable Class WpfLanzarAyudaHerramientaSimboloDelSistema
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("cmd.exe", "Símbolo del sistema")
    End Function
End Class

''' <summary>
''' Lanza la ventana [Acerca de Windows] [winver.exe], que muestra la versión de Windows.
''' </summary>
Public NotInheritable Class WpfLanzarAyudaHerramientaVersionWindows
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("winver.exe", "Versión de Windows")
    End Function
End Class

''' <summary>
''' Lanza la [Herramienta de diagnóstico de DirectX] [dxdiag.exe].
''' </summary>
Public NotInheritable Class WpfLanzarAydaHerrDiagnosticoDirectX
    Private Sub New()
    End Sub
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return WpfLanzarProgramaDelSistema.TryLanzar("dxdiag.exe", "Diagnóstico de DirectX")
    End Function
End Class

End Namespace
