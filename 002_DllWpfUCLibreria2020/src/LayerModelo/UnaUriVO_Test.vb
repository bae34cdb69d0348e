' Builds a plain-text report that exercises UnaUriVO from start to finish. It constructs an
' instance with fixed values and writes its XML text, then saves it through a save dialog. It
' resets the instance and writes the emptied XML, then reopens through an open dialog and writes
' what was read. The writer collects every step, and its text, ending with an /Eof marker, becomes
' the function's result.
Namespace LayerModelo

    Public Class UnaUriVO_Test

        Public Function Test() As String

            Using parWriter As New IO.StringWriter

                parWriter.WriteLine("Test de la clase : {0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                ' The date and time parts follow the current culture and are joined by a literal
                ' T.
                parWriter.WriteLine("Fecha del Test   : {0}T{1}", Now.ToShortDateString, Now.ToLongTimeString)

                parWriter.Write("Instanciando la clase ... ")
                Dim prueba As New UnaUriVO("Uri generada", "dirección salida", "DireccionLLegada", ETipoDireccion.Relativa)
                parWriter.WriteLine(" Ok")

                parWriter.WriteLine("Valores")
                parWriter.WriteLine(prueba.XMLToCadena)

                parWriter.Write("Iniciando grabación en disco ... ")
                prueba.XMLSaveFileDialog()
                parWriter.WriteLine(" Ok")

                parWriter.Write("Vaciando objeto  ... ")
                prueba.Reset()
                parWriter.WriteLine(" Ok")
                parWriter.WriteLine("Valores del objeto vacío")
                parWriter.WriteLine(prueba.XMLToCadena)

                parWriter.Write("Leyendo disco  ... ")
                prueba.XMLOpenFileDialog()
                parWriter.WriteLine(" Ok")

                parWriter.WriteLine("Valores leídos")
                parWriter.WriteLine(prueba.XMLToCadena)

                parWriter.WriteLine("/Eof")
                parWriter.Flush()

                Test = parWriter.ToString

            End Using

        End Function

    End Class

End Namespace
