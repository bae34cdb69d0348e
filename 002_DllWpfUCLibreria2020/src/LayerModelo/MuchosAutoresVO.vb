Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization


Namespace LayerModelo


'List(Of T) Clase que representa una lista de objetos a los que se puede obtener acceso por medio de un índice.

<Serializable(), XmlInclude(GetType(System.Text.UnicodeEncoding))> _
Public Class MuchosAutoresVO
    Inherits List(Of UnAutorVO)
    Implements IDisposable

    'Implementación del patron DISPOSE 
    Private campoDisposedValue As Boolean = False

    ''' <summary>
    ''' This one encoding is used for the in-memory XML, for saving and for loading files. Changing
    ''' it changes the on-disk format of new files.
    ''' </summary>
    Private Property XMLCodificacion As System.Text.Encoding = System.Text.Encoding.Unicode

    ''' <summary>
    ''' Not public: instances come from CreateNew or from derived classes.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Shared Function CreateNew() As MuchosAutoresVO
        Dim oCreateNew As New MuchosAutoresVO()
        Return (oCreateNew)
    End Function
    ''' <summary>
    ''' True once Dispose has run. At that point the list is already empty.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' The flag is set first, so a second or nested call does nothing. Authors are disposed only
    ''' when called from Dispose(). Nothing entries and authors already disposed are skipped.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            If paramQuienMeLLama Then
                ' Liberar aquí otros objetos que implementen 
                ' la interfaz IDisposable. 
                'Por ejemplo:
                For Each item As UnAutorVO In Me
                    If Not item Is Nothing Then
                        If Not item.IsDisposed Then
                            item.Dispose()
                            item = Nothing
                        End If
                    End If
                Next
            End If
            ' The list is emptied in both paths, so a disposed instance always has Count = 0.
            Me.Clear()
        End If
    End Sub

#Region " IDisposable Support "

    ' Visual Basic agrega este código para implementar 
    ' de forma correcta la interfaz Dispose.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código, ponga el código de limpieza
        ' en Dispose(ByVal disposing As Boolean).
        Dispose(True)
        ' Keeps any finalizer a derived class adds from running after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Saber si los Autores 
    ''' </summary>
    ''' <returns>
    ''' Fragmento del documento metadatos.xml
    ''' </returns>
    Public Function ToMeta() As String
        Return ToMeta(False)
    End Function
    ''' <summary>
    ''' An empty list returns an empty string, with no header comment even when one is requested.
    ''' </summary>
    Public Function ToMeta(ByVal MostrarComentarios As Boolean) As String
        Using mToMeta As New StringWriter()
            If (Me.Count > 0) Then
                Dim oUnAutor As UnAutorVO = Nothing
                If MostrarComentarios Then
                    mToMeta.WriteLine("<!--  '  --> ")
                    mToMeta.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                End If
                Dim enumerador As System.Collections.IEnumerator = Me.GetEnumerator()
                enumerador.Reset()
                While enumerador.MoveNext()
                    oUnAutor = UnAutorVO.CreateNew
                    oUnAutor = CType(enumerador.Current, UnAutorVO)
                    ' The header comment is written once for the whole list. Each author is always
                    ' asked for its fragment without comments, unlike the Dublin Core version
                    ' below.
                    mToMeta.WriteLine(oUnAutor.ToMeta(False))
                End While
            End If
            Return mToMeta.ToString
        End Using
    End Function
    Public Function ToMetaDublinCore() As String
        Return ToMetaDublinCore(False)
    End Function
    ''' <summary>
    ''' An empty list returns an empty string, with no header comment.
    ''' </summary>
    Public Function ToMetaDublinCore(ByVal MostrarComentarios As Boolean) As String
        Using mToMetaDublinCore As New StringWriter()
            If (Me.Count > 0) Then
                Dim oUnAutor As UnAutorVO = Nothing
                If MostrarComentarios Then
                    mToMetaDublinCore.WriteLine("<!--  '  --> ")
                    mToMetaDublinCore.WriteLine("<!-- Autor(es), El autor del documento  --> ")
                End If
                Dim enumerador As System.Collections.IEnumerator = Me.GetEnumerator()
                enumerador.Reset()
                While enumerador.MoveNext()
                    oUnAutor = UnAutorVO.CreateNew
                    oUnAutor = CType(enumerador.Current, UnAutorVO)
                    ' Here the flag is passed through, so with comments on, each author adds its
                    ' own comments after the shared header.
                    mToMetaDublinCore.WriteLine(oUnAutor.ToMetaDublinCore(MostrarComentarios))
                End While
            End If
            Return mToMetaDublinCore.ToString
        End Using
    End Function


#Region " XMLSupport "

    '{ Serializacion/Deserialización XML  del objeto de negocio  MuchosAutoresVO a un XMLDocument  }
    'Serialización binaria (Formato Soap).  Para el paso de objetos a través de Internet y firewalls

    'Hay que tener en cuenta que sólo se  serializan        ...
    '                            * Los campos públicos
    '                            * Las propiedades de lectura/escritura públicas


    '{  Serialización / deserialización XML del objeto  MuchosAutoresVO     }
    '{  Utilizar un control StringWriter como flujo de destino  XML         }
    '{  Serializar un objeto                                                }
    '{  To Xml                                                              }
    '{  Utilizar un control StringReader como flujo de datos XML            }
    '{  Deserializar un objeto                                              }
    '{  Load/save from Xml                                                  }
    '{  Cargar/Guardar a través de un objeto Stream (flujo de datos XML)    }

    ' Serializa a un fichero de texto lleno de datos estructurados   XML
    ' Asegúrate de que la clase MuchosAutoresVO y todas las  clases 
    ' descendientes    están marcadas como [Serializable()]

    ''' <summary>
    ''' Método que genera una cadena estructurada para XML
    ''' con los datos del objeto MuchosAutoresVO
    ''' </summary>
    ''' <returns>
    ''' Una cadena estructurada para XML con los datos del objeto MuchosAutoresVO
    ''' </returns>
    Public Function XMLToCadena() As String
        ' Without the header comment, so the result does not depend on the current time.
        Return XMLToCadena(False)
    End Function

    ''' <summary>
    ''' Funcion para Serializa los datos de un objeto MuchosAutoresVO,
    ''' a un string.  Asegúrate que la clase MuchosAutoresVO y todas 
    ''' la clases descendientes están marcadas como [Serializable()]
    ''' </summary>
    ''' <returns>
    ''' Una cadena estructurada para XML con los datos del objeto MuchosAutoresVO
    ''' </returns>
    ''' <remarks>
    ''' Asegúrate de que la clase MuchosAutoresVO y todas  las clases descendientes 
    ''' están marcadas como [Serializable()]
    ''' </remarks>
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        Dim flujoMemoria As System.IO.MemoryStream = Nothing
        Dim sr As System.IO.StreamReader = Nothing
        Dim resultadoXML As String = String.Empty
        Dim tw As XmlTextWriter = Nothing

        Try

            ' Declarar un flujo de memoria, objeto     StreamReader y objeto XmlTextWriter.
            ' XmlTextWriter para dar formato al archivo de salida.
            ' Leer el archivo XML creado en el objeto StreamReader.
            ' Limpiar.

            'Haremos el  'set' de las propiedades XML  [Namespaces, Prefijos, etc ...]

            flujoMemoria = New System.IO.MemoryStream(2048)
            ' No WriteStartDocument is called, so the output has no XML declaration and starts at
            ' the root element.
            tw = New System.Xml.XmlTextWriter(flujoMemoria, XMLCodificacion)

            ' Utilizar sangría automática.
            tw.Formatting = System.Xml.Formatting.Indented
            tw.WriteStartElement(XMLGetNombreNodoRaiz)

            ' The comment goes right after the root start tag, before any author.
            If paramMostrarComentarios Then tw.WriteComment(XMLGetTextoComentarioFichero)
            '' Implementar el conjunto de nodos (0..n) que existan en su caso 
            '' Utilizar el método propio WriteRaw de la clase XmlTextWriter


            Dim oUnAutorVO As UnAutorVO = UnAutorVO.CreateNew
            Dim index As Integer = 0
            If (Me.Count > 0) Then
                For index = 0 To Me.Count - 1
                    oUnAutorVO = Item(index)
                    tw.WriteRaw(Environment.NewLine)
                    ' WriteRaw inserts the author's text unescaped, so UnAutorVO.XMLToCadena must
                    ' return one well-formed element. Indented formatting does not apply to raw
                    ' text, which is why each author is preceded by a newline here.
                    tw.WriteRaw(oUnAutorVO.XMLToCadena)
                Next
                ' A closing newline is written only when there are authors, so the end tag starts
                ' on its own line.
                tw.WriteRaw(Environment.NewLine)
            End If

            tw.WriteEndElement()
            ' Flush must come before the Seek, or bytes still buffered in the writer are missing
            ' from the stream read back below.
            tw.Flush()

            flujoMemoria.Seek(0, SeekOrigin.Begin)
            ' A StreamReader created without an encoding picks it from the byte order mark and
            ' falls back to UTF-8. The encoding used by the writer above has to stay detectable
            ' that way.
            sr = New System.IO.StreamReader(flujoMemoria)
            resultadoXML = sr.ReadToEnd
            'fin:  SERIALIZAR EL OBJETO A XML 

        Catch ex As Exception
            Throw
        Finally
            If (sr IsNot Nothing) Then
                sr.Close()
                sr = Nothing
            End If
            If tw IsNot Nothing Then
                tw = Nothing
            End If
            If flujoMemoria IsNot Nothing Then
                flujoMemoria = Nothing
            End If
        End Try
        Return resultadoXML
    End Function

    ' Método  FromXML( pUnaCadenaXML as String)  sobrecargado...
    '    ------------------------------------------------------------
    '    FromXML(UnaCadenaXML as String)     Archivo XML
    '


    ''' <summary>
    ''' Lee los datos de un objeto MuchosAutoresVO desde una cadena en XML
    ''' </summary>
    ''' <param name="pUnaCadenaXML">
    ''' La cadena conteniendo los datos del objeto en formato XML a leer
    ''' </param>
    ''' <remarks>
    ''' Lee los datos de un objeto MuchosAutoresVO desde una cadena en XML
    ''' </remarks>
    ''' <exception cref="System.ArgumentNullException">
    ''' Si el parámetro cadena cadena XML es una cadena vacia
    ''' </exception>
    Public Sub XMLFromCadena(ByVal pUnaCadenaXML As String)
        If (pUnaCadenaXML Is Nothing) Then Throw (New System.ArgumentNullException("UnaCadenaXML", "La cadena con el documento XML no puede ser nothing"))

        ' An empty string clears the list without parsing. Nothing is rejected above with
        ' ArgumentNullException.
        If (pUnaCadenaXML = String.Empty) Then
            Me.Clear()
        Else
            Dim flujoMemoria As System.IO.MemoryStream = Nothing
            Dim escritor As System.IO.StreamWriter = Nothing
            Dim lector As System.Xml.XmlTextReader = Nothing

            Try
                flujoMemoria = New System.IO.MemoryStream(2048)
                escritor = New System.IO.StreamWriter(flujoMemoria)
                'HACEMOS : Deserializar un objeto                                 
                'Metemos en el flujo de memoria la cadena           
                escritor.Write(pUnaCadenaXML)
                escritor.Flush()
                'Situamos al flujo en la posicion cero
                flujoMemoria.Seek(0, SeekOrigin.Begin)
                ' The list is cleared before parsing starts. After a read error shown below, it
                ' holds only the authors read before the error, not the previous contents.
                Me.Clear()
                lector = New System.Xml.XmlTextReader(flujoMemoria)
                ' Positions on the root element; the first Read in the loop then moves to its
                ' first child.
                lector.MoveToContent()
                ' El primer nodo no es elemento sino que es     ... Raíz.
                'Avanzamos por el flujo
                Dim oUnAutorVO As UnAutorVO = UnAutorVO.CreateNew
                ' A new author is created for each match, so each list entry is a separate
                ' instance.
                While (Not lector.EOF)
                    ' Only the author element name is matched, at any depth, and the root name
                    ' is never checked. ReadOuterXml moves the reader past the whole author
                    ' element, so its children are not visited again by the loop.
                    If (lector.NodeType = XmlNodeType.Element) AndAlso lector.Name.Equals(oUnAutorVO.XMLGetNombreNodoRaiz) Then
                        Dim myXml As String = lector.ReadOuterXml
                        oUnAutorVO = UnAutorVO.CreateNew
                        oUnAutorVO.XMLFromCadena(myXml)
                        Me.Add(oUnAutorVO)
                    Else
                        lector.Read()
                    End If
                End While
                'fin:  DESERIALIZAR EL OBJETO A XML 

            Catch exXmlException As System.Xml.XmlException

                Using sb As New System.IO.StringWriter()
                    sb.WriteLine("Problemas en la lectura del fichero")
                    sb.WriteLine("ERROR : System.Xml.XmlException")
                    sb.WriteLine()
                    sb.WriteLine("Normalmente se produce porque el formato del fichero")
                    sb.WriteLine("no es el adecuado y los datos no se pueden leer.")
                    sb.WriteLine("Este error puede deberse:")
                    sb.WriteLine(" a) Has elegido un fichero que no es XML ")
                    sb.WriteLine()
                    sb.WriteLine("SOLUCION: No se lee nada")
                    sb.Flush()
                    System.Windows.MessageBox.Show(sb.ToString(), "Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)
                End Using

            Catch InvalidCastException As System.InvalidCastException
                Using sb As New System.IO.StringWriter()
                    sb.WriteLine("Problemas en la lectura del fichero")
                    sb.WriteLine("ERROR : System.InvalidCastException")
                    sb.WriteLine("")
                    sb.WriteLine("Normalmente se produce porque el formato del fichero")
                    sb.WriteLine(" no es el adecuado y los datos no se pueden leer.")
                    sb.WriteLine("Este error puede deberse:")
                    sb.WriteLine(" a) Has elegido un fichero que no es XML, ")
                    sb.WriteLine(" b) El fichero ha sido modificado manualmente de")
                    sb.WriteLine(" forma poco afortunada.")
                    sb.WriteLine("")
                    sb.WriteLine("SOLUCION: No se lee nada")
                    sb.Flush()
                    System.Windows.MessageBox.Show(sb.ToString(), "Problemas", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk, System.Windows.MessageBoxResult.OK, System.Windows.MessageBoxOptions.None)
                End Using

            Catch ex As Exception
                Throw
            Finally
                If (escritor IsNot Nothing) Then
                    escritor.Close()
                    escritor = Nothing
                End If
                If (lector IsNot Nothing) Then
                    lector = Nothing
                End If
                If (flujoMemoria IsNot Nothing) Then
                    flujoMemoria = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Devuelve el nombre de nodo raiz
    ''' </summary>
    ''' <returns>
    ''' Nombre del nodo raiz
    ''' </returns>
    Friend Function XMLGetNombreNodoRaiz() As String
        ' DeclaringType is this class even when called on a derived instance, so the root element
        ' is always named after this class. Renaming the class changes the written root name;
        ' reading does not depend on it.
        Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
    End Function

    ''' <summary>
    ''' Método con el texto comentario para el fichero
    ''' </summary>
    ''' <returns>Comentario para el fichero</returns>
    Friend Function XMLGetTextoComentarioFichero() As String
        Using mstrComentarioXML As New StringWriter()
            ' -----------------------
            mstrComentarioXML.WriteLine("")
            mstrComentarioXML.WriteLine("     ............................................................ ")
            ' The UTC time is formatted with the current culture, so the text varies between
            ' machines.
            mstrComentarioXML.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Now.ToUniversalTime)
            mstrComentarioXML.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
            mstrComentarioXML.WriteLine("     Autor: mailto:administrador@autor.example")
            mstrComentarioXML.WriteLine("     ............................................................ ")
            mstrComentarioXML.Write("    ")
            ' -------------------------------------
            mstrComentarioXML.Flush()
            Return (mstrComentarioXML.ToString)
        End Using
    End Function

    ''' <summary>
    ''' Metodo que crea una ruta valida en el sistema de archivos
    ''' para almacenar el fichero de configuracion para este producto
    ''' </summary>
    ''' <param name="soloElNombreFicheroSinExtension">
    ''' Parámetro con el nombre del fichero 
    ''' </param>
    ''' <returns>
    ''' Se devuelve la ruta con el nombre del fichero para la configuración
    ''' </returns>
    ''' <exception cref="System.ArgumentNullException">
    ''' Si el nombre del fichero de configuración es nulo
    ''' </exception>
    Public Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
        ' Both Nothing and an empty string are rejected here. The built text is passed as the
        ' exception's only argument.
        If (String.IsNullOrEmpty(soloElNombreFicheroSinExtension)) Then
            Using sb As New StringWriter
                sb.WriteLine()
                sb.WriteLine("ERROR EN: >{0}>{1}>{2}",
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine("DESCRIPCION: ")
                sb.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                sb.WriteLine("Cadena recibida = [{0}] ", soloElNombreFicheroSinExtension)
                sb.Flush()
                Throw (New System.ArgumentNullException(sb.ToString))
            End Using
        End If

        Dim PathCarpetaAplicacion As String = String.Empty
        Dim rutaConNombreFichero As String = String.Empty

        Try
            'C:\Users\x\AppData\Roaming 
            PathCarpetaAplicacion = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            'c:\Users\x\AppData\Roaming\evsatix\
            PathCarpetaAplicacion = IO.Path.Combine(PathCarpetaAplicacion, "evsatix")
            'c:\Users\x\AppData\Roaming\evsatix\Acerca\
            PathCarpetaAplicacion = IO.Path.Combine(PathCarpetaAplicacion, soloElNombreFicheroSinExtension)
            ' Example: "Autores" gives <ApplicationData>\<fixed folder>\Autores\Autores.xml. The
            ' name is used both as the folder and as the file name.
            rutaConNombreFichero = IO.Path.Combine(PathCarpetaAplicacion, soloElNombreFicheroSinExtension & ".xml")
            'Si no existe la ruta la creamos
            If (Not System.IO.Directory.Exists(PathCarpetaAplicacion)) Then System.IO.Directory.CreateDirectory(PathCarpetaAplicacion)
        Catch exError As Exception
            Using sb As New StringWriter
                sb.WriteLine()
                sb.WriteLine("ERROR EN: >{0}>{1}>{2}",
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(exError.Message)
                sb.Flush()
                Throw (New System.Exception(sb.ToString, exError))
            End Using
        End Try
        Return rutaConNombreFichero
    End Function

    ''' <summary>
    ''' Carga los datos desde un fichero con formato XML
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">
    ''' El nombre del fichero en formato XML desde donde cargamos los
    ''' datos del objeto XMLLoadFile 
    ''' </param>
    Public Function XMLLoadFile(ByVal paramNombreFicheroXML As String) As String

        Try
            ''hace: carga un objeto desde XML (Deserialización)
            'Cargar/Guardar a través de un objeto Stream (flujo de datos XML)
            Dim myCadenaXML As String = String.Empty
            ' StreamReader still honours a byte order mark when an encoding is given, so files
            ' written by XMLSaveFile read back the same way. The raw file text is returned even
            ' when XMLFromCadena reported a read error.
            Using lector As New StreamReader(paramNombreFicheroXML, XMLCodificacion)
                myCadenaXML = lector.ReadToEnd()
            End Using
            ' Errors from opening or reading the file end up wrapped below. The original exception
            ' is kept as InnerException.
            XMLFromCadena(myCadenaXML)
            Return (myCadenaXML)
        Catch exErrror As Exception
            Using sb As New StringWriter
                sb.WriteLine()
                sb.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(exErrror.Message)
                sb.Flush()
                Throw (New System.Exception(sb.ToString, exErrror))
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Guarda un documento en formato XML
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">
    ''' Nombre del fichero a guardar en formato XML
    ''' </param>
    Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)

        Try
            ' The text is built before the file is opened, so a serialization failure leaves an
            ' existing file untouched. XMLToDocumento adds the timestamp comment, so two saves of
            ' the same list differ.
            Dim myCadenaXML As String = XMLToDocumento()
            ' FileMode.Create truncates an existing file. Disposing the StreamWriter also closes
            ' this stream.
            Dim fs As New FileStream(paramNombreFicheroXML, FileMode.Create)
            Using sw As New StreamWriter(fs, XMLCodificacion)
                sw.Write(myCadenaXML)
            End Using
        Catch exErrror As Exception
            Using sb As New StringWriter
                sb.WriteLine()
                sb.WriteLine("ERROR EN: >{0}>{1}>{2}",
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(exErrror.Message)
                sb.Flush()
                Throw (New System.Exception(sb.ToString, exErrror))
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Muestra un diálogo para guardar un documento con
    ''' formato XML
    ''' </summary>
    ''' <remarks>Guarda el documento</remarks>
    Public Sub XMLSaveFileDialog()
        Dim nombreFichero As String = Nothing
        Dim paso As String = Nothing
        Try

            Dim oSaveFileDlg As New Microsoft.Win32.SaveFileDialog()
            ' Configura el diálogo GUARDAR archivo para guardar todos los archivos de texto.
            oSaveFileDlg.DefaultExt = ".xml"
            ' The filter format is "description|pattern"; only .xml files are listed.
            oSaveFileDlg.Filter = "xml documents (.xml)|*.xml"
            ' Muestra el cuadro de diálogo GUARDAR archivo.
            Dim resultOfDlg As Boolean? = oSaveFileDlg.ShowDialog()
            ' Procesar resultados de entrada y otox API para lanzar una ventana de diálogo
            ' Queremos : que devuelva un booleano    
            ' true - OK; false - Cancel; null - cerrado de otra manera que no sea 
            ' on OK or Cancel         (o presionar Enter o presionar Esc).
            ' toBooleanDeNullableBoolean
            If resultOfDlg.GetValueOrDefault() Then
                ' Reached only when ShowDialog returned True. Nothing, from a dialog closed any
                ' other way, is treated like Cancel and nothing is saved.
                nombreFichero = oSaveFileDlg.FileName
                ' Grabar el objeto XML
                XMLSaveFile(nombreFichero)
            End If
        Catch ex As Exception
            Using sb As New IO.StringWriter
                sb.Write("ERROR EN:")
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine(".")
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(ex.Message)
                sb.WriteLine("/Eof")
                Throw (New System.Exception(sb.ToString, ex))
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Abre un diálogo para cargar un objeto MuchosAutoresVO
    ''' desde un documento en formato XML
    ''' </summary>
    Public Sub XMLOpenFileDialog()
        Dim nombreFichero As String = Nothing
        Dim paso As String = Nothing
        Try
            Dim oOpenFileDlg As New Microsoft.Win32.OpenFileDialog()
            ' Configura el cuadro de diálogo Abrir archivo para abrir 
            ' por defecto todos los archivos de texto.
            oOpenFileDlg.DefaultExt = ".xml"
            oOpenFileDlg.Filter = "Xml documents (.xml)|*.xml"
            ' Muestra el cuadro de diálogo Abrir archivo.
            'Nota: El diálogo es modal con respecto a la ventana de aplicación.
            ' El usuario no puede cambiar a otra ventana de la aplicación task 
            ' hasta que cierra el cuadro de diálogo.
            Dim resultOfDlg As Boolean? = oOpenFileDlg.ShowDialog()
            ' Procesar resultados de entrada y otox API para lanzar una ventana de diálogo
            ' Queremos : que devuelva un booleano    
            ' true - OK; false - Cancel; null - cerrado de otra manera que no sea 
            ' on OK or Cancel         (o presionar Enter o presionar Esc).
            ' toBooleanDeNullableBoolean
            If resultOfDlg.GetValueOrDefault() Then
                ' Same rule as saving: only True loads, and Nothing or False leave the list as it
                ' was.
                nombreFichero = oOpenFileDlg.FileName
                ' Leer el objeto XML entero
                XMLLoadFile(nombreFichero)
            End If
        Catch ex As Exception
            Using sb As New System.IO.StringWriter
                sb.Write("ERROR EN:")
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                sb.Write(">{0}", System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine(".")
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(ex.Message)
                sb.WriteLine("/Eof")
                Throw (New System.Exception(sb.ToString, ex))
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Genera una cadena en un formato comprensible para el usuario, con los datos serializados en XML
    ''' </summary>
    ''' <returns>
    ''' Una cadena en un formato comprensible para el usuario, con los datos serializados en XML
    ''' </returns>
    Public Function XMLToDocumento() As String
        Try
            ' Errors are rethrown wrapped, with module>class>method in the message and the
            ' original as InnerException.
            Return XMLToCadena(True)
        Catch ex As Exception
            Using sb As New StringWriter
                sb.WriteLine()
                sb.WriteLine("ERROR EN: >{0}>{1}>{2}",
                    System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
                sb.WriteLine("MENSAJE DEL SISTEMA: ")
                sb.WriteLine(ex.Message)
                sb.Flush()
                Throw (New System.Exception(sb.ToString, ex))
            End Using
        End Try
    End Function

#End Region
End Class
End Namespace
