Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class ButtonParpadeante

    Inherits Button
    Implements IDisposable


    Public Property ZColorInicialBoton As Brush = New SolidColorBrush(Color.FromRgb(216, 216, 216))

    Public Property ZColorSegundoDelBoton As Brush = New SolidColorBrush(Color.FromRgb(242, 242, 242))

    ''' <summary>
    ''' Progress captures the synchronization context of the thread that builds the control, so this
    ''' callback runs on the UI thread and can set Background. Its return value is discarded.
    ''' </summary>
    Private ReadOnly InformeProgreso As New Progress(Of Boolean)(
    Function(ByVal paramSemaforoEstado As Boolean) As Boolean

        Select Case paramSemaforoEstado

            Case True
                Me.Background = ZColorInicialBoton
            Case False

                Me.Background = ZColorSegundoDelBoton

        End Select


        Return paramSemaforoEstado

    End Function)


    'Para apagar la alarma disparada  por el Blink

    Dim sourceCancellationToken As New System.Threading.CancellationTokenSource
    Dim tokenCancellation As System.Threading.CancellationToken = sourceCancellationToken.Token




    Public Sub New()

    End Sub


    Private Sub ButtonParpadeante_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        ZParpadeoStop()
        e.Handled = True
    End Sub


    Public Sub ZParpadeoStop()

        ' The source is cancelled but not disposed, and a later start replaces it.
        sourceCancellationToken.Cancel()
        Me.Background = ZColorInicialBoton
    End Sub



    Private Function DoProcessing(paramProgress As IProgress(Of Boolean), paramTokenCancelacion As System.Threading.CancellationToken) As Boolean

        Dim semaforo As Boolean = False
        Dim tiempoFinal As DateTime = DateTime.Now.AddMinutes(2)

        Do

            ' A default token never cancels, so the check is skipped for it. Cancellation is only
            ' seen here, once per tick before the sleep.
            If paramTokenCancelacion <> Nothing Then

                If paramTokenCancelacion.IsCancellationRequested Then
                    'Is a boolean var that tells you if a cancellation 
                    'has been requested. We can use this value to inform 
                    'the user that the cancellation has been invoked.
                    Exit Do

                End If


            End If
            'Frequency Timer        
            System.Threading.Thread.Sleep(500)

            'Message we are sending for displaying progress update.
            'Ahora vemos si se solicitó un reporte de progreso
            'SI fuera así, lo mandamos y se ejecutaría el informeProgreso.
            If paramProgress IsNot Nothing Then
                ' semaforo starts False, so the first report shows the second colour. Two minutes
                ' at 500 ms gives about 240 alternating reports.
                paramProgress.Report(semaforo)
            End If


            semaforo = Not semaforo

        Loop While DateTime.Now < tiempoFinal


        ' ZParpadeoStart ignores this value.
        Return semaforo

    End Function


    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Dim campoDisposedValue As Boolean  ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        If Not Me.campoDisposedValue Then

            ' Set first so any later call does nothing.
            Me.campoDisposedValue = True

            If paramQuienMeLLama Then

                ' Dispose managed state (managed objects).
                'Libero Los objetos Manejados
                If sourceCancellationToken IsNot Nothing Then
                    If Not sourceCancellationToken.IsCancellationRequested Then
                        sourceCancellationToken.Cancel()
                    End If
                    sourceCancellationToken.Dispose()
                End If

                If tokenCancellation <> Nothing Then
                    tokenCancellation = Nothing
                End If

            End If
        End If

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    'Todo lo que está relacionado con el Blink
    <System.Diagnostics.DebuggerStepThrough()>
    Async Sub ZParpadeoStart()

        ' A fresh source for each start, so an earlier stop does not end the new run at once.
        ' Any run still going on the previous source is ended first.
        If Not sourceCancellationToken.IsCancellationRequested Then
            sourceCancellationToken.Cancel()
            sourceCancellationToken.Dispose()
        End If
        sourceCancellationToken = New System.Threading.CancellationTokenSource()

        'Creamos el token
        tokenCancellation = sourceCancellationToken.Token

        'Lanzamos Una Tarea Asincrona
        Await System.Threading.Tasks.Task.Run(Function() Me.DoProcessing(InformeProgreso, tokenCancellation))
        'Cuando Se Cumpla será falso
        Me.Background = Me.ZColorInicialBoton

    End Sub


End Class
