Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Log

Public Class LogSencilloTests

    <Fact>
    Public Sub LaLineaDelLogQuedaEnSuFichero()
        ' The random folder does not exist yet; the log is expected to write its file there.
        Dim fichero As New FileInfo(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString, "Informe.LandavelLog"))
        Using log As New LogSencillo2020(fichero)
            ' The message is a format string: "{0}" is filled with the folder path.
            log.WriteEntry("Directorio Leído [{0}] ", "C:\Fotos")
            log.WriteEntryWarning("Tarea cancelada por el usuario")
            ' The entry is written asynchronously, yet the test expects it in the file once the
            ' Using block ends.
            log.WriteEntryAsyncrono(New LineaLog2020(MyEventLogEntryType.Error, "Fallo al leer"))
        End Using
        Dim texto As String = File.ReadAllText(fichero.FullName)
        Assert.Contains("Directorio Leído [C:\Fotos]", texto)
        ' A warning line is expected to hold WARNING, two tabs, and then the name of the class
        ' that wrote it.
        Assert.Contains("WARNING" & vbTab & vbTab & "LogSencilloTests", texto)
        Assert.Contains("Tarea cancelada por el usuario", texto)
        Assert.Contains("Fallo al leer", texto)
    End Sub

    <Fact>
    Public Sub UnLogNuevoGuardaElAnteriorEnBak()
        ' Opening a new log on an existing file is expected to move the old contents to a file
        ' with the same name and the .bak extension, leaving the log file with only the new run.
        Dim fichero As New FileInfo(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString, "Proceso.LandavelLog"))
        Using log As New LogSencillo2020(fichero)
            log.WriteEntry("primera ejecución")
        End Using
        Using log As New LogSencillo2020(fichero)
            log.WriteEntry("segunda ejecución")
        End Using
        Assert.Contains("primera ejecución", File.ReadAllText(Path.ChangeExtension(fichero.FullName, ".bak")))
        Assert.DoesNotContain("primera ejecución", File.ReadAllText(fichero.FullName))
    End Sub

End Class
