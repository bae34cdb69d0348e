' A WPF user control that takes plain source text, converts it with ColorearVbNetCqs or
' ColorearXamlCqs depending on the language radio button, and shows the result in a second text
' control. Every command's CanExecute handler decides availability from which view radio button is
' checked and whether the relevant text is non-empty. Checking the converted-view radio button is
' the only path that starts a conversion. The result can then be copied, or wrapped in an HTML
' page and opened from the temporary folder. The accept and close commands surface as bubbling
' routed events for the host to handle.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Dll_ColorearCodigo2022.LayerModelo
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar


Namespace LayerVista
Partial Public Class Uc_Coloreador

    ''' <summary>
    ''' Registered once per type with bubble routing, so any ancestor, such as the hosting window,
    ''' can handle it without a reference to this control; both routed events back the custom events
    ''' below.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Coloreador))
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_Coloreador))

    Public Sub New()

        ' El Llamada a este procedimiento es exigido por el diseñador.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' The getter returns an empty string while the named control is still Nothing, which is the
    ''' case before InitializeComponent runs; the setter has no such guard and needs the control to
    ''' exist.
    ''' </summary>
    Public Property ZTextoOriginal As String
        Get
            If ReferenceEquals(ControlTextoEnClaro, Nothing) Then
                Return String.Empty
            End If
            Return ControlTextoEnClaro.ZText
        End Get
        Set(ByVal value As String)
            ControlTextoEnClaro.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only by AccionColorear, so it stays empty until the converted view has been selected
    ''' with some original text.
    ''' </summary>
    ReadOnly Property ZTextoColoreado As String
        Get
            If ReferenceEquals(ControltextoColoreado, Nothing) Then
                Return String.Empty
            End If
            Return ControltextoColoreado.ZText
        End Get
    End Property

    ''' <summary>
    ''' Add and remove are forwarded to the routed event store of the element; the RaiseEvent block
    ''' is empty, so the event is raised through ZOnBotonAceptarPulsado instead.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
