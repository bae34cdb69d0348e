' Code-behind for a modal dialog that hosts the ControlEntraUri2020 user control and adds OK and
' Cancel commands. Window position, size, Topmost and state are read from an INI file when the
' window initializes and written back when it closes. The file is named after the module and the
' section after the class. Public properties forward to the inner control, its ZTextChanged is
' re-raised as this window's ZTextChanged, and ZFromUnaUriVO and ZToUnaUriVO copy the address
' values between the control and a UnaUriVO. The Text setter can also fill the arrival address as
' a side effect.
Option Explicit On
Option Infer Off
Option Strict On
'--------------------------
Imports System.IO
Imports System.Reflection.MethodBase
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.LayerModelo

Public Class WindowControlEntraSoloUnaUriDialog

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Initialized fires before the window is first shown, so restored bounds apply without a
    ''' visible jump.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        '----------------------------
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Closing runs for both OK and Cancel, because both handlers call Close, so the layout is
    ''' saved whichever way the dialog ends.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        '----------------------------------------------------
        Call GuardarDatosVentanaEnIni()
    End Sub


    Private Sub LeerDatosVentanaDeIni()
        '-----------------------------
        Try

            ' The module name drops its extension, so a module "Lib.dll" gives file key "Lib". The
            ' section is this class's name, which keeps each window's keys apart in a shared file.
            Dim itemNombreFichero As String = Path.GetFileNameWithoutExtension(GetCurrentMethod().Module.Name)
            Dim itemNombreSeccion As String = GetCurrentMethod().DeclaringType.Name
            '-----------------------------
            Using objFileIni As New Util.Ini.IniFile(itemNombreFichero)
                '-------------------------------       
                If objFileIni.GetDouble(itemNombreSeccion, "Width", 0) > 0 Then
                    '----------------------
                    ' si WindowStartupLocation valdria 2 (CenterOwner) 
                    ' no colocaria en el centro y seria una pelma el dato,
                    ' por ello no lo leemos.
                    '----------------------
                    If Me.WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner Then
                        ' no colocaria en el centro y seria una pelma el dato,
                    Else
                        ' resto de casos leeria el dato almacendo en la seccion
                        Left = objFileIni.GetDouble(itemNombreSeccion, "Left", 0)
                        ' Missing keys read as 0, but this branch runs only when a stored Width
                        ' exists.
                        Top = objFileIni.GetDouble(itemNombreSeccion, "Top", 0)
                    End If
                    '-----------------
                    Me.Width = objFileIni.GetDouble(itemNombreSeccion, "Width", 0)
                    ' Position and size are restored only when the stored Width is above 0, so a
                    ' first run keeps the XAML size. With CenterOwner only Left and Top are
                    ' skipped, so centring still works.
                    Me.Height = objFileIni.GetDouble(itemNombreSeccion, "Height", 0)
                    '--------------
                End If
                '------------
                Topmost = objFileIni.GetBoolean(itemNombreSeccion, "Topmost", False)
                '-----------------
                WindowState = CType(objFileIni.GetInt32(itemNombreSeccion, "WindowState", 0), WindowState)
                ' A stored state of 0 maps to Normal, 2 to Maximized; a stored Minimized (1) is
                ' turned back into Normal so the dialog never opens minimized.
                If WindowState = WindowState.Minimized Then WindowState = WindowState.Normal

                '-------------
                '-------------
            End Using
            '-------------
        Catch ex As Exception
            ' The failure is rethrown as a new Exception whose message frames the original message
            ' between marker lines, keeping the original as InnerException.
            Using myStringWriter As New StringWriter
                myStringWriter.WriteLine("---")
                myStringWriter.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                myStringWriter.WriteLine(ex.Message)
                myStringWriter.WriteLine(" /Eof")
                myStringWriter.Flush()
                ''---------------
                Throw New Exception(myStringWriter.ToString(), ex)
                '-------------
            End Using
        End Try
    End Sub


    Private Sub GuardarDatosVentanaEnIni()
        '----------------------------
        Try
            '----------------------------
            Dim itemNombreFichero As String = Path.GetFileNameWithoutExtension(GetCurrentMethod().Module.Name)
            ' Must produce the same file and section names as LeerDatosVentanaDeIni, otherwise
            ' saved values would never be read back.
            Dim itemNombreSeccion As String = GetCurrentMethod().DeclaringType.Name
            '-----------------------------
            Using objFileIni As New IniFile(itemNombreFichero)
                '-------------------------------
                If Me.WindowState = Windows.WindowState.Normal Then
                    objFileIni.WriteValue(itemNombreSeccion, "Left", Me.Left)
                    objFileIni.WriteValue(itemNombreSeccion, "Top", Me.Top)
                    objFileIni.WriteValue(itemNombreSeccion, "Width", Me.Width)
                    objFileIni.WriteValue(itemNombreSeccion, "Height", Me.Height)
                Else
                    ' When maximized or minimized, RestoreBounds holds the normal-state rectangle,
                    ' so reopening restores the pre-maximize size rather than the full-screen one.
                    objFileIni.WriteValue(itemNombreSeccion, "Left", Me.RestoreBounds.Left)
                    objFileIni.WriteValue(itemNombreSeccion, "Top", Me.RestoreBounds.Top)
                    objFileIni.WriteValue(itemNombreSeccion, "Width", Me.RestoreBounds.Width)
                    objFileIni.WriteValue(itemNombreSeccion, "Height", Me.RestoreBounds.Height)
                End If
                '-----------------------
                objFileIni.WriteValue(itemNombreSeccion, "Topmost", Topmost)
                ' Stored as the integer value of the enum, matching the GetInt32 read on load.
                objFileIni.WriteValue(itemNombreSeccion, "WindowState", CInt(WindowState).ToString())
                '----------------------
                objFileIni.Flush()
            End Using
        Catch ex As Exception
            Using myStringWriter As New StringWriter
                myStringWriter.WriteLine("---")
                myStringWriter.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                myStringWriter.WriteLine(ex.Message)
                myStringWriter.WriteLine(" /Eof")
                myStringWriter.Flush()
                ''---------------
                Throw New Exception(myStringWriter.ToString(), ex)
                '-------------
            End Using
        End Try
    End Sub

