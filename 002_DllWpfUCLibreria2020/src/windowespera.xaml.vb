Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class WindowEspera
    Implements  IDisposable

    Private  localElapsed As Date = New Date()
    ''' <summary>
    ''' The Progress is created on the UI thread, so each Report callback runs there and may touch
    ''' the labels. Each report adds one second to a counter that starts at 00:00:00, so it counts
    ''' reports, not real time. For example, 75 reports show 00:01:15, with the seconds bar at 15
    ''' and the minutes bar at 1.
    ''' </summary>
    Private ReadOnly informeProgreso As New Progress(Of Integer)(Function(ValorInteger As Integer)
                                                                     'refrescar mis labels
                                                                     LabelReloj.Content = Date.Now.ToLongTimeString
                                                                     localElapsed = localElapsed.AddSeconds(1)
                                                                     LabelTiempoTrascurrido.Content = localElapsed.ToLongTimeString
                                                                     ProgressBarSegundos.Value = localElapsed.Second
                                                                     ProgressBarMinutos.Value = localElapsed.Minute
                                                                     Return ValorInteger
                                                                 End Function)
    'para villar el hilo tambien uso un token
    Private ReadOnly sourceCancellationToken As New System.Threading.CancellationTokenSource
    Private tokenCancellation As System.Threading.CancellationToken = sourceCancellationToken.Token
    Private procesoIniciado As Boolean

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LabelHoraInicio.Content = Date.Now.ToLongTimeString
        LabelReloj.Content = Date.Now.ToLongTimeString
        LabelTiempoTrascurrido.Content = "00:00:00"
        ProgressBarMinutos.Value = 0
        ' Both maxima are 60 because Minute and Second range from 0 to 59.
        ProgressBarMinutos.Maximum = 60
        ProgressBarSegundos.Value = 0
        ProgressBarSegundos.Maximum = 60

    End Sub

    Private Sub ButtonCerrar_Click(sender As Object, e As RoutedEventArgs)
        sourceCancellationToken.Cancel() 'Cancelamos el proceso
        Me.Close()
    End Sub

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        'restauro la ventana de sus parametros del archivo ini ojo estoy fuera de vb.net  no uso My.Core
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Settings are saved before the token source is cancelled and disposed.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        '  REM obtngo los parametros actuales de la ventana y los almaceno en  el archivo   ini.
        GuardarDatosVentanaEnIni()
        sourceCancellationToken.Cancel() 'Cancelamos el proceso
        Me.Dispose()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try

            ' The settings file is named after this module without its extension, and the section
            ' after the class, so each window class keeps its own section.
            Dim NombreModuloActual As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreDeclaringType As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using MiIniFile As New IniFile(NombreModuloActual)
                'leo los parametros.
                If MiIniFile.GetDouble(NombreDeclaringType, "Width", 0) > 0.0 Then
                    ' With CenterOwner, WPF places the window, so only the size is restored.
                    If Not WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                        Me.Left = MiIniFile.GetDouble(NombreDeclaringType, "Left", 0)
                        Me.Top = MiIniFile.GetDouble(NombreDeclaringType, "Top", 0)
                    End If
                    Me.Width = MiIniFile.GetDouble(NombreDeclaringType, "Width", 0)
                    Me.Height = MiIniFile.GetDouble(NombreDeclaringType, "Height", 0)
                End If

                Me.Topmost = MiIniFile.GetBoolean(NombreDeclaringType, "Topmost", False)
                Me.WindowState = MiIniFile.GetInt32(NombreDeclaringType, "WindowState", 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using
        Catch ex As Exception
            ' The original exception is kept as InnerException.
            Using sw As New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try

            Dim NombreModuloActual As String = IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim NombreDeclaringType As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using MiIniFile As New IniFile(NombreModuloActual)
                'escribo los parametros.
                If Me.WindowState = WindowState.Normal Then
                    MiIniFile.WriteValue(NombreDeclaringType, "Left", Me.Left)
                    MiIniFile.WriteValue(NombreDeclaringType, "Top", Me.Top)
                    MiIniFile.WriteValue(NombreDeclaringType, "Width", Me.Width)
                    MiIniFile.WriteValue(NombreDeclaringType, "Height", Me.Height)
                Else
                    MiIniFile.WriteValue(NombreDeclaringType, "Left", Me.RestoreBounds.Left)
                    MiIniFile.WriteValue(NombreDeclaringType, "Top", Me.RestoreBounds.Top)
                    MiIniFile.WriteValue(NombreDeclaringType, "Width", Me.RestoreBounds.Width)
                    MiIniFile.WriteValue(NombreDeclaringType, "Height", Me.RestoreBounds.Height)
                End If

                MiIniFile.WriteValue(NombreDeclaringType, "Topmost", Me.Topmost)
                MiIniFile.WriteValue(NombreDeclaringType, "WindowState", CInt(Me.WindowState).ToString())
                MiIniFile.Flush()
            End Using
        Catch ex As Exception
            Using sw As New StringWriter()
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString(), ex)
            End Using
        End Try
    End Sub

    ' toma un progreso y un token de cancelacion.
    Private Function DoProcessing(paramProgress As IProgress(Of Integer), paramTokenCancelacion As System.Threading.CancellationToken) As Integer
        Dim i As Integer = 0
        ' The loop is bounded by wall time, about 180 one-second passes. Cancellation is checked
        ' only at the top of each pass, so a cancel can take up to one second to be seen.
        Dim localDoProcessingEndTime As DateTime = Date.Now.AddMinutes(3)
        Do
            ' A default token can never be cancelled, so the check is skipped for it.
            If paramTokenCancelacion <> Nothing Then
                'este es el punto Critico del cancelar.
                If paramTokenCancelacion.IsCancellationRequested Then
                    Exit Do
                End If
            End If
            'simulo una espera
            Thread.Sleep(1000)
            'paso al progresbar el valor actual.
            If paramProgress IsNot Nothing Then paramProgress.Report(i)

            i += 1
        Loop While Date.Compare(Date.Now, localDoProcessingEndTime) < 0
        'si timeout ->sigo: retorno el ultimo valor alcanzado
        Return i
    End Function

    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    'Dispose(Boolean quienMeLLama) la implimento en cada clase para liberar tanto los recursos manage como los unmanaged o ambos.
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            ' The flag is set first, so a second Dispose call does nothing.
            campoDisposedValue = True
            If paramQuienMeLLama Then
                'libero recursos que no esta bajo el control del  recolector de basura.
                'libero mis  clases Disposable.
                If sourceCancellationToken IsNot Nothing Then
                    sourceCancellationToken.Dispose()
                End If

                If  tokenCancellation <>Nothing Then
                    'converto Nothing para tokenCancellation.
                    tokenCancellation = Nothing
                End If
            End If

        End If
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie esto. Pongo el código de limpieza en arriba.
        Dispose(True)
        ' instructs the garbage collector  to no ejecute el método de Finalizar del objeto..
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Activated fires every time the window regains focus; the flag makes the background task
    ''' start only once. Await resumes on the UI thread, so Close runs there when the loop ends by
    ''' timeout or cancel.
    ''' </summary>
    Private Async Sub WindowEspera_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If procesoIniciado Then Return
        procesoIniciado = True

        'inicio el proceso.
        Await Task.Run(Function() DoProcessing(Me.informeProgreso, tokenCancellation))
        Me.Close()
    End Sub
End Class
