' Runs a manual round trip on a UnAutorVO and returns a text report of each step. It builds an
' author with sample values and prints its XML. It saves the author through a save dialog, empties
' it, and reloads it through an open dialog. It then prints its Dublin Core list and both meta
' outputs.
Namespace LayerModelo
Public Class UnAutorVO_Test

    Public Sub New()
    End Sub


    '''<summary>Test de la class </summary>
    Public Function Test() As String
        Using mi_SW As System.IO.StringWriter = New System.IO.StringWriter()
            mi_SW.WriteLine("Test de la clase : {0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
            mi_SW.WriteLine("Fecha del Test   : {0}T{1}", Now.ToShortDateString(), Now.ToLongTimeString())
            mi_SW.Write("Instanciando la clase ... ")

            Dim miAutor As UnAutorVO
            ' UnaUriVO.Create with one string stores it as both the generated and the arrival
            ' address, with an absolute address type.
            miAutor = New UnAutorVO(EnumTipoAutor.Autor,
                                    "Pedro Ruiz Gil",
                                    "Mi Casita SA",
                                    UnaUriVO.Create("Http://www.autor-ejemplo.example"),
                                    UnaUriVO.Create("mailto:administrador@autor-ejemplo.example"),
                                    "un gran programador senior")
            mi_SW.WriteLine(" Ok")
            mi_SW.WriteLine("Valores")
            mi_SW.WriteLine(miAutor.XMLToCadena)
            mi_SW.Write("Iniciando grabación en disco ... ")
            miAutor.XMLSaveFileDialog()
            mi_SW.WriteLine(" Ok")
            mi_SW.Write("Vaciando objeto  ... ")
            ' Emptying the object before reading means the values printed after the open dialog
            ' come from the chosen file, not from memory.
            miAutor.Reset()
            mi_SW.WriteLine(" Ok")
            mi_SW.WriteLine("Valores del objeto vacío")
            mi_SW.WriteLine(miAutor.XMLToCadena)

            mi_SW.Write("Leyendo disco  ... ")
            miAutor.XMLOpenFileDialog()
            mi_SW.WriteLine(" Ok")
            mi_SW.WriteLine("Valores leídos")
            mi_SW.WriteLine(miAutor.XMLToCadena)

            mi_SW.WriteLine("Pruebas [ToListaDeValoresDublinCore] ")
            mi_SW.WriteLine(miAutor.ToListaDeValoresDublinCore)

            mi_SW.WriteLine("Pruebas [ToMeta] ")
            mi_SW.WriteLine(miAutor.ToMeta(True))

            mi_SW.WriteLine("Pruebas [ToMetaDublinCore] ")
            mi_SW.WriteLine(miAutor.ToMetaDublinCore(True))

            mi_SW.WriteLine("/Eof")
            mi_SW.Flush()
            Return mi_SW.ToString
        End Using
    End Function


End Class
End Namespace