#Region "Boton Aceptar"
    ''' <summary>
    ''' DialogResult True tells the ShowDialog caller the input was accepted.
    ''' </summary>
    Private Sub BotonAceptarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        '-------------------------
        Me.DialogResult = True
        Me.Close()
        '----------------------------
        e.Handled = True
    End Sub

    Private Sub BotonAceptarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        '-------------------------
        e.CanExecute = True
        ' Always executable, so the OK button is never disabled by the command system.
        e.Handled = True
    End Sub

#End Region

#Region "Boton Cancelar"

    ''' <summary>
    ''' DialogResult False reports cancellation to the ShowDialog caller.
    ''' </summary>
    Private Sub BotonCancelarCommandBinding_Executed(sender As Object, e As Windows.Input.ExecutedRoutedEventArgs)
        '-------------------------
        Me.DialogResult = False
        Me.Close()
        '----------------------------
        e.Handled = True
    End Sub

    Private Sub BotonCancelarCommandBinding_CanExecute(sender As Object, e As Windows.Input.CanExecuteRoutedEventArgs)
        '-------------------------
        e.CanExecute = True
        e.Handled = True
    End Sub

#End Region

#Region "Exteriorizar evento desde Control Uc_Wpf_EntraUri2020"

    Event ZTextChanged As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Propagar el evento a cualquier consumidor
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub OnTextChanged(sender As Object, e As TextChangedEventArgs)
        RaiseEvent ZTextChanged(sender, e)
    End Sub

    Protected Sub OnTextChanged()
        RaiseEvent ZTextChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Re-raises with the inner control as sender, so subscribers see the control that changed, not
    ''' this window.
    ''' </summary>
    Private Sub ControlEntraUri2020_ZTextChanged(sender As Object, e As EventArgs) Handles ControlEntraUri2020.ZTextChanged
        RaiseEvent ZTextChanged(sender, e)
    End Sub

