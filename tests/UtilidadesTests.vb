Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas
Imports Dll_Wpf_UC_Libreria_2020.Util.IO.Soap
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo

''' <summary>
''' xUnit tests that check several library utilities: progress-percentage event arguments,
''' per-problem counters used while searching, a SOAP save-and-read round trip, XML save and open of
''' an author object, and a directory validation rule. Each test builds its input, calls the library
''' and asserts on the result. The tests that touch disk create a temporary file or directory first
''' and remove it in a Finally block, so a failed assertion still cleans up.
''' </summary>
Public Class UtilidadesTests

    <Fact>
    Public Sub PorcentajeRealizadoRedondeaYSeQuedaEntreCeroYCien()
        ' The first argument is the done count and the second the total: 1 of 3 is 33.333…,
        ' expected as 33.33 with two decimals and 33 as an integer.
        Dim tercio As New PorcentajeRealizadoEventArgs(1, 3)
        Assert.Equal(33.33D, tercio.ProcentajeRealizado)
        Assert.Equal(33, tercio.ProcentajeRealizadoValorInt32)
        ' Done (5) exceeds total (4); the percentage is expected to cap at 100 and the remaining
        ' count at 0 rather than -1.
        Assert.Equal(100D, New PorcentajeRealizadoEventArgs(5, 4).ProcentajeRealizado)
        Assert.Equal(0L, New PorcentajeRealizadoEventArgs(5, 4).ValorParcialNoRealizado)
        ' A zero total is expected to give 0 instead of failing on division by zero.
        Assert.Equal(0D, New PorcentajeRealizadoEventArgs(5, 0).ProcentajeRealizado)
    End Sub

    <Fact>
    Public Sub ContadoresDeLaBusquedaSumanPorTipoDeProblema()
        Using contadores As New BusquedasDiccionarioContadores
            ' The enum value and its ToString name count toward the same key, which is why the
            ' count below is 2.
            contadores.ZSumarUno(TipoProblemaValidacionE.DirectoryEmpty)
            contadores.ZSumarUno(TipoProblemaValidacionE.DirectoryEmpty.ToString)
            ' Counting one treated item must leave the rejected counter untouched.
            contadores.ZSumarUnoTotalTratados()
            Assert.Equal(2, contadores.ZGetValor(TipoProblemaValidacionE.DirectoryEmpty))
            Assert.Equal(1, contadores.ZGetTotalTratados)
            Assert.Equal(0, contadores.ZGetTotalRechazados)
        End Using
    End Sub

    ''' <summary>
    ''' Guardar (SOAP) y Abrir (SOAP) de los paneles de texto: el texto vuelve tal cual se guardó.
    ''' La lista de direcciones también vuelve; un fichero con otro tipo no se lee.
    ''' </summary>
    <Fact>
    Public Sub TextoGuardadoEnSoapSeLeeIgual()
        ' GetTempFileName creates an empty file, and both the writer and the reader share it.
        Dim Fichero As New System.IO.FileInfo(System.IO.Path.GetTempFileName())
        ' The writer's Using block ends before the reader opens the same file.
        Dim GuardarYLeer = Function(objeto As Object) As Object
                               Using Serializa As New SerializaSoap(Fichero)
                                   Serializa.ObjetoQueSeSerializa = objeto
                                   Serializa.ExecuteTrabajo()
                               End Using
                               Using Deserializa As New DeserializaSoap(Fichero)
                                   Deserializa.ExecuteTrabajo()
                                   Return Deserializa.ObjetoQueSeDeserializa
                               End Using
                           End Function
        Try
            ' CRLF and markup-like characters check that the text comes back literally, not
            ' escaped or unescaped.
            Assert.Equal("Línea 1" & vbCrLf & "<b>&amp;</b>", GuardarYLeer("Línea 1" & vbCrLf & "<b>&amp;</b>"))
            Dim lista = CType(GuardarYLeer(New ArrayList From {Dll_Wpf_UC_Libreria_2020.LayerModelo.UnaUriVO.Create("https://a.es")}), ArrayList)
            Assert.Equal("https://a.es", CType(lista(0), Dll_Wpf_UC_Libreria_2020.LayerModelo.UnaUriVO).ZUriGenerada)
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() GuardarYLeer(New Specialized.StringCollection From {"a"}))
        Finally
            Fichero.Delete()
        End Try
    End Sub

    ''' <summary>
    ''' Guardar y Abrir un autor en XML: el autor vuelve tal cual; un fichero cortado no se da por leído.
    ''' </summary>
    <Fact>
    Public Sub AutorGuardadoEnXmlSeLeeIgual()
        Dim Fichero As String = System.IO.Path.GetTempFileName()
        Try
            ' Every field is set, so the read-back checks compare against known values.
            Using Autor = UnAutorVO.Create(EnumTipoAutor.Colaborador, "Ana", "Empresa", UnaUriVO.Create("https://a.es"), UnaUriVO.Create("mailto:ana@a.es"), "Nota")
                Autor.XMLSaveFile(Fichero)
            End Using
            ' A fresh empty instance ensures the asserted values come only from the file.
            Using Leido = UnAutorVO.CreateNew()
                Leido.XMLOpenFile(Fichero)
                Assert.Equal("Ana", Leido.Nombre)
                Assert.Equal(EnumTipoAutor.Colaborador, Leido.TipoDeAutor)
                Assert.Equal("https://a.es", Leido.WebPersonal.ZUriGenerada)
            End Using
            Dim Texto As String = System.IO.File.ReadAllText(Fichero)
            ' Integer division keeps the first half; for example, 1000 characters keep 500, which
            ' cuts the XML mid-document.
            System.IO.File.WriteAllText(Fichero, Texto.Substring(0, Texto.Length \ 2), System.Text.Encoding.Unicode)
            Using Leido = UnAutorVO.CreateNew()
                ' ThrowsAny accepts any exception type the parser may raise.
                Assert.ThrowsAny(Of Exception)(Function() Leido.XMLOpenFile(Fichero))
            End Using
        Finally
            System.IO.File.Delete(Fichero)
        End Try
    End Sub

    ''' <summary>
    ''' Un directorio que no existe vale si las opciones lo permiten; uno vacío sigue rechazado
    ''' aunque sea oculto y los ocultos se permitan.
    ''' </summary>
    <Fact>
    Public Sub DirectorioStringValidationRule_RespetaCadaOpcion()
        ' A random name under the temp path gives each run its own base directory; CreateDirectory
        ' below creates it together with the child.
        Dim Base As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())
        Dim Oculto As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Base, ".oculto"))
        ' Or adds Hidden and keeps the existing attributes.
        Oculto.Attributes = Oculto.Attributes Or System.IO.FileAttributes.Hidden
        Try
            Using Regla As New DirectorioStringValidationRule(New OpcionesDeBusquedaVO With {.PermitirDirectoriosQueNoExistenEnDisco = True})
                ' This path under Base is never created.
                Assert.True(Regla.Validate(System.IO.Path.Combine(Base, "no existe")).IsValid)
            End Using
            Using Regla As New DirectorioStringValidationRule(New OpcionesDeBusquedaVO With {.PermitirDirectoriosVacios = False, .PermitirDirectoriosOcultos = True})
                Assert.False(Regla.Validate(Oculto.FullName).IsValid)
            End Using
        Finally
            ' The recursive delete also removes the hidden child.
            System.IO.Directory.Delete(Base, True)
        End Try
    End Sub

End Class
