' Adds to a WPF edit menu a command that searches for the selected text of a TextBox. It trims and
' URL-encodes the text, then hands a Bing search URL and a Google search URL to
' InternetProcessStartUrlCommnad in turn. CanExecute only asks for a TextBox with text, while
' Execute also needs a non-empty selection before calling the shared helper. The helper reports
' any failure in an error message box. A second class wraps InternetProcessStartUrlCommnad around
' one URL, fixed at construction, so callers can test and launch it without passing the URL again.
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.Util.Command

Namespace Util.Command
''' <summary>
''' The parameter must be the TextBox the menu acts on; for any other parameter CmdCanExecute
''' returns False and CmdExecute returns early.
''' </summary>
Public NotInheritable Class MenuEdicionBuscarEnGoogleCommand
    Inherits DelegateCommand


    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        ' Reflection yields the declaring class name, here "MenuEdicionBuscarEnGoogleCommand", so
        ' the name follows the class if it is renamed.
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "Buscar el texto seleccionado en Google"
        Me.DispararEventosExecuterStartCompleted = False
        ' Unlike the other edit commands, this one has no keyboard shortcut because KeyGesture is
        ' left Nothing.
        Me.KeyGesture = Nothing
        Me.TextoParaInterfazUsuario = "Buscar en Google"
    End Sub

    ''' <summary>
    ''' Searches only for a TextBox that has text and a selection of at least one character, and
    ''' only SelectedText is searched, not the whole text. Exceptions from these checks are
    ''' swallowed here, while the helper handles its own.
    ''' </summary>
    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            If tmpTextBox.SelectionLength > 0 Then AuxMenuEdicionBuscarEnGoogle(tmpTextBox.SelectedText)
        Catch ex As Exception
            Exit Sub
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Both launches share one Try, with Bing first and Google second. An exception from the Bing
    ''' launch therefore skips the Google one and goes straight to the error message.
    ''' </summary>
    Private Shared Sub AuxMenuEdicionBuscarEnGoogle(ByVal paramCadenaQueSeBusca As String)
        Try
            Dim strTextoQueSeBusca As String = paramCadenaQueSeBusca
            ' A selection made only of spaces trims to an empty string, giving URLs with an empty
            ' q= value.
            strTextoQueSeBusca = strTextoQueSeBusca.Trim
            ' Spaces become '+'. For example, " hola mundo " becomes "hola+mundo"; every
            ' other reserved character is percent-encoded for the query.
            strTextoQueSeBusca = System.Uri.EscapeDataString(strTextoQueSeBusca).Replace("%20", "+")
            Dim strLinkBing As String = String.Format("https://www.bing.com/search?q={0}&form=NPCTXT", strTextoQueSeBusca)
            ' Each launcher lives only for its own call, and Using disposes it right after Execute
            ' returns.
            Using objProcessStartUrlCommnad As New InternetProcessStartUrlCommnad
                objProcessStartUrlCommnad.Execute(strLinkBing)
            End Using

            Dim strlinkGoogle As String = String.Format("https://www.google.es/search?q={0}", strTextoQueSeBusca)
            Using objProcessStartUrlCommnad As New InternetProcessStartUrlCommnad
                objProcessStartUrlCommnad.Execute(strlinkGoogle)
            End Using
        Catch ex As Exception
            ' Builds a multi-line report with the module, class and method names from reflection,
            ' the current UTC time and the exception message. It then shows the report in a modal
            ' message box with one OK button and an error icon.
            Dim strTituloVentanaError As String = "Error"
            Dim _sMessageBoxText As String = vbNullString
            Using writer As New StringWriter
                writer.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod.Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                writer.WriteLine(" Fecha (UTC) : {0}", Now().ToUniversalTime)
                writer.WriteLine("DESCRIPCION  : ")
                writer.WriteLine("El proceso de búsqueda en BING ha fallado.")
                writer.WriteLine("Error no previsto.")
                writer.WriteLine("Mensaje de error del sistema:")
                writer.WriteLine("[{0}]", ex.Message)
                writer.WriteLine("/Eof")
                writer.Flush()
                _sMessageBoxText = writer.ToString
            End Using
            Dim _CaptionVentana As String = strTituloVentanaError
            Dim _button As MessageBoxButton = MessageBoxButton.OK
            Dim _icon As MessageBoxImage = MessageBoxImage.Error
            Dim _defaultResult As MessageBoxResult = MessageBoxResult.OK
            Dim _options As MessageBoxOptions = MessageBoxOptions.None
            Dim MsgboxResult As MessageBoxResult = MessageBox.Show(_sMessageBoxText, _CaptionVentana, _button, _icon, _defaultResult, _options)
        End Try
    End Sub

    ''' <summary>
    ''' Checks less than CmdExecute: any TextBox with text enables the command, even with no
    ''' selection, and executing it then does nothing.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim blnRetorno As Boolean = False
        If parameter Is Nothing Then Return blnRetorno
        Dim tmpTextBox As TextBox = TryCast(parameter, TextBox)
        If tmpTextBox Is Nothing Then Return blnRetorno
        If tmpTextBox.Text.Length = 0 Then Return blnRetorno
        blnRetorno = True
        Return blnRetorno
    End Function
    ''' <summary>
    ''' The base flag is set before the base Dispose is called, so every call to this override after
    ''' the first does nothing.
    ''' </summary>
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not MyBase._disposedValue Then
            MyBase._disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace

