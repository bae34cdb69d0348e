Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

''' <summary>
''' Writes INI values of several types, then checks how they read back and the defaults for values
''' that are missing or wrong.
''' </summary>
Public Class IniFileTests

    <Fact>
    Public Sub LoEscritoSeLeeDeNuevoDelDisco()
        ' The random GUID folder gives each run its own path. The file is expected to be created
        ' there, and a second IniFile reads what the first one flushed.
        Dim fichero As New FileInfo(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString, "Ventana.ini"))
        Using ini As New IniFile(fichero)
            ini.WriteValue("WindowMain", "Left", 12.5)
            ini.WriteValue("WindowMain", "Topmost", True)
            ini.WriteValue("WindowMain", "WindowState", 2)
            ini.WriteValue("Colores", "Negro", "#FF000000")
            ' Flush is called before the first instance is disposed, so the values are on disk
            ' when the second instance opens the file.
            ini.Flush()
        End Using
        Using ini As New IniFile(fichero)
            Assert.Equal(12.5, ini.GetDouble("WindowMain", "Left", 0))
            ' Section and key are asked for in a different case from how they were written, so
            ' lookup is expected to ignore case.
            Assert.True(ini.GetBoolean("windowmain", "TOPMOST", False))
            Assert.Equal(2, ini.GetInt32("WindowMain", "WindowState", 0))
            Assert.Equal("#FF000000", ini.GetString("Colores", "Negro", String.Empty))
            ' Section names are expected in the order they were first written.
            Assert.Equal({"WindowMain", "Colores"}, ini.GetSectionNames)
        End Using
    End Sub

    <Fact>
    Public Sub ClaveQueFaltaOValorNoNumericoDanElValorPorDefecto()
        Dim fichero As New FileInfo(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".ini"))
        Using ini As New IniFile(fichero)
            ini.WriteValue("Ventana", "WindowState", "Maximized")
            ' "Maximized" is not a number, so the given default 7 comes back. A missing key
            ' (Width) and a missing section fall back to their defaults in the same way.
            Assert.Equal(7, ini.GetInt32("Ventana", "WindowState", 7))
            Assert.Equal(45.0, ini.GetDouble("Ventana", "Width", 45))
            Assert.Equal("x", ini.GetString("NoExiste", "Clave", "x"))
            ' After its only key is deleted, the section is expected to report no key names.
            ini.DeleteKey("Ventana", "WindowState")
            Assert.Empty(ini.GetKeyNames("Ventana"))
        End Using
    End Sub

End Class
