Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Varios
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic
Imports H_RenameFicheros2022

''' <summary>
''' 003: el nombre nuevo que se construye con el texto buscado y el de reemplazo, y el cambio de
''' nombre en el disco (FileRenameCqs2021) en una carpeta temporal.
''' </summary>
Public Class RenameFicherosTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own random folder. The
    ''' constructor creates it and Dispose deletes it with everything inside.
    ''' </summary>
    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(carpeta)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(carpeta, True)
    End Sub

    ''' <summary>
    ''' Writes a real file, because both the rename item and the rename operation start from a file
    ''' on disk.
    ''' </summary>
    Private Function Fichero(nombre As String, Optional texto As String = "x") As FileInfo
        Dim ruta = Path.Combine(carpeta, nombre)
        File.WriteAllText(ruta, texto)
        Return New FileInfo(ruta)
    End Function

    <Fact>
    Public Sub GenerarElNombreDeFicheroNuevo_ReemplazaElTextoYConservaRutaYExtension()
        ' Only the searched text inside the name is replaced; the folder and the .txt extension
        ' are kept.
        Dim item As New RenameItem(Fichero("informe_viejo_2020.txt"))
        item.GenerarElNombreDeFicheroNuevo("viejo", "nuevo")
        Assert.Equal(Path.Combine(carpeta, "informe_nuevo_2020.txt"), item.FicheroGeneradoNuevoNF.FullName)
        Assert.True(item.IsUnNombreValido)
    End Sub

    ''' <summary>
    ''' A search with no match, or a replacement that only changes letter case, leaves a name equal
    ''' to the old one, so it must not count as valid.
    ''' </summary>
    <Theory>
    <InlineData("zzz", "nuevo")>
    <InlineData("foto", "FOTO")>
    Public Sub GenerarElNombreDeFicheroNuevo_NombreSinCambiosNoEsValido(buscar As String, reemplazo As String)
        Dim item As New RenameItem(Fichero("foto.jpg"))
        item.GenerarElNombreDeFicheroNuevo(buscar, reemplazo)
        Assert.False(item.IsUnNombreValido)
    End Sub

    <Fact>
    Public Sub GenerarElNombreDeFicheroNuevo_TextoBuscadoEnBlancoSeRechaza()
        Dim item As New RenameItem(Fichero("foto.jpg"))
        ' A search text that is only white space is expected to be rejected with
        ' ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Sub() item.GenerarElNombreDeFicheroNuevo(" ", "x"))
    End Sub

    <Fact>
    Public Sub FileRenameCqs2021_CambiaElNombreEnElDisco()
        Dim original = Fichero("a.txt", "contenido")
        Dim nuevo As New FileInfo(Path.Combine(carpeta, "b.txt"))
        ' The file is expected to be renamed on disk, with its contents moved along.
        Using renombrar = FileRenameCqs2021.CreateNew()
            renombrar.NombreFicheroOriginal = New NombreDeFichero2020(original)
            renombrar.NuevoNombreDeFichero = New NombreDeFichero2020(nuevo)
            renombrar.ExecuteTrabajo()
        End Using
        Assert.False(File.Exists(original.FullName))
        Assert.Equal("contenido", File.ReadAllText(nuevo.FullName))
    End Sub

    <Fact>
    Public Sub FileRenameCqs2021_NoPisaUnFicheroQueYaExiste()
        Dim original = Fichero("a.txt", "a")
        Dim existente = Fichero("b.txt", "b")
        Using renombrar = FileRenameCqs2021.CreateNew()
            renombrar.NombreFicheroOriginal = New NombreDeFichero2020(original)
            renombrar.NuevoNombreDeFichero = New NombreDeFichero2020(existente)
            ' With the target file already present, CanExecute is expected to be False.
            ' ExecuteTrabajo is still called, and afterwards both files must keep their own
            ' contents.
            Assert.False(renombrar.CanExecute())
            renombrar.ExecuteTrabajo()
        End Using
        Assert.Equal("a", File.ReadAllText(original.FullName))
        Assert.Equal("b", File.ReadAllText(existente.FullName))
    End Sub

End Class