Namespace Util.Lanzar
''' <summary>
''' Launch the process (en el navegador que tenga el sistema operativo Win10 el link url de Microsoft)
''' process.Start("http://www.oracle.com/java/index.html")
''' </summary>
Public Class LanzarLinkProcessStartCqs
    Inherits InternetProcessStartUrlCommnad
#Region "--CONSTRUCTORES/DESTRUCTORES"
    ''' <summary>
    ''' Protected, so instances are built only with a URL, through the public constructor or Create.
    ''' </summary>
    Protected Sub New()
        MyBase.New
    End Sub
    ''' <summary>
    ''' Chains to the parameterless constructor, then stores the URL that CanExecute and Execute
    ''' later pass to the base.
    ''' </summary>
    Public Sub New(ByVal paramDireccionUrlQueSeMuestra As String)
        Me.New
        SetDireccionUrlQueSeMuestra = paramDireccionUrlQueSeMuestra
    End Sub
    Public Shared Function Create(ByVal paramDireccionUrlQueSeMuestra As String) As LanzarLinkProcessStartCqs
        Dim objRetorno As New LanzarLinkProcessStartCqs(paramDireccionUrlQueSeMuestra)
        Return objRetorno
    End Function
#End Region
#Region "--METODOS PUBLICOS"
    ''' <summary>
    ''' Both parameterless overloads forward DireccionUrlQueSeMuestra to the base overloads that
    ''' take it as an argument.
    ''' </summary>
    Public Overloads Function CanExecute() As Boolean
        Dim blnRetorno As Boolean = MyBase.CanExecute(DireccionUrlQueSeMuestra)
        Return blnRetorno
    End Function
    Public Overloads Sub Execute()
        MyBase.Execute(DireccionUrlQueSeMuestra)
    End Sub
#End Region
    ''' <summary>
    ''' Returns early once IsDisposed is set. Otherwise only a call with True reaches the base
    ''' Dispose, and a call with False releases nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Me.IsDisposed Then
            Exit Sub
        End If
        If paramQuienMeLLama = True Then
            'Libero Recursos: Managed - SE puede llamar a la propiedad Dispose de otro objeto
            MyBase.Dispose(True)
            'Libero Recursos: Unmanaged - NO puede llamar a la propiedad Dispose de otro objeto
        Else
        End If
    End Sub
End Class
End Namespace
