Imports System.Globalization
Imports System.IO
Imports Dll_ColorearCodigo2022.LayerAccesoDatos
Imports Dll_Wpf_UC_Libreria_2020.Util
Imports Dll_Wpf_UC_Libreria_2020.Util.Enumeraciones
Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter

Namespace LayerModelo.VbNet

    ''' <summary>
    ''' Colors one line of Visual Basic. The indentation is counted, the rest is split into typed
    ''' words, and each word is written back as a span or as bare text.
    ''' </summary>
    Friend Class UnaLineaVb_Cqs
        Inherits ClaseBaseCqs

#Region "Constructor y fabrica propia"

        ''' <summary>
        ''' Fábrica propia
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As UnaLineaVb_Cqs
            Return New UnaLineaVb_Cqs()
        End Function


        ''' <summary>
        ''' Fábrica con un valor para la propiedad
        ''' </summary>
        ''' <param name="paramTextoOriginal">Texto que contiene el Código a colorear</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Create(paramTextoOriginal As String) As UnaLineaVb_Cqs
            Return New UnaLineaVb_Cqs(paramTextoOriginal)
        End Function

        ''' <summary>
        ''' Evitamos el constructor por defecto
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Constructor usando el trabajo de la clase padre.
        ''' </summary>
        ''' <param name="paramTextoOriginal">Texto que contiene el Código ha colorear (guardado) 
        ''' en la propiedad <cref>TextoOriginal</cref></param>
        ''' <remarks></remarks>
        Public Sub New(paramTextoOriginal As String)
            MyBase.New(paramTextoOriginal)
        End Sub

#End Region

