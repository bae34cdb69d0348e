Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Dll_ColorearCodigo2022.LayerAccesoDatos
Imports Dll_ColorearCodigo2022.LayerModelo.VbNet
Imports Dll_ColorearCodigo2022.LayerModelo.Xhtml.Etiquetas
Imports Dll_Wpf_UC_Libreria_2020.Util.UtilConverter

Namespace LayerModelo

    ''' <summary>
    ''' Colors a whole XAML text, tag by tag, and wraps the result in a pre block. Problems come
    ''' back as readable text in the result, not as exceptions.
    ''' </summary>
    Public Class ColorearXamlCqs
        Inherits ClaseBaseCqs

#Region "Constructor y fabrica propia"

        ''' <summary>
        ''' Fábrica propia
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CreateNew() As ColorearXamlCqs
            Return New ColorearXamlCqs()
        End Function


        ''' <summary>
        ''' Fábrica con un valor para la propiedad
        ''' </summary>
        ''' <param name="paramTextoOriginal">Texto que contiene el Código a colorear</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Create(paramTextoOriginal As String) As ColorearXamlCqs
            Return New ColorearXamlCqs(paramTextoOriginal)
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
        ''' Hace el trabajo de colorear el codigo xaml
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function HacerElTrabajo(paramTextoOriginal As String) As String

            ' Every exception below, including the explicit ones, is caught and turned into error
            ' text. That text is returned as if it were the colored result.
            Try

                '' Propuesta:
                '' 1º Encontrar un tag y lo guardo (inicio y final). Text_2
                '' 2º Text_1 guardo el texto antes de encontrar esa etiqueta.
                '' 3º Text_3 guardo el texto despues de encontrar esa etiqueta.
                '' 2º Pongo los colores en la etiqueta de inicio (nombre y attr)
                '' 3º Pongo los colores en los atributos (clave=valor)
                '' 4º Pongo los colores en el Text_2
                '' 5º IGUAL_3_Y_4 > Hay más atributos
                '' 5º Repito el paso 1 con el Text_3
                '' 6º Cuando no haya más tags, en Text_3, le quito las entidades y le pongo colores
                '' 7º Lo uno

                'Estas reglas no son validas...
                '
                'El texto puede no traer etiquetas y me lo cargo si meto NodoXml (salta catch)
                'La el caso de las comillas 'dobles simples que hay en el cs, vb, js
                'estan mal capadas <span style="color"> esto esta mal
                '<span style = {0}color:     #{1}       {0}        >
                'No acepta los espacios demas dentro de un atributo.
                If String.IsNullOrWhiteSpace(paramTextoOriginal) Then
                    ' Empty or whitespace input returns error text with the same header as the
                    ' catch block, instead of throwing.
                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("----")
                        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                        sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                        sw.WriteLine("Problemas al colorear un texto Xaml.")
                        sw.WriteLine("El Texto original (XAML) que tengo que colorear no existe, esta vacío.")
                        sw.Flush()
                        Return sw.ToString
                    End Using
                End If

                Dim textoHechoTrabajo As String = String.Empty
                Dim textoPasadoSinTrabajar As String = paramTextoOriginal

                ' Each pass handles the text before the first tag, then the tag itself, then
                ' continues with the text after it. When nothing follows the tag, the loop ends.
                Do While textoPasadoSinTrabajar.Length > 0

                    '' 1º > Encontrar un tag y guardarlo en un nodoXml para ser leido. Text_2
                    Dim unaEtiquetaCqs As New Una_01LocalizarPrimeraEtiquetaEnTexto(textoPasadoSinTrabajar)
                    unaEtiquetaCqs.ExecuteOperacion()

                    '' T1º > Si existe texto previo lo guardo.
                    If unaEtiquetaCqs.ExisteTexto_1_AntesDeLaEtiqueta() Then
                        Dim texto_001 As String = unaEtiquetaCqs.Texto_1_AntesDeLaEtiqueta
                        ' Whitespace between tags is copied without a span, which keeps the line
                        ' breaks and indentation.
                        If String.IsNullOrWhiteSpace(texto_001) Then
                            '' No hay nada que colorear solo texto vacío.
                            textoHechoTrabajo += texto_001
                        Else
                            ' Separo el texto inicial que tuviera
                            Dim textoRecortado As String = texto_001.TrimStart()
                            ' Surrounding whitespace is split off so only the visible text is
                            ' wrapped. For example, "  Hola \n" gives "  ", then "Hola" colored,
                            ' then " \n".
                            Dim textoSepardorInicio As Integer = texto_001.Length - textoRecortado.Length
                            Dim separadorIncio As String = texto_001.Substring(0, textoSepardorInicio)
                            texto_001 = texto_001.Remove(0, textoSepardorInicio)
                            ' Separo el texto final que tuviera
                            Dim textoRecortadoFin As String = texto_001.TrimEnd
                            Dim textoSeparadorFin As Integer = texto_001.Length - textoRecortadoFin.Length
                            ' The start is the trimmed length and the length is the removed count,
                            ' so this takes exactly the trailing whitespace.
                            Dim separadorFin As String = texto_001.Substring(textoRecortadoFin.Length, textoSeparadorFin)

                            textoRecortadoFin = AuxToEntidadesXml(textoRecortadoFin)
                            textoRecortadoFin = AuxColorearXml(TipoPalabrasE.XamlTexto, textoRecortadoFin)
                            textoHechoTrabajo += separadorIncio
                            textoHechoTrabajo += textoRecortadoFin
                            textoHechoTrabajo += separadorFin

                        End If
                    End If

                    '' Compruebo si existe una etiqueta Xhtml
                    '' T2º > Es comentario? Si > entonces... Coloreo entidades y salgo. Es el final
                    If unaEtiquetaCqs.ExisteTexto_2_ExisteLaEtiqueta() Then
                        Dim texto_002_EtiquetaConAngulitos As String = unaEtiquetaCqs.Texto_2_EtiquetaConAngulitos

                        ' A comment becomes one span and is not parsed further, so an "=" or quote
                        ' inside it is ignored.
                        If texto_002_EtiquetaConAngulitos.TrimStart.StartsWith("<!--") Then
                            '' Es un xhtml comentario...
                            texto_002_EtiquetaConAngulitos = AuxToEntidadesXml(texto_002_EtiquetaConAngulitos)
                            texto_002_EtiquetaConAngulitos = AuxColorearXml(TipoPalabrasE.XamlComentario, texto_002_EtiquetaConAngulitos)
                            textoHechoTrabajo += texto_002_EtiquetaConAngulitos
                        Else
                            '' Busco un igual
                            Dim localizarIgualInt As Integer = texto_002_EtiquetaConAngulitos.IndexOf("="c)
                            If localizarIgualInt < 0 Then
                                '' Busco un cierre ">" sin haber buscado un igual ... redundante
                                '' <Color />
                                '' <Label />
                                '' Quito un caracter de apertura y si tengo una barra inclinada o cierre entonces lo saco
                                Dim textoApertura As String = texto_002_EtiquetaConAngulitos.Substring(0, 1) ' siempre estoy trabajando con un <
                                texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(0, 1)
                                ' Vale ya no tengo ninguna "<" asi que quitar la parte final que ¿puede o no? tener algo obligatoriamente...
                                Dim textoCierre As String = ">"
                                ' "/>" must be tested before ">", since it also ends with ">". For
                                ' example, "<Label />" gives "<", "Label " and "/>", and "</Grid>"
                                ' gives "<", "/Grid" and ">".
                                If texto_002_EtiquetaConAngulitos.EndsWith("/>") Then
                                    textoCierre = "/>"
                                    '' Tengo que quitar los dos caracteres />
                                    texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(texto_002_EtiquetaConAngulitos.Length - 2, 2)
                                End If
                                If texto_002_EtiquetaConAngulitos.EndsWith(">") Then
                                    '' Tengo que quitar los dos caracteres /> o > 
                                    texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(texto_002_EtiquetaConAngulitos.Length - 1, 1)
                                End If

                                Dim textoEtiqueta As String = texto_002_EtiquetaConAngulitos

                                '' Toco cada uno de los cachitos
                                textoApertura = AuxToEntidadesXml(textoApertura)
                                textoApertura = AuxColorearXml(TipoPalabrasE.XamlAngulitos, textoApertura)

                                '' Toco cada uno de los cachitos
                                textoEtiqueta = AuxToEntidadesXml(textoEtiqueta)
                                textoEtiqueta = AuxColorearXml(TipoPalabrasE.XamlEtiqueta, textoEtiqueta)

                                '' Toco cada uno de los cachitos
                                textoCierre = AuxToEntidadesXml(textoCierre)
                                textoCierre = AuxColorearXml(TipoPalabrasE.XamlAngulitos, textoCierre)
                                '' Lo añado en el parcial de la linea
                                textoHechoTrabajo += textoApertura
                                textoHechoTrabajo += textoEtiqueta
                                textoHechoTrabajo += textoCierre
                            End If

                            ' This is a separate If rather than an Else, but the first branch
                            ' never changes localizarIgualInt, so only one of the two runs.
                            If localizarIgualInt >= 0 Then
                                '' Busco los textos de inicio de la etiqueta, nombre..., etc...
                                '' <Color Clave="Valor" />
                                Dim textoSeparador As String = texto_002_EtiquetaConAngulitos.TrimStart
                                Dim textoSeparadorInt As Integer = texto_002_EtiquetaConAngulitos.Length - textoSeparador.Length
                                Dim textoSeparadorLoco = texto_002_EtiquetaConAngulitos.Substring(0, textoSeparadorInt)
                                ' añado el texto si existe
                                If textoSeparadorLoco.Length > 0 Then
                                    textoHechoTrabajo += textoSeparadorLoco
                                    ' Vale ya tengo añadido el texto que tuviera
                                    texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Substring(textoSeparadorInt)
                                End If

                                If texto_002_EtiquetaConAngulitos.Length = 0 Then
                                    Throw New Exception("Control paranoico, si el código llega aquí tiene que haber una etiqueta y por lo menos un atributo")
                                End If

                                ' Busco el nombre de la etiqueta con el primer espacio en blanco. Y los atributos
                                Dim localizarEspacioInt As Integer = texto_002_EtiquetaConAngulitos.IndexOf(" "c)
                                If localizarEspacioInt < 0 Then
                                    Throw New Exception("Control paranoico, si el código llega aquí tiene que haber una etiqueta y por lo menos un atributo")
                                End If

                                Dim textoApertura As String = texto_002_EtiquetaConAngulitos.Substring(0, 1) ' siempre estoy trabajando con un <
                                ' Math.Max keeps the length from going negative. For example, in
                                ' "<Color Clave="Valor" />" the space is at 6, so the name is
                                ' Substring(1, 5), which is "Color".
                                Dim textoNombreEtiqueta As String = texto_002_EtiquetaConAngulitos.Substring(1, Math.Max(localizarEspacioInt - 1, 0))
                                ' The remainder keeps its leading space, which the attribute loop
                                ' writes back uncolored.
                                texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(0, localizarEspacioInt)

                                Dim textoCierre As String = ">"

                                ' After this step and the next, the example becomes "
                                ' Clave="Valor" " with "/>" kept in textoCierre.
                                If texto_002_EtiquetaConAngulitos.EndsWith("/>") Then
                                    textoCierre = "/>"
                                    '' Tengo que quitar los dos caracteres />
                                    texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(texto_002_EtiquetaConAngulitos.Length - 2, 2)
                                End If
                                If texto_002_EtiquetaConAngulitos.EndsWith(">") Then
                                    '' Tengo que quitar los dos caracteres /> o > 
                                    texto_002_EtiquetaConAngulitos = texto_002_EtiquetaConAngulitos.Remove(texto_002_EtiquetaConAngulitos.Length - 1, 1)
                                End If

                                Dim textoEtiquetaConAtributos As String = texto_002_EtiquetaConAngulitos

                                '' Toco cada uno de los cachitos
                                textoApertura = AuxToEntidadesXml(textoApertura)
                                textoApertura = AuxColorearXml(TipoPalabrasE.XamlAngulitos, textoApertura)

                                '' Toco cada uno de los cachitos
                                textoNombreEtiqueta = AuxToEntidadesXml(textoNombreEtiqueta)
                                textoNombreEtiqueta = AuxColorearXml(TipoPalabrasE.XamlEtiqueta, textoNombreEtiqueta)

                                '' Anexo los textos de la etiqueta de apertura e inicio
                                textoHechoTrabajo += textoApertura
                                textoHechoTrabajo += textoNombreEtiqueta

                                '' Vale ya tengo añadido el texto
                                Do While textoEtiquetaConAtributos.Length > 0
                                    ' Entro a buscar los atributos
                                    ' Caso 1: name, =='=', value completos
                                    ' <Color Clave="Valor" Add="Add" />

                                    ' Localizar el texto previo al inicio del 'clave'
                                    textoSeparador = textoEtiquetaConAtributos.TrimStart
                                    ' Whitespace before each key is written back uncolored so the
                                    ' original spacing between attributes is kept.
                                    textoSeparadorInt = textoEtiquetaConAtributos.Length - textoSeparador.Length
                                    textoSeparadorLoco = textoEtiquetaConAtributos.Substring(0, textoSeparadorInt)

                                    ' añado el texto si existe
                                    If textoSeparadorLoco.Length > 0 Then
                                        textoHechoTrabajo += textoSeparadorLoco
                                        ' Vale ya tengo añadido el texto que tuviera
                                        textoEtiquetaConAtributos = textoEtiquetaConAtributos.Substring(textoSeparadorInt)
                                    End If

                                    ' Whitespace left before the closing bracket ends the loop
                                    ' once it has been written.
                                    If textoEtiquetaConAtributos.Length = 0 Then Exit Do

                                    ' Localizo nuevamente el signo de igual
                                    localizarIgualInt = textoEtiquetaConAtributos.IndexOf("="c)
                                    If localizarIgualInt < 0 Then
                                        Throw New Exception("Control paranoico, si el código llega aquí tiene que haber por lo menos un atributo")
                                    End If

                                    'vale, vale ya tengo la clave, el igual hasta el inicio...
                                    Dim textoClaveAtributo As String = textoEtiquetaConAtributos.Substring(0, localizarIgualInt)
                                    Dim textoIgualAtributo As String = textoEtiquetaConAtributos.Substring(localizarIgualInt, 1)

                                    ' Busco el valor en la cadena del atributo a partir del cierre de comillas
                                    Dim primerComillaInt As Integer = textoEtiquetaConAtributos.IndexOf(""""c, localizarIgualInt)
                                    Dim segundoComillaInt As Integer = textoEtiquetaConAtributos.IndexOf(""""c, primerComillaInt + 1)
                                    ' Longitud: Siempre uno mas de lo que el compilador piensa
                                    Dim longitudInt As Integer = (segundoComillaInt - primerComillaInt) + 1
                                    ' A missing closing quote makes the second index -1, so the
                                    ' length goes negative and this throws. The catch then turns
                                    ' it into error text.
                                    If longitudInt < 0 Then
                                        Throw New ArgumentException("este texto xaml esta muy mal formado. las etiquetas no tiene sentido")
                                    End If
                                    Dim textoValorAtributo As String = textoEtiquetaConAtributos.Substring(primerComillaInt, longitudInt)

                                    ' A prefix such as "x:Name" is split into "x", ":" and "Name".
                                    ' The test uses > 0, so a key that starts with ":" is not
                                    ' split.
                                    Dim localizar_2_PosPosibleinicio As Integer = textoClaveAtributo.IndexOf(":"c)
                                    If localizar_2_PosPosibleinicio > 0 Then
                                        ' Tengo un espacio: name="Cosa:Con:Puntos:Y_Cosas"

                                        ' tengo un espacio: Caso3tag="Green"
                                        ' No quiero entidades
                                        Dim textoClaveAtributo_1 As String = textoClaveAtributo.Substring(0, localizar_2_PosPosibleinicio)
                                        Dim textoIgualAtributo_2 As String = textoClaveAtributo.Substring(localizar_2_PosPosibleinicio, 1)
                                        Dim textoValorAtributo_3 As String = textoClaveAtributo.Substring(localizar_2_PosPosibleinicio + 1)

                                        textoClaveAtributo_1 = AuxToEntidadesXml(textoClaveAtributo_1)
                                        textoClaveAtributo_1 = AuxColorearXml(TipoPalabrasE.XamlAtributoClave, textoClaveAtributo_1)

                                        textoIgualAtributo_2 = AuxToEntidadesXml(textoIgualAtributo_2)
                                        textoIgualAtributo_2 = AuxColorearXml(TipoPalabrasE.XamlAtributoSeparador, textoIgualAtributo_2)

                                        textoValorAtributo_3 = AuxToEntidadesXml(textoValorAtributo_3)
                                        textoValorAtributo_3 = AuxColorearXml(TipoPalabrasE.XamlAtributoClave, textoValorAtributo_3)

                                        ' Vuelvo a montar el nombre de la clave
                                        textoClaveAtributo = textoClaveAtributo_1 & textoIgualAtributo_2 & textoValorAtributo_3

                                    Else
                                        '' No tengo nada que localizar
                                        ' name="Cosa"
                                        ' No quiero entidades

                                        textoClaveAtributo = AuxToEntidadesXml(textoClaveAtributo)
                                        textoClaveAtributo = AuxColorearXml(TipoPalabrasE.XamlAtributoClave, textoClaveAtributo)


                                    End If

                                    textoIgualAtributo = AuxToEntidadesXml(textoIgualAtributo)
                                    textoIgualAtributo = AuxColorearXml(TipoPalabrasE.XamlAtributoSeparador, textoIgualAtributo)

                                    textoValorAtributo = AuxToEntidadesXml(textoValorAtributo)
                                    ' The value is colored with the same kind as the "=" sign.
                                    textoValorAtributo = AuxColorearXml(TipoPalabrasE.XamlAtributoSeparador, textoValorAtributo)

                                    '' añado los cachos de clave y valor coloreados...
                                    textoHechoTrabajo += textoClaveAtributo
                                    textoHechoTrabajo += textoIgualAtributo
                                    textoHechoTrabajo += textoValorAtributo

                                    ' Elimino el contenido ya leido
                                    textoEtiquetaConAtributos = textoEtiquetaConAtributos.Substring(segundoComillaInt + 1)
                                Loop

                                '' Toco cada uno de los cachitos
                                textoCierre = AuxToEntidadesXml(textoCierre)
                                ' The closing "/>" or ">" is written only after all attributes.
                                textoCierre = AuxColorearXml(TipoPalabrasE.XamlAngulitos, textoCierre)
                                '' Lo añado en el parcial de la linea
                                textoHechoTrabajo += textoCierre
                            End If
                        End If
                    End If

                    ' T3º > Existe texto despues de la etiqueta?
                    ' Antes de continuar compruebo si hay texto anterior o posterior a la etiqueta
                    If unaEtiquetaCqs.ExisteTexto_3_DespuesDeLaEtiqueta Then
                        ' Importante asignar el texto nuevo-
                        ' sin el 1º de la etiqueta y el 2º texto previo...
                        textoPasadoSinTrabajar = unaEtiquetaCqs.Texto_3_DespuesDeLaEtiqueta
                    Else
                        '' Si no hay más tags el bucle DO WHILE terminará
                        textoPasadoSinTrabajar = String.Empty
                    End If

                Loop

                Return textoHechoTrabajo

            Catch ex As Exception

                ' The error text holds the local time, the method name and the whole input text,
                ' so its size grows with the input.
                Using sw As New StringWriter(CultureInfo.CurrentCulture)
                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F", CultureInfo.CurrentCulture))
                    sw.WriteLine("ERROR {0} > {1} > {2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("Problemas al colorear un texto Xaml.")
                    sw.WriteLine("----")
                    sw.WriteLine("Mensaje de error del sistema:")
                    If ex Is Nothing Then
                        sw.WriteLine("Problema, el valor de la excepción recibida es Null")
                    Else
                        If ex.GetType() Is Nothing Then
                            sw.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
                        Else
                            sw.WriteLine("GetType: [{0}]", ex.GetType().ToString())
                        End If
                        sw.WriteLine("Message: [{0}]", System.Net.WebUtility.HtmlEncode(ex.Message))
                    End If
                    sw.WriteLine("----")
                    sw.WriteLine("Datos del error")

                    sw.WriteLine("Texto pasado para colorear")
                    sw.WriteLine("Inicio Texto ----")
                    sw.WriteLine("------------------------------")
                    sw.WriteLine(System.Net.WebUtility.HtmlEncode(paramTextoOriginal))
                    sw.WriteLine("------------------------------")
                    sw.WriteLine("/Eof texto ----")

                    sw.WriteLine("/Eof mensaje del error")
                    sw.Flush()
                    Return sw.ToString
                End Using

            End Try

        End Function
        ''' <summary>
        ''' Each fragment is converted to entities before it is wrapped. Converting after wrapping
        ''' would encode the span tags themselves.
        ''' </summary>
        Private Shared Function AuxToEntidadesXml(paramTexto As String) As String
            '' Convierto el caracter de < a entidad para poder colorearlo
            Dim paramConvertir As EConvertir = EConvertir.Automatico Or EConvertir.NuevoConvert
            Return ConvertEntidades.CaracterToEntidad(paramTexto, paramConvertir, EEntidades.CS)
        End Function
        ''' <summary>
        ''' One span per fragment, with its color taken from FabricaColores for the given kind. The
        ''' format is the same one WriteColoreado uses.
        ''' </summary>
        Private Shared Function AuxColorearXml(paramColorTexto As TipoPalabrasE, paramTexto As String) As String
            Dim colorLocal = GlobalAccesoColores.GlobalColoresDisponibles
            Dim salida As String = String.Format("<span style = {0}color:#{1}{0}>{2}</span>", Constantes.COMILLAS_DOBLES, colorLocal.FabricaColores(paramColorTexto), paramTexto)
            Return salida
        End Function

#End Region

#Region "Metodos Protegidos"

        ''' <summary>
        ''' Ejecutar los dos métodos privados y dejar el trabajo terminado
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ExecuteOperacion()

            ' The pre element keeps the whitespace and line breaks in the browser. Error text from
            ' HacerElTrabajo also ends up inside it.
            Using sw As New StringWriter()

                sw.WriteLine("")
                sw.WriteLine("")
                sw.WriteLine("<!-- Inicio etiqueta PRE (Código XAML Coloreado con etiquetas span) -->")
                sw.WriteLine("<pre class={0}{1}{0}>", """", "Pre_Class")
                sw.WriteLine("")

                sw.WriteLine(HacerElTrabajo(MyBase.TextoOriginal))

                sw.WriteLine("")
                sw.WriteLine("</pre>")
                sw.WriteLine("<!-- /Eof etiqueta PRE -->")
                sw.WriteLine("")
                sw.Flush()

                MyBase.SetTextoColoreado = sw.ToString

            End Using

        End Sub

#End Region

#Region "Dispose del patron de diseño IDisposable"

        ''' <summary>
        ''' Destructor
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The base class's IsDisposed guards against repeated calls. The base Dispose runs
            ' only on an explicit call.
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
