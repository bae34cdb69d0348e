Imports System.IO
Imports System.Text.RegularExpressions
Imports Dll_Wpf_ParteArchivos2022

''' <summary>
''' Nombres de las partes y valor Md5 de los procesos de partir y unir (008).
''' PartirArchivosCQS y UnirArchivosCQS heredan de VariablesTaskBase y no cargan sin WPF (Mono).
''' </summary>
Public Class ParteArchivosTests

    ''' <summary>
    ''' Da acceso a la instrucción Copy del lote de recuperación
    ''' </summary>
    Private Class InformesAcceso
        Inherits PartirGenerarInformesCQS
        Public Shared Function InstruccionCopy(paramOriginalFI As FileInfo) As String
            Return GenerarTextoInstruccionCopyParaFicheroBat(paramOriginalFI)
        End Function
    End Class

    <Theory>
    <InlineData("datos.bin")>
    <InlineData("copia.de.datos.tar")>
    <InlineData("sin_extension")>
    Public Sub NombreDeCadaParte_LoUneElLoteDeRecuperacion(paramNombre As String)
        Dim Original As New FileInfo(Path.Combine(Path.GetTempPath(), paramNombre))
        ' copy /b/y "patrón" "original" /v : el patrón del lote tiene que abarcar todas las partes
        Dim Copy = Regex.Match(InformesAcceso.InstruccionCopy(Original), "copy /b/y ""(.+)"" ""(.+)"" /v")
        Assert.Equal(paramNombre, Copy.Groups(2).Value)
        Dim Patron As New Regex("^" & Regex.Escape(Copy.Groups(1).Value).Replace("\?", ".") & "$")
        For Each Numero In {0, 1, 57, 9999}
            Dim Parte = ParteArchivosFuncionesComunes.GenerarNombreFicheroDeUnaParteMultipart(Original.Directory, Original, Numero)
            Assert.Matches(Patron, Parte.Name)
        Next
    End Sub

    <Fact>
    Public Sub InformeDeLosDatosDePartir_ConFicheroQueNoExiste()
        Dim Falta As New FileInfo(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
        Using Datos As New PartirArchivosEntidadDatosProcesoTask(Falta.Directory, Falta, 1000)
            Assert.Contains("el fichero no existe", Datos.ToInforme())
        End Using
    End Sub

    <Fact>
    Public Sub CalculoHasAsync_DaElMd5DelFichero()
        Dim Fichero = Path.GetTempFileName()
        Try
            File.WriteAllText(Fichero, "abc")
            Assert.Equal("900150983CD24FB0D6963F7D28E17F72", ParteArchivosFuncionesComunes.CalculoHasAsync(New FileInfo(Fichero)).Result)
        Finally
            File.Delete(Fichero)
        End Try
    End Sub

End Class
