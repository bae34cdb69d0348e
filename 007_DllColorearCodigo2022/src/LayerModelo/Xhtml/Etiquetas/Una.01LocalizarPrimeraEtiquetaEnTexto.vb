Namespace LayerModelo.Xhtml.Etiquetas

''' <summary>
''' Splits one line of markup into three parts: the text before its first accepted tag, the tag with
''' its angle brackets, and the text after it. The results go into the inherited Texto_1, Texto_2
''' and Texto_3 properties, and the two zero-based angle positions are kept as well.
''' </summary>
Public Class Una_01LocalizarPrimeraEtiquetaEnTexto
  Inherits Una_00LocalizarUnaEtiqueta_VO
  '
  Public Sub New(unTexto As String)

    MyBase.New(unTexto)

    Return
  End Sub

  Public Function CanExecute() As Boolean
    If String.IsNullOrWhiteSpace(Me.TextoOriginal) Then
      Return False
    End If
    Return True
  End Function

  Public Sub ExecuteOperacion()
    ' For Nothing, empty or whitespace-only text this returns without touching any property, so
    ' values from an earlier analysis stay as they were.
    If Not Me.CanExecute Then Return
    Call Me.Analizar()
  End Sub

  ''' <summary>
  ''' All positions are zero-based indexes into the line, and every failure is raised as an
  ''' Exception whose message includes the line.
  ''' </summary>
  Private Sub Analizar()

    Dim cadAFuerzas As String

    Dim laEtiquetaEscomentarioXML As Boolean
    Dim losCaracteresAExtraer As Integer, laPosicionAngulitoInterno As Integer
    Dim laPosicionAngulitoCDataCierre As Integer, laLongitudCDataCierre As Integer
    Dim laPosicionInicioCDataCalculado As Integer, laPosicionCierreCDataCalculado As Integer

    ' Una etiqueta puede ser equivaler a una de las siguientes cadenas
    '
    ' - Un comentario XML
    '   <!-- repetido segmento texto/etiqueta/etiquetaHija -->
    ' - Un campo CDATA
    '   <![CDATA[
    '     Este es el contenido de [b]Acción a tomar[/b]
    '   ]]>
    ' - una etiqueta de documento XML
    '   <?xml version="1.0" encoding="utf-8" standalone="yes"?>
    ' - Etiqueta ASP <% mycommand = new SqlCommand(sqlstring, miConexion); %>
    ' - una etiqueta de carga de código XML
    '   <Childmenu text="Codigo FC05" ne="pjs_srv_codigoFC05.aspx" />
    '
    '    
    cadAFuerzas = MyBase.TextoOriginal

    If MyBase.TextoOriginal Is Nothing Then

      ' Esto es imposible
      '
      ' ------------------------------
      ' MAS ACTUALIZACION 23-OCT-2019
      ' ------------------------------
      ' Sin embargo puede darse el caso de que el archivo de codigo VB
      ' contenga todas las líneas de texto, pero el código asignarle el valor vacio vbCrLf,
      ' es decir, que contenga lineas vacias en el codigo
      '
      ' Para ese caso, debemos inicializar todas las propiedades a sus valores iniciales

      MyBase.Reset()

    Else

      If (MyBase.TextoOriginal.Length > 0 And MyBase.TextoOriginal.Trim.Length = 0) Then

        ' ------------------------------
        ' MAS ACTUALIZACION 23-OCT-2019
        ' ------------------------------
        ' Puede darse el caso de que el archivo de codigo contenga lineas vacias: 
        ' lineas sin texto, pero con el carácter TAB

        ' Para ese caso, debemos inicializar todas las propiedades a sus valores iniciales

        MyBase.Reset()

        ' Almacenamos el texto de la línea en el campo [TextoDelante]
        MyBase.Texto_1_AntesDeLaEtiqueta = MyBase.TextoOriginal

      Else

        ' Situación normal
        Dim nombreFuncionActual As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        MyBase.Reset()

        Try

          ' -----
          ' PASO 1
          ' -----
          ' Localizamos la posición de los angulitos de apertura y cierre
          '
          ' La función "indexOf(..)" nos devuelve la localización de un carácter
          '
          ' Nótese que esta función localiza la primera etiqueta en el texto

          MyBase.Etiqueta_PosicionAngulito_Inicio = 0
          ' Each pass sets the flag to True on entry. A pass that rejects its candidate sets the
          ' flag back to False, so the loop only runs again to rescan from the new start position.
          ' The loop also stops once the start position passes the last index, for example after
          ' skipping a candidate whose ">" ends the line.
          Do While MyBase.Etiqueta_PosicionAngulito_Inicio <= cadAFuerzas.Length - 1 AndAlso Not laEtiquetaEscomentarioXML
            laEtiquetaEscomentarioXML = True
            ' Searching from the current start lets a rescan pick up the inner "<" chosen below,
            ' or the first "<" after a skipped candidate.
            MyBase.Etiqueta_PosicionAngulito_Inicio = cadAFuerzas.IndexOf("<", MyBase.Etiqueta_PosicionAngulito_Inicio)
            ' With no "<" the flag stays True and the loop ends with a start of -1. The final else
            ' branch then puts the whole line in the before text.
            If MyBase.Etiqueta_PosicionAngulito_Inicio = -1 Then
              ' La cadena que vamos a analizar NO contiene el carácter angulito
            Else
              MyBase.Etiqueta_PosicionAngulito_Cierre = cadAFuerzas.IndexOf(">", MyBase.Etiqueta_PosicionAngulito_Inicio)
              ' With no ">" the loop also ends. The split below needs a closing position that is
              ' not negative.
              If MyBase.Etiqueta_PosicionAngulito_Cierre = -1 Then
                ' La cadena que vamos a analizar contiene UN SOLO angulito (<), no la pareja: < +> 
              Else
                ' Todo normal; los dos caracteres angulitos (< super mayor >) existen

                ' -----
                ' PASO 2
                ' -----
                ' Extraemos el contenido de la etiqueta (< texto etiqueta ...>) 
                ' asignando de manera temporal el contenido de la etiqueta a la propiedad [Texto_2_EtiquetaConAngulitos]

                ' Calculamos los caracteres a extraer
                losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">01",
                                                           cadAFuerzas,
                                                           MyBase.Etiqueta_PosicionAngulito_Inicio,
                                                           MyBase.Etiqueta_PosicionAngulito_Cierre)

                ' Primera extracción: Extraemos el contenido de la etiqueta completa 
                ' incluida su pareja de angulitos apertura / cierre
                MyBase.Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(MyBase.Etiqueta_PosicionAngulito_Inicio,
                                                                            losCaracteresAExtraer)
                ' Every later test that ends with Exit Do accepts the current candidate as the
                ' tag. These are: a "<%" block that also contains "%>", a !DOCTYPE, !ATTLIST,
                ' !ELEMENT or !ENTITY declaration in any letter case, a closed comment, a closed
                ' CDATA, and any candidate containing "?xml". They run before the inner "<", URL
                ' and space tests, so those tests never split or skip such a candidate. The ASP
                ' test amounts to "starts with <%", because "<%=" and "<% =" also begin with "<%".
                ' The tag name is read before this as follows: the text up to the first space ("<p
                ' style=...>" gives "p"), or without "<" and "/>" ("<br/>" gives "br"), or without
                ' "<" and ">" ("<div>" gives "div").
                losCaracteresAExtraer = 0

                ' -----
                ' PASO 3
                ' -----
                ' Analizamos el contenido de la variable
                '
                ' -----
                ' PASO 3.1
                ' -----
                ' Analizamos un caso simple: La etiqueta NO es un campo CDATA
                ' o un comentario XML

                ' Extraemos el texto de la etiqueta (sin los angulitos))
                ' Del texto de la etiqueta, localizamos el primer ESPACIO EN BLANCO.
                ' Usamos SubString para extraer todos los caracteres
                ' comprendidos entre el SEGUNDO CARÁCTER ([memoriaIndexOf + 1]) y el espacio en blanco
                '

                If Not Texto_2_EtiquetaConAngulitos.IndexOf(" "c) = -1 Then
                  ' La etiqueta posee un ESPACIO EN BLANCO en alguna posición. Resulta imposible para un CDATA
                  Etiqueta_TextoEtiquetaSinAngulitos = Texto_2_EtiquetaConAngulitos.Substring(1, Texto_2_EtiquetaConAngulitos.IndexOf(" "c) - 1)
                Else
                  ' La etiqueta NO posee un ESPACIO EN BLANCO en ninguna posición, lo que significa dos cosas:
                  '   Si contiene un token <.. /> (angulito slash-mayor): Etiqueta cerrada en si misma
                  '   Si NO contiene un token < .. /> (dos bytes); Etiqueta cerrada de apertura
                  If Not Texto_2_EtiquetaConAngulitos.IndexOf("/>") = -1 Then
                    ' Contiene el token < .. />; Etiqueta cerrada en si misma
                    Etiqueta_TextoEtiquetaSinAngulitos = Texto_2_EtiquetaConAngulitos.Substring(1, Texto_2_EtiquetaConAngulitos.Length - 3)
                  Else
                    ' No contiene el token < .. />; Etiqueta cerrada de apertura
                    Etiqueta_TextoEtiquetaSinAngulitos = Texto_2_EtiquetaConAngulitos.Substring(1, Texto_2_EtiquetaConAngulitos.Length - 2)
                  End If
                End If

                ' -----
                ' PASO 3.2
                ' -----
                ' ¿Contiene [Campo.propieadeEtiqueta="Valor"]?
                '
                ' NOTAS: Definimos la etiqueta como [atributo ASP]
                '   <% Campos XML genéricos empiezan siempre por el carácter "<%" (angulito-porcentaje)

                If (Not (Texto_2_EtiquetaConAngulitos.IndexOf("<%") <> 0 AndAlso Texto_2_EtiquetaConAngulitos.IndexOf("<%=") <> 0) _
                  OrElse Texto_2_EtiquetaConAngulitos.IndexOf("<% =") = 0) _
                  AndAlso Not Texto_2_EtiquetaConAngulitos.IndexOf("%>") < 0 Then
                  ' Es una etiqueta [ASP]
                  '   La etiqueta [ASP] contienen la pareja de caracteres <% y %>
                  '   La etiqueta [ASP] puede empezar por: <% o <%=
                  Exit Do
                End If

                ' -----
                ' PASO 3.3.00
                ' -----
                ' ¿Es una línea !DOCTYPE?
                If Texto_2_EtiquetaConAngulitos.ToUpper.IndexOf("!DOCTYPE") <> -1 Then
                  ' Es una etiqueta [!DOCTYPE], las ignoramos
                  Exit Do
                End If

                ' -----
                ' PASO 3.3.01
                ' -----
                ' ¿Es una etiqueta [!ATTLIST]?
                If Texto_2_EtiquetaConAngulitos.ToUpper.IndexOf("!ATTLIST") <> -1 Then
                  ' Es una etiqueta [ATTLIST]; Las ignoramos
                  Exit Do
                End If

                ' -----
                ' PASO 3.3.02
                ' -----
                ' ¿Es una etiqueta [!ELEMENT]?
                If Texto_2_EtiquetaConAngulitos.ToUpper.IndexOf("!ELEMENT") <> -1 Then
                  ' Es una etiqueta [ELEMENT]; Las ignoramos
                  Exit Do
                End If

                ' -----
                ' PASO 3.3.03
                ' -----
                ' ¿Es una etiqueta [!ENTITY]?
                If Texto_2_EtiquetaConAngulitos.ToUpper.IndexOf("!ENTITY") <> -1 Then
                  ' Es una etiqueta [ENTITY]; Las ignoramos
                  Exit Do
                End If

                '
                ' PASO 3.4
                ' -----
                ' ¿Es una etiqueta [XML] tipo comentario?
                If Texto_2_EtiquetaConAngulitos.IndexOf("<!--") = 0 Then
                  ' Localizamos si posee un cierre de comentario XML
                  If Not cadAFuerzas.IndexOf("-->", Me.Etiqueta_PosicionAngulito_Inicio + 4) < 0 Then
                    ' Es un etiqueta que posee DOS CARACTERES [-] guión (hypen) antes del carácter mayor [>].
                    '   <!-- Comentario -->
                    '         ^^
                    ' Procedemos a acotar la posición de la etiqueta
                    Dim laPosicionInicialDelComentarioXML As Integer = Me.TextoOriginal.IndexOf("<!--", Me.Etiqueta_PosicionAngulito_Inicio)
                    ' Both comment positions are searched from the candidate, not from the start of
                    ' the line. The "-->" is the first one after the "<!--" of the candidate.
                    Dim laPosicionFinalDelComentarioXML As Integer = Me.TextoOriginal.IndexOf("-->", laPosicionInicialDelComentarioXML + 4)

                    ' Abreviatura de las propiedades
                    Me.Etiqueta_PosicionAngulito_Inicio = laPosicionInicialDelComentarioXML
                    ' Recuérdese que la variable [laPosicionFinalDelComentarioXML]
                    'nos devuelve la posición del primer carácter guion [-]
                    '
                    ' <!-- comentario -->
                    '           ^
                    '
                    ' Como desconocemos cuántos segmentos textos/etiqueta/textos existen ,
                    ' es imposible conocer la posición del lugar exacto donde
                    ' la cadena de caracteres finaliza
                    Me.Etiqueta_PosicionAngulito_Cierre = laPosicionFinalDelComentarioXML + "-->".Length - 1

                    ' Calculamos los caracteres a extraer
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">TagComentarioA",
                                                               cadAFuerzas,
                                                               Me.Etiqueta_PosicionAngulito_Inicio,
                                                               Me.Etiqueta_PosicionAngulito_Cierre)

                    ' Primera extracción: Extraemos el contenido de la etiqueta completa 
                    ' incluida su pareja de angulitos apertura / cierre
                    Me.Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(Me.Etiqueta_PosicionAngulito_Inicio, losCaracteresAExtraer)
                    ' Posteriormente, extraemos el contenido HTML de la etiqueta
                    Me.Etiqueta_TextoEtiquetaSinAngulitos = Me.Texto_2_EtiquetaConAngulitos.Substring(4,
                                                                                                      Me.Texto_2_EtiquetaConAngulitos.Length - "<!-- -->".Length)
                    ' The closing position is the last ">" of "-->", two past where "-->" starts.
                    ' For "a <!-- x --> b" the comment runs from 2 to 11, which is 10 characters.
                    ' The inner text is taken with a length of Length minus 8: four characters for
                    ' "<!--" and the last four (the "-->" plus the character before it) are
                    ' dropped. For "<!-- x -->" this gives " x".
                    Exit Do
                  Else
                    ' La etiqueta NO posee un cierre de comentario

                    ' Localizamos la posición del comentario XML
                    Dim laPosicionInicialDelComentarioXML As Integer = Me.TextoOriginal.IndexOf("<!--")
                    ' Adding 4 puts the "<!--" opener itself into the before text. For "ab <!-- x"
                    ' the before text is "ab <!--" and the after text is " x".
                    losCaracteresAExtraer = laPosicionInicialDelComentarioXML + 4

                    ' EXTRACCION: Texto anterior al comentario XML
                    Me.Texto_1_AntesDeLaEtiqueta = cadAFuerzas.Substring(0, losCaracteresAExtraer)
                    Me.Texto_3_DespuesDeLaEtiqueta = cadAFuerzas.Substring(losCaracteresAExtraer)

                    ' -----------------------------------
                    ' PREPARAMOS LAS VARIABLES PARA EL RETORNO
                    ' NO ESTA PREVISTO QUE EL FICHERO DE COMENTARIO CONTENGA EN SI MISMO UNA PAREJA DE ANGULITOS
                    Me.Texto_2_EtiquetaConAngulitos = String.Empty
                    ' Emptying the candidate means the CDATA, ?xml and inner "<" tests below find
                    ' nothing, and the space test counts zero spaces. The flag therefore stays
                    ' True.
                    Me.Etiqueta_TextoEtiquetaSinAngulitos = String.Empty
                    ' A start of -1 ends the loop at its next test. Flow then reaches the final
                    ' else branch, where a before text ending in "<!--" keeps this split instead
                    ' of being replaced by the whole line.
                    Me.Etiqueta_PosicionAngulito_Inicio = -1
                    Me.campoEtiquetaAperturaPosicionAngulito_Cierre = -1

                  End If

                End If

                ' -----
                ' PASO 3.5
                ' -----
                ' ¿Es una etiqueta [CDATA]?
                If Texto_2_EtiquetaConAngulitos.IndexOf("<![CDATA[") = 0 Then
                  ' <![CDATA[                     ]]>
                  ' --------12345678901234567890--1------
                  '                           ------12
                  '
                  ' Localizamos el cierre del campo CDATA
                  ' la función [IndexOf..] nos devuelve la posición del primer caracter
                  ' que corresponde a la parejo de caracteres]]>
                  laPosicionAngulitoCDataCierre = cadAFuerzas.IndexOf("]]>")
                  ' When the line has no "]]>", the candidate stays cut at its first ">" and goes
                  ' on through the remaining tests.
                  If Not laPosicionAngulitoCDataCierre < 0 Then

                    ' Calculamos valores
                    laPosicionInicioCDataCalculado = Me.TextoOriginal.IndexOf("<![CDATA[")
                    ' Both CDATA positions come from the first occurrences in the line. For
                    ' "<![CDATA[x]]>" the "]]>" starts at 10, so the closing position is 12 and
                    ' the tag is 13 characters long.
                    laPosicionCierreCDataCalculado = laPosicionAngulitoCDataCierre + "]]>".Length - 1
                    laLongitudCDataCierre = laPosicionAngulitoCDataCierre - laPosicionInicioCDataCalculado

                    ' asignamos los valores a las variables
                    Me.Etiqueta_PosicionAngulito_Inicio = laPosicionInicioCDataCalculado
                    Me.Etiqueta_PosicionAngulito_Cierre = laPosicionCierreCDataCalculado

                    ' Calculamos los caracteres a extraer
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">CDATA01",
                                                               cadAFuerzas,
                                                               MyBase.Etiqueta_PosicionAngulito_Inicio,
                                                               MyBase.Etiqueta_PosicionAngulito_Cierre)

                    ' Primera extracción: Extraemos el contenido de la etiqueta completa
                    '   <![CDA[ contenido ]]>
                    ' incluida su pareja de angulitos apertura / cierre
                    MyBase.Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(MyBase.Etiqueta_PosicionAngulito_Inicio,
                                                                                losCaracteresAExtraer)
                    '    <![CDATA[ Contenido texto plano  ]]>
                    '    -123456789|123456789|123456789|123|
                    '              ---------------------|----
                    '                           Primero ]  ]]>
                    Me.Etiqueta_TextoEtiquetaSinAngulitos = Me.Texto_2_EtiquetaConAngulitos.Substring(1,
                                                                                                      Me.Texto_2_EtiquetaConAngulitos.Length - "]]>".Length)
                    Exit Do
                  End If

                End If

                ' -----
                ' PASO 3.6
                ' -----
                ' ¿Es una etiqueta xml  <?xml ... ?>  [sic: Paréntesis ? interrogación ]
                If Texto_2_EtiquetaConAngulitos.IndexOf("?xml") = -1 Then
                  ' No es xml; sigo comprobando
                Else
                  ' La cadena contiene el texto <?xml
                  Exit Do
                End If

                ' -----------------------------------------------------------------
                ' ¿La etiqueta contiene un subsegmento que también contiene un ángulo?
                ' Ejemplo  <hija attributo="valor>texto">valor</he01> ]]>
                ' De ser así, volvemos un paso atrás y tomamos el segundo ángulo.
                ' Ejemplo  <hija attributo="valor>texto">valor</he01> ]]>
                '           ^                                       ^
                ' ------------------------------------------------------------------
                If Texto_2_EtiquetaConAngulitos.Length > 0 Then

                  ' Dejamos a cero la posición del angulito interno
                  laPosicionAngulitoInterno = 0
                  ' la función [IndexOf..] nos devuelve la posición del primer caracter < (angulito de apertura)
                  ' que corresponde  al contenido de TEXTO de la etiqueta
                  laPosicionAngulitoInterno = Texto_2_EtiquetaConAngulitos.IndexOf("<", 1)
                  ' When the candidate holds a second "<", the outer unmatched "<" is left in the
                  ' before text and the next pass restarts at the inner one. For "a <b <c> d" the
                  ' first candidate is "<b <c>" and its inner "<" is at offset 3. The start
                  ' therefore moves from 2 to 5, the tag found is "<c>", and "a <b " comes before
                  ' it.
                  If laPosicionAngulitoInterno = -1 Then
                    ' no tiene nada más interno en la etiqueta
                  Else
                    ' La etiqueta posee UN CARACTER angulito DENTRO del contenido.
                    ' Probablemente sea: < ángulito interno
                    ' Volvemos un paso atrás
                    Etiqueta_PosicionAngulito_Inicio = Etiqueta_PosicionAngulito_Inicio + laPosicionAngulitoInterno
                    Etiqueta_PosicionAngulito_Cierre = -1
                    Texto_2_EtiquetaConAngulitos = String.Empty
                    laEtiquetaEscomentarioXML = False
                  End If

                End If

                '  Si hemos llegado hasta aquí,
                ' es que la etiqueta, el contenido de la etiqueta no es una direccion web

                If laEtiquetaEscomentarioXML Then
                  ' Comprobamos si la etiqueta comtiene una pareja de caracteres ://
                  ' Ello significaría que la etiqueta encuentra una URL o Protocolo comp web o ftp
                  If Etiqueta_TextoEtiquetaSinAngulitos.IndexOf("://") > -1 Then
                    ' Es un protocolo
                    Etiqueta_PosicionAngulito_Inicio = Etiqueta_PosicionAngulito_Cierre + 1
                    ' A candidate whose name contains "://" is skipped and the scan resumes just
                    ' after its ">". The closing position is set to -1, so if no later candidate
                    ' is accepted, the split below is skipped and the whole line becomes the
                    ' before text.
                    Etiqueta_PosicionAngulito_Cierre = -1
                    Texto_2_EtiquetaConAngulitos = String.Empty
                    laEtiquetaEscomentarioXML = False
                  End If

                End If


                If laEtiquetaEscomentarioXML Then
                  ' TODAVIA PUEDE HABER CRITERIO DE SALIDA
                  ' Posiblemente estamos tratando con algún texto tipo
                  '<p style="color:red;">
                  ' UNA ETIQUETA CON ANGULITOS Y ADEMAS CON EL CARÁCTER ESPACIO DEBE DE CONTENER EL TOKEN IGUAL

                  Dim losTokensEspacio As Integer = 0
                  Dim losTokensIgual As Integer = 0
                  Dim losCaract2Recount As Integer = 0


                  For Each unCaracter In Texto_2_EtiquetaConAngulitos
                    If unCaracter = "="c Then
                      losTokensIgual += 1
                    End If
                    If unCaracter = " "c Then
                      losTokensEspacio += 1
                    End If

                  Next

                  ' A candidate with no "=" and two or more spaces is treated as ordinary text,
                  ' such as "a < b and c > d", and the scan resumes after its ">". A single space
                  ' without "=" still counts as a tag, so "<br />" is kept. Any "=" also keeps the
                  ' candidate, as in <p style="color:red;">.
                  If losTokensIgual = 0 Then
                    If losTokensEspacio > 1 Then
                      Etiqueta_PosicionAngulito_Inicio = Etiqueta_PosicionAngulito_Cierre + 1
                      Etiqueta_PosicionAngulito_Cierre = -1
                      Texto_2_EtiquetaConAngulitos = String.Empty
                      laEtiquetaEscomentarioXML = False
                    End If
                  End If

                End If


              End If
            End If
          Loop

          ' ESTUDIAMOS LAS POSICIONES DE LOS ANGULITOS
          If Etiqueta_PosicionAngulito_Inicio >= 0 AndAlso Not Etiqueta_PosicionAngulito_Cierre < 0 Then

            ' Hemos localizado las posiciones de los caracteres ángulitos 
            ' de apertura y cierre válidos de una etiqueta.
            '
            ' Sin embargo, pueden ocurrir alguno de los siguientes casos

            ' CASO A: <<
            ' NO TIENE SENTIDO; LA POSICION INICIAL NO DEBE DE SER IGUAL AL CARACTER 0 | CERO
            '<
            'For synta pos01=0, pos02=0, pos03=0
            '^                      ^   ^   ^
            '|----------------------|---|---o---
            '1234567890123456789012345678901234

            Select Case Etiqueta_PosicionAngulito_Inicio

              ' CASO D
              Case 0

                ' Select Case tests its cases in order and accepts non-constant values. When the
                ' start is 0, a closing position of 0 throws, a closing position at the last index
                ' makes the whole line the tag, and any other value splits into tag and after
                ' text.
                Select Case Etiqueta_PosicionAngulito_Cierre

                  ' CASO E: Los dos angulitos ocupan la primera posición? Qué sentido tiene eso?
                  Case 0
                    Using sw As New System.IO.StringWriter
                      sw.WriteLine("----")
                      sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                      sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                      sw.WriteLine(" Error en el proceso de localizar una etiqueta")
                      sw.WriteLine(" La posición inicial y final de los angulitos de la")
                      sw.WriteLine(" etiqueta tienen el valor CERO (0)")
                      sw.WriteLine(" Pos Angulito apertura [<] = {0}", Etiqueta_PosicionAngulito_Inicio)
                      sw.WriteLine(" Pos Angulito apertura [>] = {0}", Etiqueta_PosicionAngulito_Cierre)
                      sw.WriteLine(" Valor Texto a analizar ==>  ")
                      sw.WriteLine(cadAFuerzas)
                      sw.WriteLine("/ Eof")
                      sw.Flush()
                      Throw New Exception(sw.ToString)
                    End Using

                  Case cadAFuerzas.Length - 1
                    ' Los dos angulitos ocupan la última posición.
                    ' Qué sentido tiene eso??
                    Texto_1_AntesDeLaEtiqueta = String.Empty
                    Texto_2_EtiquetaConAngulitos = cadAFuerzas
                    ' The tag fills the whole line, so the before and after texts are empty.
                    ' Asking CaracteresAExtraer for an after text would throw, because its start
                    ' would be past the last index.
                    Texto_3_DespuesDeLaEtiqueta = String.Empty

                  Case Else
                    ' The tag begins at index 0, so nothing comes before it.
                    Texto_1_AntesDeLaEtiqueta = String.Empty
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">02", cadAFuerzas, Etiqueta_PosicionAngulito_Inicio, Etiqueta_PosicionAngulito_Cierre)
                    Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(Etiqueta_PosicionAngulito_Inicio, losCaracteresAExtraer)
                    ' Extraemos el texto posterior a la etiqueta: posición [Etiqueta_PosicionAngulito_Cierre + 1]
                    ' se extiende hasta el final de la cadena [cadAFuerzas.Length - 1]
                    losCaracteresAExtraer = CaracteresAExtraer(">03" & Me.ToString, cadAFuerzas, Etiqueta_PosicionAngulito_Cierre + 1, cadAFuerzas.Length - 1)
                    ' For "<b>xy" the closing position is 2, and the after text runs from 3 to 4,
                    ' giving "xy".
                    Texto_3_DespuesDeLaEtiqueta = cadAFuerzas.Substring(Etiqueta_PosicionAngulito_Cierre + 1, losCaracteresAExtraer)

                End Select

              ' A tag that starts at the last index throws, whatever its closing position.
              Case cadAFuerzas.Length - 1
                ' La posición inicial de los angulitos de cierre y apertura
                ' ocupan la última posición del texto
                ' <
                ' <<          errado; Caso ya analizado

                ' Lo mejor será esperar al siguiente Change

                Using sw As New System.IO.StringWriter
                  sw.WriteLine("----")
                  sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                  sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                  sw.WriteLine(" Error en el proceso de localizar una etiqueta")
                  sw.WriteLine("La posición inicial y final de los angulitos de la etiqueta tienen el mismo valor")
                  sw.WriteLine(" Pos Angulito apertura [<] = {0}", Etiqueta_PosicionAngulito_Inicio)
                  sw.WriteLine(" Pos Angulito apertura [>] = {0}", Etiqueta_PosicionAngulito_Cierre)
                  sw.WriteLine(" Valor Texto a analizar ==>  ")
                  sw.WriteLine(cadAFuerzas)
                  sw.WriteLine("/ Eof")
                  sw.Flush()
                  Throw New Exception(sw.ToString)
                End Using

              Case Else

                Select Case Etiqueta_PosicionAngulito_Cierre

                  ' A closing position of 0 with a start above 0 throws.
                  Case 0
                    ' CASO B:  0
                    '          0     << la posición del cierre es menor que la posición de apertura
                    ' <<            errado
                    ' |--|--|---|---|
                    ' |--o--o---|---o
                    ' 1234567890123456
                    ' La posición de apertura [<] ocupa una posición, pero la posición de cierre de la etiqueta
                    '   [>] vale CERO, lo que es imposible
                    '
                    ' Espera al siguiente Change, porque todavía no hemos localizado la posición de la etiqueta cerrada

                    Using sw As New System.IO.StringWriter
                      sw.WriteLine("----")
                      sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                      sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                      sw.WriteLine(" Error en el proceso de localizar una etiqueta")
                      sw.WriteLine(" La posición del angulito inicial tiene un valor, pero la posición del angulito final es CERO")
                      sw.WriteLine(" Pos Angulito apertura [<] = {0}", Etiqueta_PosicionAngulito_Inicio)
                      sw.WriteLine(" Pos Angulito apertura [>] = {0}", Etiqueta_PosicionAngulito_Cierre)
                      sw.WriteLine(" Valor Texto a analizar ==>  ")
                      sw.WriteLine(cadAFuerzas)
                      sw.WriteLine("/ Eof")
                      sw.Flush()
                      Throw New Exception(sw.ToString)
                    End Using

                  Case cadAFuerzas.Length - 1
                    'CASO C: Las dos posiciones de los angulitos existen y el cierre ocupa la última posición
                    ' <
                    ' <>

                    ' Extraemos el trozo de cadaFuerzas que se corresponde con las  [letras + signos puntuación] ANTES DEL ANGULITO de apertura [<]
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">04", cadAFuerzas, 0, Etiqueta_PosicionAngulito_Inicio - 1)
                    Texto_1_AntesDeLaEtiqueta = cadAFuerzas.Substring(0, losCaracteresAExtraer)
                    ' Extraemos el contenidode la etiqueta, comprendida entre los angulitos apertura y cierre
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">05", cadAFuerzas, Etiqueta_PosicionAngulito_Inicio, Etiqueta_PosicionAngulito_Cierre)
                    Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(Etiqueta_PosicionAngulito_Inicio, losCaracteresAExtraer)
                    ' The ">" is the last character here, so the after text is set empty directly.
                    ' Calling CaracteresAExtraer with a start one past the last index would throw.
                    Texto_3_DespuesDeLaEtiqueta = String.Empty

                  ' At this point a closing position equal to the start throws. Case 0 and the
                  ' last index have already been tested before this case.
                  Case Etiqueta_PosicionAngulito_Inicio
                    Using sw As New System.IO.StringWriter
                      sw.WriteLine("----")
                      sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                      sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
                      sw.WriteLine(" Error en el proceso de localizar una etiqueta")
                      sw.WriteLine(" La posición inicial y final de los angulitos de la etiqueta tienen el mismo valor ")
                      sw.WriteLine(" Pos Angulito apertura [<] = {0}", Etiqueta_PosicionAngulito_Inicio)
                      sw.WriteLine(" Pos Angulito apertura [>] = {0}", Etiqueta_PosicionAngulito_Cierre)
                      sw.WriteLine(" Valor Texto a analizar ==>  ")
                      sw.WriteLine(cadAFuerzas)
                      sw.WriteLine("/ Eof")
                      sw.Flush()
                      Throw New Exception(sw.ToString)
                    End Using

                  ' For "ab<i>cd" the start is 2 and the closing position is 4. The before text is
                  ' "ab" (2 characters), the tag is "<i>" (3 characters) and the after text is
                  ' "cd" (2 characters).
                  Case Else
                    ' Caso C y D
                    ' Las dos posiciones de los angulitos existen y no ocupan ni la primera ni la última posición

                    ' Extraemos el trozo de cadaFuerzas que se corresponde con las  [letras + signos puntuación] ANTES DEL ANGULITO de apertura [<]
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">06", cadAFuerzas, 0, Etiqueta_PosicionAngulito_Inicio - 1)
                    Texto_1_AntesDeLaEtiqueta = cadAFuerzas.Substring(0, losCaracteresAExtraer)
                    ' Extraemos el contenido de la etiqueta, comprendida entre los angulitos apertura y cierre
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">07", cadAFuerzas, Etiqueta_PosicionAngulito_Inicio, Etiqueta_PosicionAngulito_Cierre)
                    Texto_2_EtiquetaConAngulitos = cadAFuerzas.Substring(Etiqueta_PosicionAngulito_Inicio, losCaracteresAExtraer)
                    ' Extraemos el texto posterior a la etiqueta: posición [Etiqueta_PosicionAngulito_Cierre + 1]
                    ' se extiende hasta el final de la cadena [cadAFuerzas.Length - 1]
                    losCaracteresAExtraer = CaracteresAExtraer(nombreFuncionActual & ">08", cadAFuerzas, Etiqueta_PosicionAngulito_Cierre + 1, cadAFuerzas.Length - 1)
                    Texto_3_DespuesDeLaEtiqueta = cadAFuerzas.Substring(Etiqueta_PosicionAngulito_Cierre + 1, losCaracteresAExtraer)

                End Select

            End Select

          Else
            ' Había una vez un angulito de apertura < y ya no quedan más (?)
            ' Comprobamos si el campo [Texto_1_AntesDeLaEtiqueta] termina con la apertura de un comentario
            If Me.Texto_1_AntesDeLaEtiqueta.EndsWith("<!--") Then
              ' Todo va bien; el texto anterior termina con la apertura de un comentario "<!--"
            Else
              ' No hay etiqueta; todo el texto queda delante
              Me.Texto_1_AntesDeLaEtiqueta = cadAFuerzas
            End If
          End If

        Catch ex As Exception
          ' Mostramos un mensaje personalizado de error
          ' Creamos un string builder de dos canales en el que vamos almacenar los datos a imprimir en los canales paralelos
          Using sw As New System.IO.StringWriter
            ' The exceptions thrown inside the Try are also caught here. Every failure in the
            ' analysis therefore leaves as a new plain Exception whose message includes the
            ' analysed line.
            sw.WriteLine("----")
            sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
            sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
            sw.WriteLine("Error indeterminado localizando los datos de una etiqueta")
            sw.WriteLine("Texto de la etiqueta: [{0}]", cadAFuerzas)
            sw.WriteLine("Error ")
            sw.WriteLine(ex.ToString)
            sw.WriteLine("/ Eof")
            sw.Flush()
            Throw New Exception(sw.ToString, ex)
          End Using
        End Try
      End If
    End If

  End Sub

  ''' <summary>
  ''' Returns the inclusive number of characters between two zero-based positions, which is what
  ''' Substring expects as its length. For positions 3 and 7 it returns 5. It throws when the final
  ''' position comes before the initial one, so every caller must pass ordered positions. The first
  ''' argument is used only to label the error message.
  ''' </summary>
  Friend Shared Function CaracteresAExtraer(paramNombreFuncionLlamadoraParaTextoError As String, paramTextoOriginal As String, paramPosicionIncial As Integer, paramPosicionFinal As Integer) As Integer

    Dim numCaracteresAextraer As Integer

    ' Comprobamos que la posición final es mayor que la posicion inicial
    If paramPosicionFinal < paramPosicionIncial Then
      Using sw As New System.IO.StringWriter
        sw.WriteLine("----")
        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
        sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
        sw.WriteLine(" LLAMADA DESDE [{0}]", paramNombreFuncionLlamadoraParaTextoError)
        sw.WriteLine("PROBLEMA")
        sw.WriteLine("la posición final de extracción: [{0}]", paramPosicionIncial)
        sw.WriteLine("es anterior a la posición inicial de extracción : [{0}]", paramPosicionFinal)
        sw.WriteLine("Posición inicial de extracción = [{0}]", paramPosicionIncial)
        sw.WriteLine("Posición final   de extracción = [{0}]", paramPosicionFinal)
        sw.WriteLine("Texto analizado: [{0}]", paramTextoOriginal)
        sw.WriteLine("/ Eof")
        sw.Flush()
        Throw New Exception(sw.ToString)
      End Using

    End If

    ' Comprobamos que los caracteres a extraer son mayores que 0
    '
    ' Cuando el valor de las posiciones inicial y final son iguales, la función, según
    ' el comentario 
    ' https://stackoverflow.com/questions/26597681/string-substring-returns-empty-string-when-startindex-equals-to-the-string-leng
    '   x.Substring(5, 5) = [string]::Empty
    numCaracteresAextraer = paramPosicionFinal - paramPosicionIncial + 1
    ' Equal positions give a count of 1, that is, a single character. The count falls below 1 only
    ' when the final position comes before the initial one.
    If numCaracteresAextraer < 1 Then
      Using sw As New System.IO.StringWriter
        sw.WriteLine("----")
        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
        sw.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod.Module.Name, Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod.Name)
        sw.WriteLine(" LLAMADA DESDE [{0}]", paramNombreFuncionLlamadoraParaTextoError)
        sw.WriteLine("PROBLEMA")
        sw.WriteLine("Los caracteres a extraer =[{0}] son menores que cero (<0)", numCaracteresAextraer)
        sw.WriteLine("Posición inicial de extracción = [{0}]", paramPosicionIncial)
        sw.WriteLine("Posición final   de extracción = [{0}]", paramPosicionFinal)
        sw.WriteLine("Texto analizado: [{0}]", paramTextoOriginal)
        sw.WriteLine("/ Eof")
        sw.Flush()
        Throw New Exception(sw.ToString)
      End Using

    End If

    Return numCaracteresAextraer
  End Function

#Region "Destructor"

  ''' <summary>
  ''' Only the disposing call (True) passes on to the base Dispose(True); the finalizer path (False)
  ''' does not call the base. The Debug.WriteLine calls are compiled only into builds that define
  ''' DEBUG.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)

    Debug.WriteLine("¿ Ya he sido liberado ?")
    If Not Me.IsDisposed Then
      If paramQuienMeLLama Then
        Debug.WriteLine("   No Llamado desde el recolector de basura (dispose )")
        ' liberar todos los recursos, tanto administrados como no administrados 
        Me.LiberarRecursosNoAdministrados()
        MyBase.Dispose(True)
      Else
        ' liberar sólo los recursos no administrados
        Debug.WriteLine("Sólo libero los recursos no administrados")
        Me.LiberarRecursosNoAdministrados()
      End If
    End If

  End Sub

  Private Sub LiberarRecursosNoAdministrados()

  End Sub

#End Region

End Class
End Namespace