#Disable Warning CS0067 ' El evento nunca se usa
#Disable Warning BC42105 ' El evento 'ZBotonAceptarPulsado' nunca se usa
#Disable Warning BC42106 ' Se genera el evento "ZBotonAceptarPulsado", pero se quitó su declaración
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' The event starts at this control and bubbles up the element tree.
    ''' </summary>
    Protected Sub ZOnBotonAceptarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
#Enable Warning BC42106 ' Se genera el evento "ZBotonAceptarPulsado", pero se quitó su declaración
#Enable Warning BC42105 ' El evento 'ZBotonAceptarPulsado' nunca se usa
#Enable Warning CS0067 ' El evento nunca se usa

    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
#Disable Warning CS0067 ' El evento nunca se usa
#Disable Warning BC42105 ' El evento 'ZBotonCancelarPulsado' nunca se usa
#Disable Warning BC42106 ' Se genera el evento "ZBotonCancelarPulsado", pero se quitó su declaración
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event
    Protected Sub ZOnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
#Enable Warning BC42106 ' Se genera el evento "ZBotonCancelarPulsado", pero se quitó su declaración
#Enable Warning BC42105 ' El evento 'ZBotonCancelarPulsado' nunca se usa
#Enable Warning CS0067 ' El evento nunca se usa

    ''' <summary>
    ''' Gate shared by the accept, copy-all and browser commands; for example, with the converted
    ''' view checked but an empty colored text, the result is False and all three stay disabled.
    ''' </summary>
    Private Function HayTextoColoreadoMasSeMuestra() As Boolean
        If ReferenceEquals(ControltextoColoreado, Nothing) Then
            Return False
        End If
        If (RadioButtonVerTextoConvertido.IsChecked.GetValueOrDefault()) AndAlso (ControltextoColoreado.ZText.Length > 0) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' WPF calls this only while CanExecute reported True; marking it handled stops the command
    ''' from routing further.
    ''' </summary>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZOnBotonAceptarPulsado()
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = HayTextoColoreadoMasSeMuestra()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Close is always enabled here and is turned into the cancel routed event.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        ZOnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionCopiarTodo()
        e.Handled = True
    End Sub

    Private Sub MenuEdicionCopyAllCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = HayTextoColoreadoMasSeMuestra()
        e.Handled = True
    End Sub

    Private Sub MenuOpcionesPrpiedadesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionMuestraVentanaPropiedades()
        e.Handled = True
    End Sub

    Private Sub MenuOpcionesPrpiedadesCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub BotonVerEnNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccionVerEnNavegador()
        e.Handled = True

    End Sub

    Private Sub BotonVerEnNavegadorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = HayTextoColoreadoMasSeMuestra()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only selects the converted view; the Checked handler below does the conversion, so a click
    ''' on the radio button and this command follow the same path.
    ''' </summary>
    Private Sub RCBotonColorearCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        RadioButtonVerTextoConvertido.IsChecked = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enabled only while the original view is shown and has text, so after a conversion the
    ''' command stays off until the original view is selected again.
    ''' </summary>
    Private Sub RCBotonColorearCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        If ReferenceEquals(ControlTextoEnClaro, Nothing) Then
            e.CanExecute = False
        ElseIf (RadioButtonVerTextoOriginal.IsChecked.GetValueOrDefault()) AndAlso (ControlTextoEnClaro.ZText.Length > 0) Then
            e.CanExecute = True
        Else
            e.CanExecute = False
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Checked fires only on the change from unchecked to checked, so editing the original while
    ''' the converted view is shown does not convert it again.
    ''' </summary>
    Private Sub RadioButtonVerTextoConvertido_Checked(sender As Object, e As RoutedEventArgs) Handles RadioButtonVerTextoConvertido.Checked

        AccionColorear()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Flush keeps the text on the clipboard after the application closes; selecting all and
    ''' focusing shows the user what was copied.
    ''' </summary>
    Private Sub AccionCopiarTodo()

        Clipboard.Clear()
        Clipboard.SetText(ControltextoColoreado.ZText)
        Clipboard.Flush()
        ControltextoColoreado.ZSelectAll()
        ControltextoColoreado.Focus()
    End Sub

    ''' <summary>
    ''' Modal: blocks until the dialog closes, and nothing is read back from it here.
    ''' </summary>
    Private Sub AccionMuestraVentanaPropiedades()

        Dim aDialog As New WindowOpcionesDialog With {.WindowStartupLocation = WindowStartupLocation.CenterScreen}
        aDialog.ShowDialog()
    End Sub

    Private Sub AccionVerEnNavegador()

        ' GetTempFileName creates an empty .tmp file with a unique name; only its base name is
        ' reused, e.g. tmpAB12.tmp becomes tmpAB12.html in the same folder.
        Dim aDirHtml As String = Path.GetTempFileName
        Dim aNombredirectorio As String = Path.GetDirectoryName(aDirHtml)
        Dim aNombreFicheroTemporal As String = Path.GetFileNameWithoutExtension(aDirHtml)
        Dim aFileInfo As FileInfo = New FileInfo(Path.Combine(aNombredirectorio, aNombreFicheroTemporal & ".html"))
        ' Refresh makes Exists reflect the disk at this moment rather than when the object was
        ' built.
        aFileInfo.Refresh()
        Dim aDirectorioCreado As Boolean = False
        Dim oDirectoryinfo As DirectoryInfo
        oDirectoryinfo = aFileInfo.Directory
        ' The flag records that the directory was created here, so the cleanup below removes only
        ' a directory this method made.
        If Not oDirectoryinfo.Exists Then
            oDirectoryinfo.Create()
            aDirectorioCreado = True
        End If

        ' Only the name of the temporary file is needed; the empty file itself is removed.
        File.Delete(aDirHtml)
        ' Removes an older page with the same name so the save starts from no file.
        If aFileInfo.Exists Then
            aFileInfo.Delete()
        End If

        Dim aContenido As String

        ' The double quote wraps every attribute value in the {0} placeholders.
        Dim aComilla As String = LayerAccesoDatos.Constantes.COMILLAS_DOBLES

        ' The whole page is built in memory first and written to disk in one step afterwards.
        Using aStringWriter As New StringWriter(CultureInfo.CurrentCulture)

            aStringWriter.WriteLine("")
            'https://www.w3schools.com/html/html5_semantic_elements.asp
            aStringWriter.WriteLine("<!DOCTYPE html> ")
            aStringWriter.WriteLine("<html lang = {0}spa{0} xml:lang = {0}spa{0}>", aComilla)
            aStringWriter.WriteLine("<head>")
            aStringWriter.WriteLine("<meta  charset = {0}utf-8{0} />", aComilla)
            aStringWriter.WriteLine("<title> Muestra un texto en una pagina web </title> ")
            aStringWriter.WriteLine("<meta name = {0}viewport{0} content = {0}width=device-width, initial-scale=1.0{0} />", aComilla)
            aStringWriter.WriteLine("<meta name = {0}description{0} content={0}Muestra un texto en una pagina web{0}>", aComilla)
            aStringWriter.WriteLine(" <style> ")
            aStringWriter.WriteLine("     html { ")
            aStringWriter.WriteLine("         min-height:100%; ")
            aStringWriter.WriteLine("         position:relative; ")
            aStringWriter.WriteLine("     } ")
            aStringWriter.WriteLine("")
            aStringWriter.WriteLine("     body {margin:0; ")
            aStringWriter.WriteLine("          background-Color:White; ")
            aStringWriter.WriteLine("     } ")
            aStringWriter.WriteLine()
            aStringWriter.WriteLine("     footer { ")
            aStringWriter.WriteLine("            background-Color:lightblue; ")
            aStringWriter.WriteLine("            position:absolute; ")
            aStringWriter.WriteLine("            bottom:0; ")
            aStringWriter.WriteLine("            width:100%; ")
            aStringWriter.WriteLine("            height:40px; ")
            aStringWriter.WriteLine("            color:black; ")
            aStringWriter.WriteLine("     } ")
            aStringWriter.WriteLine(" ")
            aStringWriter.WriteLine("     .text-center { ")
            aStringWriter.WriteLine("         Text-align:center; ")
            aStringWriter.WriteLine("     } ")
            aStringWriter.WriteLine("    </style> ")
            aStringWriter.WriteLine("</head>")
            aStringWriter.WriteLine("<body>")
            aStringWriter.WriteLine("")
            aStringWriter.WriteLine("<hr />")
            aStringWriter.WriteLine("")
            ' The colored text is inserted verbatim, not HTML-encoded, so any markup it holds is
            ' rendered by the browser; a Nothing value prints a placeholder line instead.
            If ReferenceEquals(ControltextoColoreado.ZText, Nothing) Then
                aStringWriter.WriteLine("Texto con valor Nothing")
            Else
                aStringWriter.WriteLine(ControltextoColoreado.ZText)
            End If
            aStringWriter.WriteLine("")
            aStringWriter.WriteLine("")
            aStringWriter.WriteLine("<hr />")
            aStringWriter.WriteLine("<footer>")
            ' The year here follows the local clock, while the next line uses UTC.
            aStringWriter.WriteLine("   <p Class={0}text-center{0}>  &#169; 1997 - {1} - Sitio de Ejemplo</p> ", aComilla, Date.Now.Year)
            Dim ahoraUTC As Date = Date.UtcNow
            ' The numeric formats pad with zeros, e.g. hour 7, minute 5 and second 9 give
            ' 07:05:09.
            aStringWriter.WriteLine("   <p Class={0}text-center{0}>  Generado {1:0000}/{2:00}/{3:00} T {4:00}:{5:00}:{6:00} Z</p> ", aComilla, ahoraUTC.Year, ahoraUTC.Month, ahoraUTC.Day, ahoraUTC.Hour, ahoraUTC.Minute, ahoraUTC.Second)
            aStringWriter.WriteLine("</footer>")
            aStringWriter.WriteLine("</body>")
            aStringWriter.WriteLine("</html>")
            aStringWriter.Flush()
            aContenido = aStringWriter.ToString

        End Using

        ' Saved before launching so that the file exists when the default handler opens it.
        Using aFileSaveTxtCqs As New FileSaveTxtCqs2021(aFileInfo)
            aFileSaveTxtCqs.TextoQueSeGrabaEnDisco = aContenido
            aFileSaveTxtCqs.ExecuteTrabajo()
        End Using

        ' When CanExecute is False nothing is launched, and control falls through to the removal
        ' below.
        Using aProcessStartCqs As New LanzarLinkProcessStartCqs(aFileInfo.FullName)
            If aProcessStartCqs.CanExecute Then
                aProcessStartCqs.Execute()
                ' The browser may read the page long after this returns, so a page handed to it
                ' stays in the temporary folder.
                Exit Sub
            End If
        End Using

        ' Only a page that no browser was given gets here, and it is removed.
        System.Threading.Thread.Sleep(1000)
        ' Delete(False) removes the directory only when it is empty, and it is tried only if this
        ' method created it.
        aFileInfo.Delete()
        If aDirectorioCreado Then
            aFileInfo.Directory.Delete(False)
        End If

    End Sub

    Private Sub AccionColorear()

        ' Empty or whitespace-only input is cleared and nothing is converted, so the colored
        ' control keeps whatever it already held.
        If String.IsNullOrWhiteSpace(ControlTextoEnClaro.ZText) Then
            ControlTextoEnClaro.ZClear()
            Exit Sub
        End If


        ' The two language buttons are tested one after the other; if both were checked, the XAML
        ' result would be written last and would be the one kept.
        If (RadioButtonColorearVbNet.IsChecked.GetValueOrDefault) = True Then
            Using aColorearVbNetCqs As New ColorearVbNetCqs(ControlTextoEnClaro.ZText)
                aColorearVbNetCqs.ExecuteOperacion()
                ControltextoColoreado.ZText = aColorearVbNetCqs.TextoColoreado
            End Using
        End If
        If (RadioButtonColorearXaml.IsChecked.GetValueOrDefault) = True Then
            Using aColorearXamlCqs As New ColorearXamlCqs(ControlTextoEnClaro.ZText)
                aColorearXamlCqs.ExecuteOperacion()
                ControltextoColoreado.ZText = aColorearXamlCqs.TextoColoreado
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Unchecking the converted view does not raise Checked, so the reset triggers no conversion;
    ''' the language returns to VB.NET.
    ''' </summary>
    Public Sub ZClear()

        ControlTextoEnClaro.ZClear()
        ControltextoColoreado.ZClear()
        RadioButtonVerTextoOriginal.IsChecked = True
        RadioButtonVerTextoConvertido.IsChecked = False
        RadioButtonColorearVbNet.IsChecked = True
        RadioButtonColorearXaml.IsChecked = False

    End Sub

End Class
End Namespace
