Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

Public Class NombreDeFicheroTests

    <Fact>
    Public Sub PartesDelNombreDeUnFichero()
        Dim carpeta As String = Path.Combine(Path.GetTempPath, "Fotos")
        ' With several dots in the name, only the last part counts as the extension. Its letter
        ' case is kept, and Ruta ends with the directory separator.
        Dim nombre As New NombreDeFichero2020(New FileInfo(Path.Combine(carpeta, "viaje.2020.JPG")))
        Assert.Equal("viaje.2020", nombre.GetFileNameWithoutExtension)
        Assert.Equal(".JPG", nombre.Extension)
        Assert.Equal("JPG", nombre.ExtensionSinPunto)
        Assert.Equal(carpeta & Path.DirectorySeparatorChar, nombre.Ruta)
        ' Rebuilds the name from folder, name and an extension given without its dot; the dot is
        ' added back in FullName.
        Dim rehecho As New NombreDeFichero2020(nombre.Ruta, "viaje", "JPG")
        Assert.Equal(Path.Combine(carpeta, "viaje.JPG"), rehecho.FullName)
    End Sub

    <Fact>
    Public Sub IgualesSinDistinguirMayusculas()
        Dim viejo As New NombreDeFichero2020(New FileInfo(Path.Combine(Path.GetTempPath, "foto.jpg")))
        ' The extension can be given with its dot as well. Equality ignores case ("FOTO" equals
        ' "foto"), but a different name ("foto1") is not equal.
        Assert.True(NombreDeFichero2020.Equals(viejo, New NombreDeFichero2020(viejo.Ruta, "FOTO", ".jpg")))
        Assert.False(NombreDeFichero2020.Equals(viejo, New NombreDeFichero2020(viejo.Ruta, "foto1", ".jpg")))
        ' CreateNew gives an empty name.
        Assert.True(NombreDeFichero2020.CreateNew.IsEmpty)
    End Sub

End Class
