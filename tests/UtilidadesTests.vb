Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas

Public Class UtilidadesTests

    <Fact>
    Public Sub PorcentajeRealizadoRedondeaYSeQuedaEntreCeroYCien()
        Dim tercio As New PorcentajeRealizadoEventArgs(1, 3)
        Assert.Equal(33.33D, tercio.ProcentajeRealizado)
        Assert.Equal(33, tercio.ProcentajeRealizadoValorInt32)
        Assert.Equal(100D, New PorcentajeRealizadoEventArgs(5, 4).ProcentajeRealizado)
        Assert.Equal(0D, New PorcentajeRealizadoEventArgs(5, 0).ProcentajeRealizado)
    End Sub

    <Fact>
    Public Sub ContadoresDeLaBusquedaSumanPorTipoDeProblema()
        Using contadores As New BusquedasDiccionarioContadores
            contadores.ZSumarUno(TipoProblemaValidacionE.DirectoryEmpty)
            contadores.ZSumarUno(TipoProblemaValidacionE.DirectoryEmpty.ToString)
            contadores.ZSumarUnoTotalTratados()
            Assert.Equal(2, contadores.ZGetValor(TipoProblemaValidacionE.DirectoryEmpty))
            Assert.Equal(1, contadores.ZGetTotalTratados)
            Assert.Equal(0, contadores.ZGetTotalRechazados)
        End Using
    End Sub

End Class