#Region "Metodos Privados"

        ''' <summary>
        ''' Contar los espacios en blanco de identación, si los hubiera. 
        ''' Para poder colocar la margen izquierda del Código vb.net que voy a colorear</summary>
        ''' <param name="paramTextoLinea">Una linea del Código que va hacer coloreada</param>
        ''' <returns>Numero entero</returns>
        ''' <remarks></remarks>
        Private Shared Function ContarLosEspaciosDeIdentacion(paramTextoLinea As String) As Integer
            ' Null or empty gives 0. Only leading " " characters are counted, not tabs. For
            ' example, "    Dim x" gives 4, and the count stops at the first non-space.
            If String.IsNullOrEmpty(paramTextoLinea) Then Return 0
            Dim salida As Integer = 0
            Dim procesoTerminado As Boolean = False
            Do Until paramTextoLinea.Length = 0 OrElse procesoTerminado
                If paramTextoLinea.StartsWith(" ") = True Then
                    paramTextoLinea = paramTextoLinea.Remove(0, 1)
                    salida = salida + 1
                Else
                    procesoTerminado = True
                End If
            Loop
            Return salida
        End Function

        ''' <summary>
        ''' Hace el trabajo de colorear el codigo vb.net.
        ''' Lee cada texto que va estre los espacios en blanco (una o mas palabras).
        ''' Mira si es una palabra reservada del lenguaje vb.net
        ''' despues trata el resto de elementos como textos normales 
        ''' o caracteres que no son palabras (paréntesis, Punto, etc etc)
        ''' Las palabras las coloca en una lista.
        ''' Cuando han sido analizadas las coloca otra vez en el código
        ''' pero con las etiquetas de color necesarias para verlas en la página.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function HacerElTrabajoAnalisisLinea(paramTextoUnaLinea As String) As List(Of UnaPalabraInfoVb)

            ' An empty list makes WriteColoreado write only the indentation padding.
            If String.IsNullOrEmpty(paramTextoUnaLinea) Then Return New List(Of UnaPalabraInfoVb)

            ' Leer las palabras que no son reservadas del vb.net
            Dim salida As New List(Of UnaPalabraInfoVb)
            ' creo un contador por si tengo que colocar espacios en blanco al final de linea despues de la identación.
            Dim contadorEspacios As Integer = 0

            'Saco los espacios en blanco del principio de la linea y los cuento
            Dim procesoTerminado As Boolean = False
            ' The indentation is stripped here because WriteColoreado writes it back from the
            ' count made by ContarLosEspaciosDeIdentacion. Leaving it in would double it.
            Do Until paramTextoUnaLinea.Length = 0 OrElse procesoTerminado
                If paramTextoUnaLinea.StartsWith(Constantes.UN_ESPACIO) Then
                    paramTextoUnaLinea = paramTextoUnaLinea.Remove(0, 1)
                    contadorEspacios = contadorEspacios + 1
                Else
                    procesoTerminado = True
                End If
            Loop

            ' compruebo si la linea solo tiene espacios
            If paramTextoUnaLinea.Length = 0 Then
                ' A line of only spaces becomes one None word with empty text, so the output is
                ' just the padding.
                Dim info As New UnaPalabraInfoVb With {.TipoPalabrasEnum = TipoPalabrasE.None, .Palabra = paramTextoUnaLinea}
                'Agrego la entidad devuelta
                salida.Add(info)
                Return salida
            End If

            '' Control de Entidades.
            paramTextoUnaLinea = ConvertEntidades.MontarTextoParaNodoXml(paramTextoUnaLinea)
            ' Entities are converted before the comment checks, so those checks see the converted
            ' text. That is why the XML comment check below accepts both "<!--" and "&#60;!--".
            paramTextoUnaLinea = ConvertEntidades.CaracterToEntidad(paramTextoUnaLinea, EConvertir.Automatico, EEntidades.CS)
            '' Busco un comentario en XML (estandar microsoft)
            If paramTextoUnaLinea.StartsWith(Constantes.UN_COMENTARIO_Vb_XML) Then
                Dim info As New UnaPalabraInfoVb With {.TipoPalabrasEnum = TipoPalabrasE.ComentarioXml, .Palabra = paramTextoUnaLinea}
                'Agrego la entidad devuelta
                salida.Add(info)
                Return salida
            End If

            '' Busco un comentario en XML (estandar XML)
            If (paramTextoUnaLinea.StartsWith("<!--") AndAlso paramTextoUnaLinea.EndsWith("-->")) _
                OrElse
                (paramTextoUnaLinea.StartsWith("&#60;!--") AndAlso paramTextoUnaLinea.EndsWith("--&#62;")) Then
                Dim info As New UnaPalabraInfoVb With {.TipoPalabrasEnum = TipoPalabrasE.ComentarioXml, .Palabra = paramTextoUnaLinea}
                'Agrego la entidad devuelta
                salida.Add(info)
                Return salida
            End If

            '' Busco un comentario en .net
            If paramTextoUnaLinea.StartsWith("'") OrElse paramTextoUnaLinea.StartsWith("'") Then
                ' The whole rest of the line becomes one comment word. A comment is only found
                ' here when it starts the line; a comment after code goes through the word
                ' analyser.
                Dim info As New UnaPalabraInfoVb With {.TipoPalabrasEnum = TipoPalabrasE.ComentarioNormal, .Palabra = paramTextoUnaLinea}
                'Agrego la entidad devuelta
                salida.Add(info)
                Return salida
            End If

            'Saco las palabras del texto PasadoBrutoAnalizar
            Dim unaPalabra As String
            ' Each element is analysed in order. The list keeps the order of the line, and
            ' WriteColoreado relies on that order.
            Dim elementos As New CadenaToPalabraConComillasEnumerable(paramTextoUnaLinea)

            ' One analyser serves the whole line and is disposed when the line is done.
            Using analizaCqs As AnalizaUnaPalabraCqs = AnalizaUnaPalabraCqs.CreateNew()
                For Each unaPalabra In elementos
                    Dim info As UnaPalabraInfoVb
                    info = analizaCqs.AnalizaPalabra(unaPalabra)
                    salida.Add(info)
                Next
            End Using

            Return salida
        End Function

        ''' <summary>
        ''' Pasar a una variable string el código vb.net, con los nodos <span><span/> respectivos
        ''' </summary>
        ''' <param name="paramListaPalabrasDeLaLinea">Listado con todas las palabras que hemos leido del Código vb.net</param>
        ''' <returns>String con el Código vb.net leido y metido dentro de las spans con los colores de la paleta de colores</returns>
        ''' <remarks></remarks>
        Private Shared Function WriteColoreado(paramEspaciosEnBlancoDeIdentacion As Integer,
                                        paramListaPalabrasDeLaLinea As List(Of UnaPalabraInfoVb)) As String
            ' Writes the line as HTML. Words whose configured color equals ColorNegro are written
            ' without a span, which keeps the markup short.
            Dim salida As String
            Dim listaOrdenadaSegunClases As New List(Of UnaPalabraInfoVb)
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                '' Inicializador de texto por si tuviera espacios en blanco al principio del código (identación)
                sw.Write("{0}", String.Empty.PadRight(paramEspaciosEnBlancoDeIdentacion))
                Dim colorLocal = GlobalAccesoColores.GlobalColoresDisponibles
                For Each unaPalabra As UnaPalabraInfoVb In paramListaPalabrasDeLaLinea
                    ' Every kind must have a Case. A TipoPalabrasE value not listed here reaches
                    ' Case Else and throws, so a new kind needs a branch here.
                    Select Case unaPalabra.TipoPalabrasEnum
                        '' No se quieren visualizar en las etiquetas span
                        Case TipoPalabrasE.None
                            '' Si son espacios, que se peguen
                            sw.Write(unaPalabra.WriteUnaPalabra())

                        '' Si son color HexAzul
                        Case TipoPalabrasE.PalabraClave
                            ' The span format is shared with AuxColorearXml in ColorearXamlCqs.
                            ' The replacements below depend on the text "style = " it contains.
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        '' Si son color azul pero que tengo que controlar su color por si lo quiero cambiar a negro.
                        Case TipoPalabrasE.PalabraClaveDeControl
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        '' Si son color negro
                        Case TipoPalabrasE.PalabraClaveOperador
                            ' When the operator color equals ColorNegro, the word is written bare
                            ' with no span.
                            If colorLocal.ColorVbNetPalabraClaveOperador = colorLocal.ColorNegro Then
                                sw.Write(unaPalabra.WriteUnaPalabra())
                            Else
                                sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)
                            End If
                        '' Si son Verde pero no los quiero cambiar.
                        Case TipoPalabrasE.ComentarioNormal
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra.Replace("=", "&#61;"))

                        '' Si son Verde pero no los quiero cambiar.
                        Case TipoPalabrasE.ComentarioXml
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra.Replace("=", "&#61;"))

                        '' Si son color negro
                        Case TipoPalabrasE.ParentesisApertura
                            If colorLocal.ColorVbNetParentesisApertura = colorLocal.ColorNegro Then
                                sw.Write(unaPalabra.WriteUnaPalabra())
                            Else
                                sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)
                            End If
                        '' Si son color negro
                        Case TipoPalabrasE.ParentesisCierre
                            If colorLocal.ColorVbNetParentesisCierre = colorLocal.ColorNegro Then
                                sw.Write(unaPalabra.WriteUnaPalabra())
                            Else
                                sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)
                            End If
                        '' Si son color HexAzul
                        Case TipoPalabrasE.TextoEntreComillas
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra.Replace("=", "&#61;"))

                        '' Si son color negro
                        Case TipoPalabrasE.TextoNormal
                            If colorLocal.ColorVbNetTextoNormal = colorLocal.ColorNegro Then
                                sw.Write(unaPalabra.WriteUnaPalabra())
                            Else
                                sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)
                            End If
                        '' Si son color negro
                        Case TipoPalabrasE.UnaComillaDoble
                            If colorLocal.ColorVbNetUnaComillaDoble = colorLocal.ColorNegro Then
                                sw.Write(unaPalabra.WriteUnaPalabra())
                            Else
                                sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)
                            End If
                        ' Punctuation, spaces and entities are always written bare. Their trailing
                        ' space was already left out by WriteUnaPalabra.
                        Case TipoPalabrasE.UnPunto
                            sw.Write(unaPalabra.WriteUnaPalabra())

                        Case TipoPalabrasE.UnaComa
                            sw.Write(unaPalabra.WriteUnaPalabra())

                        Case TipoPalabrasE.UnEspacio
                            sw.Write(unaPalabra.WriteUnaPalabra())

                        Case TipoPalabrasE.UnaEntidad
                            sw.Write(unaPalabra.WriteUnaPalabra())

                        Case TipoPalabrasE.Html5Etiqueta
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        Case TipoPalabrasE.Html5Atributo
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        Case TipoPalabrasE.Html5Evento
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        Case TipoPalabrasE.JavastriptEtiqueta
                            sw.Write("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(unaPalabra.TipoPalabrasEnum), unaPalabra.WriteUnaPalabra)

                        Case Else
                            ' Reached by any kind not listed above, such as the Xaml kinds.
                            Throw New Dll_Wpf_UC_Libreria_2020.Util.Enumeraciones.EnumeracionElseException2020(unaPalabra.TipoPalabrasEnum)
                    End Select

                Next
                sw.Flush()
                salida = sw.ToString()

                ' Arreglo cagadas ... 
                salida = salida.Replace(" .", ".")
                salida = salida.Replace(" ,", ",")
                salida = salida.Replace(" (", "(")
                salida = salida.Replace(" )", ")")
                salida = salida.Replace(" [", "[")
                salida = salida.Replace(" ]", "]")
                ' Order matters here. First every space around "=" is removed, then exactly one is
                ' added on each side. So "x  =1" and "x= 1" both become "x = 1", and "style = " in
                ' the span markup survives unchanged. Swapping these steps would leave double
                ' spaces.
                salida = salida.Replace("  =", "=")
                salida = salida.Replace(" =", "=")
                salida = salida.Replace("= ", "=")
                salida = salida.Replace("=", " = ")
                ' Rejoins ">=" after the step above. For example, "a >= b" passes through "a > =
                ' b" and returns to "a >= b".
                salida = salida.Replace("> =", ">=")

                ' The trailing space sits inside the span when the colored word is followed by
                ' punctuation. For example, "<span ...>Dim </span>(" becomes "<span
                ' ...>Dim</span>(".
                salida = salida.Replace(" </span>.", "</span>.")
                salida = salida.Replace(" </span>,", "</span>,")
                salida = salida.Replace(" </span>(", "</span>(")
                salida = salida.Replace(" </span>)", "</span>)")
                salida = salida.Replace(" </span>[", "</span>[")
                salida = salida.Replace(" </span>]", "</span>]")
            End Using

            Return salida
        End Function

#End Region

#Region "Metodos Protegidos"

        ''' <summary>
        ''' Ejecutar los dos métodos privados y dejar el trabajo terminado
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExecuteOperacion()

            '' 1º Contar los espacios de identación que tenga el código vb.net (si los hubiera)
            Dim espacios As Integer = ContarLosEspaciosDeIdentacion(TextoOriginal)

            '' 2º pasar la linea a un List(Of UnaPalabraInfoVb)
            Dim palabras = HacerElTrabajoAnalisisLinea(TextoOriginal)

            '' 3º volcar el array de UnaPalabraInfoVb a la variable String para la salida del código
            MyBase.SetTextoColoreado = WriteColoreado(espacios, palabras)
        End Sub

#End Region

#Region "Dispose del patron de diseño IDisposable"

        ''' <summary>
        ''' Destructor
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The base class's IsDisposed guards against repeated calls. The base Dispose is
            ' reached only on an explicit Dispose, not from the finalizer path.
            If Not IsDisposed Then
                If paramQuienMeLLama Then
                    ' Libero recursos no administrados explícitamente
                    LiberarRecursosNoAdministrados()

                    ' Libero recursos administrados al llamar explícitamente
                    ' Libero memoria de los recursos administrados

                    ' Libero la llamada a la clase padre
                    MyBase.Dispose(True)
                Else
                    LiberarRecursosNoAdministrados()
                End If
            End If

        End Sub

        Private Sub LiberarRecursosNoAdministrados()

        End Sub

#End Region

    End Class

End Namespace
