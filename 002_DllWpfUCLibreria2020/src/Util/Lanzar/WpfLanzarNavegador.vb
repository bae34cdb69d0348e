#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Controls

#End Region

Namespace Util.Lanzar


''' <summary>
''' Intenta lanzar el navegador web configurado por defecto.
''' </summary>
Public NotInheritable Class WpfLanzarUnTextoToNavegador

#Region "CTOR"

    ''' <summary>
    ''' Evita que se pueda crear instancias de esta clase
    ''' </summary>
    Private Sub New()

    End Sub

#End Region
    ''' <summary>
    ''' Lanzamos el navegador configurado por defecto
    ''' Le pedimos que nos muestre una direccion
    ''' que en sí no es importante. Abrimos el navegador.
    ''' Usamos "http://www.about.blank"
    ''' </summary>
    Public Shared Sub TryLanzarNavegadorPorDefecto()


        ' Any failure is thrown as InvalidOperationException with the original as inner exception,
        ' unlike MostarTextoToNavegador, which returns an invalid result.
        Try
            Using lanzador As New LanzarLinkProcessStartCqs("http://www.about.blank")
                ' Intentamos abrir una pagina web ( no accesible via internet )
                DirectCast(lanzador, Util.Command.DelegateCommand).Execute("http://www.about.blank")
            End Using

        Catch ex As Exception
            Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine("ERROR EN: >" &
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name & ">" &
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & ">" &
                             System.Reflection.MethodBase.GetCurrentMethod().Name
                                 )
                ' The time is converted to UTC but formatted with the current culture.
                sw.WriteLine("FECHA (UTC)  : " & Date.Now.ToUniversalTime.ToString(Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine("DESCRIPCION  : ")
                sw.WriteLine("Problemas al cargar la página http://www.about.blank")
                sw.WriteLine("MENSAJE DEL SISTEMA : ")
                sw.WriteLine(ex.Message)
                sw.Flush()
                ' Throwing inside Using still disposes the writer before the exception leaves.
                Throw New InvalidOperationException(sw.ToString, ex)

            End Using
        End Try

    End Sub

    ''' <summary>
    ''' Muestra un texto en el navegador web predeterminado del sistema.
    ''' </summary>
    Public Shared Function MostarTextoToNavegador(paramTexto As String) As ValidationResult

        ' Start as Nothing so the Finally block can tell how far the setup got.
        Dim fichTempHtml As FileInfo = Nothing
        Dim borrarDirectorioTemp As Boolean = False
        Dim directorioTemp As DirectoryInfo = Nothing

        Try

            ' Creamos un fichero temporal 
            Dim rutaFichTemporal As String = Path.GetTempFileName
            ' Obtenemos el directorio 
            Dim rutaDirectorioTemp As String = Path.GetDirectoryName(rutaFichTemporal)
            ' Obtenemos una ruta hacia un fichero temporal
            ' pero usamos la extension html
            Dim nombreFichSinExtension As String = Path.GetFileNameWithoutExtension(rutaFichTemporal)
            ' Same base name as the temporary file but with .html, so the browser opens it as a
            ' page.
            fichTempHtml = New FileInfo(Path.Combine(rutaDirectorioTemp, nombreFichSinExtension & ".html"))
            fichTempHtml.Refresh()
            directorioTemp = fichTempHtml.Directory
            ' GetTempFileName has just created a file there, so this branch is normally skipped;
            ' the directory is removed later only if it was created here.
            If Not directorioTemp.Exists Then
                directorioTemp.Create()
                borrarDirectorioTemp = True
            End If
            ' Only the name of the temporary file is needed; the empty file itself is removed.
            File.Delete(rutaFichTemporal)
            ' A leftover file with the same name is removed before writing.
            If fichTempHtml.Exists Then
                fichTempHtml.Delete()
            End If
            ' Creamos una secuencia de texto 
            ' en formato html
            Dim textoHtml As String
            ' Double quote used for the {0} placeholders in the attributes below.
            Dim str_Comillas As String = CChar(Char.ConvertFromUtf32(&H22)) ' comila doble "
            Using sw As New StringWriter
                sw.WriteLine("")
                sw.WriteLine("<!DOCTYPE html> ")
                sw.WriteLine("<html lang = {0}spa{0} xml:lang = {0}spa{0}>", str_Comillas)
                sw.WriteLine("<head>")
                sw.WriteLine("<meta  charset = {0}utf-8{0} />", str_Comillas)
                sw.WriteLine("<title> Muestra un texto en una pagina web </title> ")
                sw.WriteLine("<meta name = {0}viewport{0} content = {0}width=device-width, initial-scale=1.0{0} />", str_Comillas)
                sw.WriteLine("<meta name = {0}description{0} content={0}Muestra un texto en una pagina web{0}>", str_Comillas)
                sw.WriteLine(" <style> ")
                sw.WriteLine("     html { ")
                sw.WriteLine("         min-height:100%; ")
                sw.WriteLine("         position:relative; ")
                sw.WriteLine("     } ")
                sw.WriteLine("")
                sw.WriteLine("     body {margin:0; ")
                sw.WriteLine("          background-Color:White; ")
                sw.WriteLine("     } ")
                sw.WriteLine()
                sw.WriteLine("     footer { ")
                sw.WriteLine("            background-Color:lightblue; ")
                sw.WriteLine("            position:absolute; ")
                sw.WriteLine("            bottom:0; ")
                sw.WriteLine("            width:100%; ")
                sw.WriteLine("            height:40px; ")
                sw.WriteLine("            color:black; ")
                sw.WriteLine("     } ")
                sw.WriteLine(" ")
                sw.WriteLine("     .text-center { ")
                sw.WriteLine("         Text-align:center; ")
                sw.WriteLine("     } ")
                sw.WriteLine("    </style> ")
                sw.WriteLine("</head>")
                sw.WriteLine("<body>")
                sw.WriteLine("")
                sw.WriteLine("<hr />")
                sw.WriteLine(" <!-- Inicio etiqueta PRE (C&#243;digo Coloreado con etiquetas span) --> ")
                sw.WriteLine("<pre Class={0}Pre_Class{0}>", str_Comillas)
                ' Damos texto a la etiqueta pre
                sw.WriteLine("")
                ' Nothing shows a placeholder line. The text goes into the pre element as is,
                ' without HTML encoding, so < and & are read as markup.
                If paramTexto Is Nothing Then
                    sw.WriteLine("Texto con valor Nothing")
                Else
                    sw.WriteLine(paramTexto)
                End If
                sw.WriteLine("")
                sw.WriteLine("</pre>")
                sw.WriteLine("  <!-- /Eof etiqueta PRE --> ")
                sw.WriteLine("")
                sw.WriteLine("<hr />")
                sw.WriteLine("")
                sw.WriteLine("")
                sw.WriteLine("<footer>")
                ' {1} is the current year.
                sw.WriteLine("  <p Class={0}text-center{0}>  &#169; 1997 - {1} - Sitio de Ejemplo</p> ", str_Comillas, Date.Now.Year)
                sw.WriteLine("</footer>")
                sw.WriteLine("</body>")
                sw.WriteLine("</html>")
                sw.Flush()
                textoHtml = sw.ToString()
            End Using
            ' Grabamos el fichero html
            Using fsave As New Util.IO.FileSaveTxtCqs2021(fichTempHtml)
                fsave.TextoQueSeGrabaEnDisco = textoHtml
                fsave.ExecuteTrabajo()
            End Using
            ' Intentamos lanzar el visor
            Using lanzador As New LanzarLinkProcessStartCqs(fichTempHtml.FullName)
                ' The viewer starts only if the command says it can.
                If lanzador.CanExecute Then
                    lanzador.Execute()
                    ' The browser may read the page long after this returns, so a page handed to it
                    ' stays in the temporary folder and is not deleted in Finally.
                    fichTempHtml = Nothing
                End If
            End Using
            ' Both waits block the calling thread, the UI thread when called from WPF.
            Thread.Sleep(1000)
            Return New ValidationResult(True, String.Empty)

        Catch ex As Exception
            ' Errors come back as an invalid result with the message, not as exceptions.
            Return New ValidationResult(False, ex.Message)

        Finally

            ' Runs on both paths, so a failure also waits a second before cleanup.
            Thread.Sleep(1000)
            If Not fichTempHtml Is Nothing Then
                fichTempHtml.Refresh()
                If fichTempHtml.Exists Then
                    fichTempHtml.Delete()
                    fichTempHtml = Nothing
                End If
            End If
            If borrarDirectorioTemp Then
                directorioTemp.Refresh()
                If Not directorioTemp Is Nothing Then
                    If directorioTemp.Exists Then
                        If directorioTemp.GetFiles.Count = 0 Then
                            ' Delete(False) is not recursive; the directory stays if any file
                            ' remains in it.
                            directorioTemp.Delete(False)
                        Else
                        End If
                    End If
                End If
            End If

        End Try

    End Function

End Class
End Namespace
