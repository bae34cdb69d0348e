' Three shared functions each build a block of Visual Basic source text to feed to the colouring
' commands, writing it line by line into a StringWriter and returning the whole buffer. TextoLargo
' is the one read by PruebaTextoLargo in TodasLasLineasVb_TEST. WriteLine ends each line with
' Environment.NewLine. Calls that pass """" as a format argument turn each {0} into a double
' quote, so the samples can hold string literals. The functions share no state and can be called
' in any order.
Imports System.IO

''' <summary>
''' Has only shared functions, and each call returns a newly built string.
''' </summary>
Public Class TextoParaPruebas

    ''' <summary>
    ''' Returns a short Sub with a Try/Catch block and apostrophe comment lines, ending with an
    ''' empty line.
    ''' </summary>
    Public Shared Function TextoCorto() As String

        ' The Using block disposes the writer only after ToString has produced the return value.
        Using localSw As New StringWriter

            ' This is the same statement that PruebaSeparadores colours on its own, with one
            ' leading space instead of three: keywords, a dotted type name and an Implements
            ' clause on one line.
            localSw.WriteLine(" Public Overloads Sub SaveFile(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) Implements ISaveFileTextos2020.SaveFile")
            localSw.WriteLine("     Try")
            ' An apostrophe followed only by dashes gives a comment line with no words in it.
            localSw.WriteLine("         '---------------------------")
            localSw.WriteLine("         ' Control de datos de entrada / Control de parámetros, ")
            localSw.WriteLine("         ' Se hace en la función que hace el trabajo de [Save]")
            localSw.WriteLine("         ' /Eof control")
            localSw.WriteLine("         '---------------------------")
            localSw.WriteLine("         ' Graba en disco, ")
            localSw.WriteLine("         ' llamar al proceso que realmente graba el texto en el disco")
            ' Call, a method call with two arguments and a Me member access all sit on one line.
            localSw.WriteLine("         Call ExecuteSaveFile(paramNombreFicheroFileInfo, Me.TextoQueSeGrabaEnDisco)")
            localSw.WriteLine("         '------------------------------------------")
            localSw.WriteLine("         ' Actualizar los campos de la clase")
            localSw.WriteLine("         Me.NombreFicheroFileInfo = paramNombreFicheroFileInfo")
            localSw.WriteLine("         ' el texto que se graba no hace falta porque lo estoy usando")
            localSw.WriteLine("         ' /Eof actualizar")
            ' Catch ex As Exception followed by a bare Throw gives lines made only of keywords and
            ' names.
            localSw.WriteLine("     Catch ex As Exception")
            localSw.WriteLine("         Throw")
            localSw.WriteLine("     End Try")
            localSw.WriteLine(" End Sub")
            ' An empty WriteLine adds a final blank line, so the text ends " End Sub" plus two
            ' line breaks in a row.
            localSw.WriteLine("")

            ' ToString returns all text written to the writer's buffer so far.
            localSw.Flush()
            Return localSw.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Returns an XML documentation block, each written line starting with two spaces and three
    ''' apostrophes and ending in trailing spaces, holding tags, a CDATA section and quoted policy
    ''' names.
    ''' </summary>
    Public Shared Function TextoSummary() As String

        Using localSw As New StringWriter

            localSw.WriteLine("  ''' <summary>  ")
            localSw.WriteLine("  '''   El valor debe ser una política de referencia, que define la política de referencia predeterminada para el Documento. [POLÍTICA DE REFERENCIA]  ")
            localSw.WriteLine("  ''' </summary>  ")
            localSw.WriteLine("  ''' <remarks>  ")
            localSw.WriteLine("  ''' <Para>  ")
            localSw.WriteLine("  '''  <code>  ")
            ' A CDATA section opens here and closes further down, so the lines between sit inside
            ' doc-comment markup but carry Visual Basic comment text after a second apostrophe.
            localSw.WriteLine("  ''' <![CDATA[  ")
            localSw.WriteLine("  '''    ' Enum ReferrerPolicy  ")
            localSw.WriteLine("  '''    ' {  ")
            ' Both placeholders become quote characters, giving an empty pair of quotes inside the
            ' doc comment.
            localSw.WriteLine("  '''    '  {0}{0}    ", """")
            ' Each {0} becomes a quote, so the policy name is written as a quoted string inside a
            ' comment within the doc comment.
            localSw.WriteLine("  '''    '  {0}no-referrer{0}    ", """")
            localSw.WriteLine("  '''    '  {0}no-referrer-when-downgrade{0}    ", """")
            localSw.WriteLine("  '''    '  {0}same-origin{0}    ", """")
            localSw.WriteLine("  '''    '  {0}origin{0}   ", """")
            localSw.WriteLine("  '''    '  {0}strict-origin{0}    ", """")
            localSw.WriteLine("  '''    '  {0}origin-when-cross-origin{0}    ", """")
            localSw.WriteLine("  '''    '  {0}strict-origin-when-cross-origin{0}    ", """")
            localSw.WriteLine("  '''    '  {0}unsafe-url{0}    ", """")
            localSw.WriteLine("  '''    '  };  ")
            localSw.WriteLine("  ''' ]]>  ")
            localSw.WriteLine("  ''' </code>  ")
            localSw.WriteLine("  '''    </Para>  ")
            ' A quoted name sits between Para tags on the same line.
            localSw.WriteLine("  ''' <Para>3.1. {0}no-referrer{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política más simple es {0}sin referencia{0}, que especifica que no se enviará información de     ", """")
            localSw.WriteLine("  '''       referencia junto con las solicitudes realizadas desde un cliente de solicitud particular a ningún origen.  ")
            localSw.WriteLine("  '''       El encabezado se omitirá por completo.</Para>  ")
            localSw.WriteLine("  ''' <Para>3.2. {0}no-referrer-when-downgrade{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política de {0}no hacer referencia cuando se degrada{0} envía una URL completa junto con las    ", """")
            localSw.WriteLine("  '''       solicitudes de los objetos de configuración del entorno cuyo estado HTTPS es {0}moderno{0} a     ", """")
            localSw.WriteLine("  '''       una URL potencialmente confiable, y las solicitudes de clientes cuyo estado HTTPS   ")
            ' Three placeholders give three quote characters on this line, so one of them has no
            ' partner before the line ends.
            localSw.WriteLine("  '''       no es {0}moderno{0} {0}a cualquier origen.</Para>    ", """")
            localSw.WriteLine("  ''' <Para>3.3. {0}same-origin{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política del {0}mismo origen{0} especifica que una URL completa, eliminada para su uso    ", """")
            localSw.WriteLine("  '''       como referencia, se envía como información de referencia cuando se realizan solicitudes  ")
            localSw.WriteLine("  '''       del mismo origen de un cliente en particular.</Para>  ")
            localSw.WriteLine("  ''' <Para>3.4. {0}origin{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política de {0}origen{0} especifica que solo la serialización ASCII del origen del cliente     ", """")
            localSw.WriteLine("  '''       de solicitud se envía como información de referencia cuando se realizan solicitudes del mismo origen  ")
            localSw.WriteLine("  '''       y solicitudes de origen cruzado de un cliente particular.</Para>  ")
            localSw.WriteLine("  ''' <Para>3.5. {0}strict-origin{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política de {0}origen estricto{0} envía la serialización ASCII del origen del cliente de solicitud     ", """")
            localSw.WriteLine("  '''       cuando realiza solicitudes:</Para>    ", """")
            localSw.WriteLine("  ''' <Para>3.6. {0}origin-When-cross-origin{0}</Para>   ", """")
            localSw.WriteLine("  ''' <Para>La política {0}origen-cuando-origen-cruzado{0} especifica que una URL completa, eliminada    ", """")
            localSw.WriteLine("  '''       para su uso como referencia, se envía como información de referencia cuando se realizan   ")
            localSw.WriteLine("  '''       solicitudes del mismo origen desde un cliente de solicitud particular, y solo la   ")
            localSw.WriteLine("  '''       serialización ASCII del origen de el cliente de solicitud se envía como información  ")
            localSw.WriteLine("  '''       de referencia al realizar solicitudes de origen cruzado desde un cliente en particular.</Para>  ")
            localSw.WriteLine("  ''' <Para>3.7. {0}strict-origin-When-cross-origin{0}</Para>   ", """")
            localSw.WriteLine("  ''' <Para>La política {0}origen estricto cuando origen cruzado{0} especifica que una URL completa,    ", """")
            localSw.WriteLine("  '''       despojada para su uso como referencia, se envía como información de referencia cuando  ")
            localSw.WriteLine("  '''       se realizan solicitudes del mismo origen desde un cliente de solicitud particular,  ")
            localSw.WriteLine("  '''       y solo la serialización ASCII del origen del cliente de solicitud al realizar solicitudes de origen cruzado:</Para>  ")
            localSw.WriteLine("  ''' <Para>3.8. {0}unsafe-url{0}</Para>    ", """")
            localSw.WriteLine("  ''' <Para>La política {0}url insegura{0} especifica que se envía una URL completa, eliminada para su uso     ", """")
            localSw.WriteLine("  '''       como referencia, junto con las solicitudes de origen cruzado y las solicitudes del mismo   ")
            localSw.WriteLine("  '''       origen realizadas desde un cliente en particular.</Para>  ")
            localSw.WriteLine("  ''' <Para>3.9. La cadena vacía</Para>  ")
            ' The two adjacent placeholders give an empty quoted pair in the middle of the
            ' sentence.
            localSw.WriteLine("  ''' <Para>La cadena vacía {0}{0} no corresponde a una política de referencia, lo que provoca un retroceso a una    ", """")
            localSw.WriteLine("  '''       política de referencia definida en otro lugar, o en el caso de que no esté disponible dicha   ")
            localSw.WriteLine("  '''       política de nivel superior, por defecto a {0}no-referrer-When-downgrade{0}. </Para>    ", """")
            localSw.WriteLine("  ''' <code>  ")
            localSw.WriteLine("  ''' <![CDATA[  ")
            ' An HTML anchor with quoted attribute values is written inside the second CDATA
            ' section.
            localSw.WriteLine("  ''' <a href = {0}http://example.com{0} referrerpolicy={0}origin{0}>    ", """")
            ' An apostrophe right after the triple apostrophe gives a doc-comment line that also
            ' holds a plain comment marker.
            localSw.WriteLine("  ''' 'Via a meta element With a name Of referrer.   ")
            localSw.WriteLine("  ''' ]]>  ")
            localSw.WriteLine("  ''' </code>  ")
            localSw.WriteLine("  ''' </remarks>  ")

            localSw.Flush()
            Return localSw.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Returns a complete Sub that opens a save-file dialog. This is the text PruebaTextoLargo
    ''' colours, and most of its lines keep trailing spaces as written.
    ''' </summary>
    Public Shared Function TextoLargo() As String

        Using localSw As New StringWriter

            ' A doc-comment line of dashes, followed by summary tags, comes before the Sub
            ' declaration.
            localSw.WriteLine("  ''' -------------------------------------------------   ")
            localSw.WriteLine("  ''' <summary>  ")
            localSw.WriteLine("  '''    Abre un cuadro de dialogo [SaveFileDialog] ,   ")
            localSw.WriteLine("  '''    Pide un nombre de fichero,   ")
            localSw.WriteLine("  '''    Graba el texto en disco   ")
            localSw.WriteLine("  ''' </summary>  ")
            localSw.WriteLine("  ''' -------------------------------------------------  ")
            ' The declaration line carries an Implements clause with a dotted member name and two
            ' trailing spaces.
            localSw.WriteLine("  Public Sub SaveFileDialog() Implements ISaveFileTextos2020.SaveFileDialog  ")
            localSw.WriteLine("      '---------------------------  ")
            localSw.WriteLine("      ' Control de datos de entrada / Control de parámetros,   ")
            localSw.WriteLine("      ' Se hace en la función que hace el trabajo de [Save]  ")
            localSw.WriteLine("      ' /Eof control  ")
            localSw.WriteLine("      '---------------------------  ")
            localSw.WriteLine("      Try  ")
            localSw.WriteLine("          ' Configure save file dialog box  ")
            ' This statement runs over five written lines, up to the closing brace of the With
            ' initializer.
            localSw.WriteLine("          Dim dlg As Microsoft.Win32.SaveFileDialog = New Microsoft.Win32.SaveFileDialog With {  ")
            ' The format argument turns this into .DefaultExt = ".txt", ' // Default file
            ' extension, a string literal followed by a comment that itself contains two slashes.
            localSw.WriteLine("              .DefaultExt = {0}.txt{0}, ' // Default file extension  ", """")
            localSw.WriteLine("              .Title = {0}Guardar un documento de texto{0},   ", """")
            ' Gives two quoted literals joined by &, the first with a leading space and pipes
            ' inside the quotes.
            localSw.WriteLine("              .Filter = {0} Documentos Txt |*.txt{0} & {0}| All Files |*.*{0}   ", """")
            localSw.WriteLine("             }  ")
            ' A line of just two spaces. Whitespace-only lines like this separate the blocks of
            ' the sample.
            localSw.WriteLine("  ")
            localSw.WriteLine("          ' si hay un titulo para la ventana especial - Mostrarlo  ")
            localSw.WriteLine("          If String.IsNullOrWhiteSpace(TituloVentanaFileDialog) = False Then  ")
            localSw.WriteLine("              dlg.Title = TituloVentanaFileDialog  ")
            localSw.WriteLine("          End If  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("          ' Si existe nombre de fichero mostrarlo  ")
            localSw.WriteLine("          If Not (Me.NombreFicheroFileInfo Is Nothing) Then  ")
            localSw.WriteLine("              dlg.FileName = Me.NombreFicheroFileInfo.FullName  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("              '-*--*--*--*---*--*--*---*--*---  ")
            localSw.WriteLine("              'Añadir la extension del (nuevo) documento al filter  ")
            localSw.WriteLine("              '---------------------------------  ")
            localSw.WriteLine("              ' A) Obtengo la extension con punto y en minúsculas  ")
            ' A chained member access ending in a call without parentheses.
            localSw.WriteLine("              Dim localExtensionConPunto As String = NombreFicheroFileInfo.Extension.ToLower  ")
            localSw.WriteLine("              ' B) Si la extension del fichero no es txt, (porque txt ya esta puesta)  ")
            ' After formatting, .ToUpper is called directly on the literal ".txt", so a closing
            ' quote is followed at once by a member access.
            localSw.WriteLine("              If String.Equals(localExtensionConPunto.ToUpper, {0}.txt{0}.ToUpper) = False Then  ", """")
            localSw.WriteLine("                  ' B1) Quitar el punto  ")
            localSw.WriteLine("                  Dim localExtensionSINPunto As String = localExtensionConPunto.Remove(0, 1)  ")
            localSw.WriteLine("                  ' B2) Poner la primera letra en mayúsculas -> Ejemplo [html] --> [Html]  ")
            ' Substring, ToUpper and & on one line, with numeric arguments.
            localSw.WriteLine("                  localExtensionSINPunto = localExtensionSINPunto.Substring(0, 1).ToUpper & localExtensionSINPunto.Substring(1)  ")
            localSw.WriteLine("                  ' B3) Formatear una cadena para añadirla al filter  ")
            ' The two quotes land inside a comment line, so quoted text appears after the
            ' apostrophe.
            localSw.WriteLine("                  '     Ejemplo final   -> {0}Html documentos|*.html|Txt documents|*.txt|All Files|*.*{0}  ", """")
            localSw.WriteLine("                  '     Cadena a montar ->[Html documentos|*.html|]  ")
            localSw.WriteLine("                  '     - observa que la primera va sin puntos y en mayúsculas  ")
            localSw.WriteLine("                  '     - y la segunda va con punto y en minúsculas.  ")
            localSw.WriteLine("                  '     - observa también la barra [|] de separación al final  ")
            ' WriteLine with a single string does no formatting, so {0} and {1} are written as
            ' they stand. Each doubled quote in the Visual Basic literal comes out as one quote,
            ' so the sample reads String.Format("Archivos {0} |*{1}|", localExtensionSINPunto,
            ' localExtensionConPunto).
            localSw.WriteLine("                  Dim localCadenaNuevoFilter As String = String.Format(""Archivos {0} |*{1}|"", localExtensionSINPunto, localExtensionConPunto)  ")
            localSw.WriteLine("                  ' B4) Añadirla al filter  ")
            localSw.WriteLine("                  dlg.Filter = localCadenaNuevoFilter & dlg.Filter  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("                  '-*--*--*--*---*--*--*---*--*---  ")
            localSw.WriteLine("                  ' Cambiar el titulo de la ventana (si no esta declarada)  ")
            localSw.WriteLine("                  If String.IsNullOrWhiteSpace(TituloVentanaFileDialog) = True Then  ")
            ' As on the filter line, the doubled quotes become single quotes and {0} stays
            ' literal, giving a format string with square brackets inside it.
            localSw.WriteLine("                      dlg.Title = String.Format(""Guardar [Save] (en disco) un documento del tipo [{0}]"", localExtensionSINPunto)  ")
            localSw.WriteLine("                  End If  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("              End If  ")
            localSw.WriteLine("          End If  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("          '// Show save file dialog box  ")
            ' A generic type written as Nullable(Of Boolean) and a call with no parentheses.
            localSw.WriteLine("          Dim result As Nullable(Of Boolean) = dlg.ShowDialog  ")
            localSw.WriteLine("  ")
            localSw.WriteLine("          ' // Process save file dialog box results  ")
            ' A nullable value compared with True inside parentheses.
            localSw.WriteLine("          If (result = True) Then  ")
            localSw.WriteLine("              ' obtener el nombre del fichero  ")
            localSw.WriteLine("              ' actualizar la propiedad nombre del fichero  ")
            ' A New expression with a fully qualified type name.
            localSw.WriteLine("              Me.NombreFicheroFileInfo = New System.IO.FileInfo(dlg.FileName)  ")
            localSw.WriteLine("              ' llamar al proceso que realmente graba el texto en el disco  ")
            localSw.WriteLine("              Call SaveFile(Me.NombreFicheroFileInfo)  ")
            localSw.WriteLine("          End If  ")
            localSw.WriteLine("  ")
            ' The Catch clause has an empty body, so End Try follows directly.
            localSw.WriteLine("      Catch ex As Exception  ")
            localSw.WriteLine("      End Try  ")
            localSw.WriteLine("  ")
            ' End Sub closes the sample, and the last WriteLine adds a line of two spaces after
            ' it.
            localSw.WriteLine("  End Sub  ")
            localSw.WriteLine("  ")

            ' The returned string ends with that two-space line and its line break.
            localSw.Flush()
            Return localSw.ToString()
        End Using

    End Function

End Class