#End Region

    Public Property ZTipoDireccionQueSeGenera As Dll_Wpf_UC_Libreria_2020.LayerModelo.ETipoDireccion
        Get
            ' The named child can be Nothing before InitializeComponent has connected it; the
            ' getters then return defaults instead of throwing.
            If ControlEntraUri2020 Is Nothing Then
                Return ETipoDireccion.Absoluta
            Else
                Return ControlEntraUri2020.ZTipoDireccionQueSeGenera
            End If
        End Get
        Set(value As Dll_Wpf_UC_Libreria_2020.LayerModelo.ETipoDireccion)
            ' Unlike the getter, the setter does not guard against a missing child control.
            Me.ControlEntraUri2020.ZTipoDireccionQueSeGenera = value
        End Set
    End Property

    Public Property ZDireccionSalida As String
        Get
            If ControlEntraUri2020 Is Nothing Then
                Return String.Empty
            Else
                Return ControlEntraUri2020.ZDireccionSalida
            End If
        End Get
        Set(value As String)
            ' Null or whitespace-only input is normalised to an empty string before it reaches the
            ' child control.
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If
            Me.ControlEntraUri2020.ZDireccionSalida = value
        End Set
    End Property

    Public Property ZDireccionllegada As String
        Get
            If ControlEntraUri2020 Is Nothing Then
                Return String.Empty
            Else
                Return ControlEntraUri2020.ZDireccionllegada
            End If
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If
            Me.ControlEntraUri2020.ZDireccionllegada = value
        End Set
    End Property

    ''' <summary>
    ''' Alias for Text, so it shares Text's blank normalisation and its arrival-address side effect.
    ''' </summary>
    Public Property ZUriGenerada As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = value
        End Set
    End Property

    Public Overloads Property Text As String
        Get
            If ControlEntraUri2020 Is Nothing Then
                Return String.Empty
            Else
                Return ControlEntraUri2020.Text
            End If
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                '------------------------------------
                value = String.Empty
            End If
            '----------------------------
            Me.ControlEntraUri2020.Text = value
            ' In absolute mode the generated text also becomes the arrival address when none is
            ' set; e.g. with an empty arrival address, setting Text to "C:\a\b.txt" stores that as
            ' the arrival address too.
            If Me.ZTipoDireccionQueSeGenera = ETipoDireccion.Absoluta Then
                If String.IsNullOrWhiteSpace(Me.ZDireccionllegada) Then
                    Me.ZDireccionllegada = value
                End If
            End If

            '----------------------------------
        End Set
    End Property


    Public Property ZPermitirModificacionesDelTexto As Boolean
        Get
            If ControlEntraUri2020 Is Nothing Then
                Return False
            Else
                ' Editability is the inverse of the inner TextBoxEntraFichero's IsReadOnly flag.
                Return Not ControlEntraUri2020.TextBoxEntraFichero.IsReadOnly
            End If
        End Get
        Set(value As Boolean)
            If ControlEntraUri2020 Is Nothing Then Exit Property
            Me.ControlEntraUri2020.TextBoxEntraFichero.IsReadOnly = Not value
        End Set
    End Property

    Public Sub ZFromUnaUriVO(pObjVO As UnaUriVO)
        ' A Nothing argument leaves the dialog unchanged.
        If pObjVO Is Nothing Then Exit Sub
        '---------------------------
        Me.ZTipoDireccionQueSeGenera = pObjVO.ZTipoDireccionQueSeGenera
        Me.ZDireccionSalida = pObjVO.ZDireccionSalida
        Me.ZDireccionllegada = pObjVO.ZDireccionLlegada
        ' Assigned last because the Text setter reads the address type and the arrival address;
        ' with those already copied, the URI fills the arrival address only when the VO's own
        ' arrival address is blank.
        Me.ZUriGenerada = pObjVO.ZUriGenerada
    End Sub

    Public Function ZToUnaUriVO() As UnaUriVO
        ' A new VO is built on each call, so the caller gets a snapshot that later edits in the
        ' dialog do not update.
        Dim objVO As UnaUriVO = UnaUriVO.CreateNew
        objVO.ZDireccionSalida = Me.ZDireccionSalida
        objVO.ZDireccionLlegada = Me.ZDireccionllegada
        objVO.ZUriGenerada = Me.ZUriGenerada
        objVO.ZTipoDireccionQueSeGenera = ZTipoDireccionQueSeGenera
        '-----------
        Return objVO
    End Function
End Class
