Namespace LayerAccesoDatos
''' <summary>
''' Creación: 25 Junio 2020
''' </summary>
''' <remarks>
''' Clase que envuelve un MediaPlayer para abrir, reproducir, pausar, detener y cerrar
''' un fichero de audio.
''' Solo se puede parar con STOP o PAUSE cuando está reproduciendo.
''' Tras un PAUSE, el PLAY continúa desde el punto en que se pausó.
''' Tras un STOP, el PLAY vuelve a abrir el fichero y empieza desde el principio.
''' </remarks>
Public Class UtilMediaPlayer
    Implements IDisposable

#Region "Propiedades"


    ''' <summary>
    ''' WithEvents lets the handlers below reset the pause and playing flags when the player raises
    ''' its events.
    ''' </summary>
    Private WithEvents campoMediaPlayer As Windows.Media.MediaPlayer

    Private campoSemaforoReproduciendo As Boolean

    Private campoSemaforoPausa As Boolean

    Public Property NombreFichero As Util.NomFic.NombreDeFichero2020

#End Region

#Region "Constructores Factorias"

    ''' <summary>
    ''' This creates the MediaPlayer and leaves NombreFichero unset; it must be assigned before
    ''' Open or Play.
    ''' </summary>
    Protected Sub New()
        campoMediaPlayer = New Windows.Media.MediaPlayer()
    End Sub

    ''' <summary>
    ''' Constructor Factoria.
    ''' </summary>
    ''' <returns>Devuelve un nuevo objeto del tipo UtilMediaPlayer.</returns>
    ''' <remarks>
    ''' La ventaja añadida que tiene es que puedes realizar tareas extra en la inicialización
    ''' del objeto.
    ''' </remarks>
    Public Shared Function CreateNew() As UtilMediaPlayer
        ' The returned object has a MediaPlayer but no file name.
        Return New UtilMediaPlayer()
    End Function

    Public Sub New(paramNombreFichero As Util.NomFic.NombreDeFichero2020)

        '------ Parámetros de Entrada -----------
        campoMediaPlayer = New Windows.Media.MediaPlayer()
        NombreFichero = paramNombreFichero
        campoSemaforoReproduciendo = False
        campoSemaforoPausa = False
    End Sub

#End Region

#Region "Métodos Públicos"

    Public ReadOnly Property EstaReproduciendo As Boolean
        Get
            Return campoSemaforoReproduciendo
        End Get
    End Property


    ''' <summary>
    ''' Abre el fichero de audio en el mediaplayer.
    ''' </summary>
    Public Sub Open()
        Dim uriResource As Uri
        ' The full file name must form an absolute Uri, such as a rooted path like C:\a.mp3; a
        ' relative name throws UriFormatException.
        uriResource = New Uri(NombreFichero.NombreCompletoFicheroString)

        ' MediaPlayer.Open loads asynchronously; MediaOpened or MediaFailed fires later, and both
        ' clear the pause flag.
        campoMediaPlayer.Open(uriResource)
        campoSemaforoReproduciendo = False
        campoSemaforoPausa = False
    End Sub

    ''' <summary>
    ''' Pon en pausa el audio del mediaplayer. Para que retome de nuevo, debe ser lanzado con el botón Play
    ''' Si se para con el stop, se iniciará de nuevo y avanzará desde el comienzo.
    ''' </summary>
    Public Sub Pause()
        '' Para pausar
        campoMediaPlayer.Pause()
        campoSemaforoReproduciendo = False
        campoSemaforoPausa = True
    End Sub


    ' Lanza el audio del mediaplayer para reproducirlo.
    Public Sub Play()
        ' If not paused (never opened, stopped, closed or ended), the file is reopened so playback
        ' starts from the beginning; after Pause it resumes from the paused point.
        If campoSemaforoPausa = False Then
            Open()
        End If

        campoMediaPlayer.Play()
        ' Stays True until Pause, Stop, Close or the MediaEnded event.
        campoSemaforoReproduciendo = True
        campoSemaforoPausa = False
    End Sub

    ' Para el audio del mediaplayer.
    Public Sub [Stop]()
        '  Para detener el medio multimedia.
        campoMediaPlayer.[Stop]()
        campoSemaforoReproduciendo = False
        campoSemaforoPausa = False
    End Sub


    Public Sub [Close]()
        '  Para detener el medio multimedia.
        campoMediaPlayer.[Stop]()
        ' The pause flag ends up False, so a later Play reopens the file.
        campoMediaPlayer.Close()
        campoSemaforoReproduciendo = False
        campoSemaforoPausa = False
    End Sub

#End Region

#Region "Métodos privados"
    '  Salta cuando cambia el mediaplayer.
    Private Sub mp_Changed(sender As Object, e As EventArgs) Handles campoMediaPlayer.Changed
        ' Any change clears the pause flag, so the next Play reopens the file instead of resuming.
        campoSemaforoPausa = False
    End Sub

    ''' <summary>
    ''' Salta cuando el audio llega al final.
    ''' </summary>
    Private Sub mp_MediaEnded(sender As Object, e As EventArgs) Handles campoMediaPlayer.MediaEnded
        ' The pause flag is already False while playing, so the next Play starts again from the
        ' beginning.
        campoSemaforoReproduciendo = False
    End Sub

    ''' <summary>
    ''' Salta cuando falla la carga o reproducción del audio.
    ''' </summary>
    Private Sub mp_MediaFailed(sender As Object, e As Windows.Media.ExceptionEventArgs) Handles campoMediaPlayer.MediaFailed
        campoSemaforoPausa = False
    End Sub

    ''' <summary>
    ''' Salta cuando se ha abierto un nuevo audio.
    ''' </summary>
    Private Sub mp_MediaOpened(sender As Object, e As EventArgs) Handles campoMediaPlayer.MediaOpened
        campoSemaforoPausa = False
    End Sub

#End Region

#Region "Patrón DISPOSE"

#Region "Patrón Dispose /Version 2020.002"
    Private campoDisposedValue As Boolean = False

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Overloads Sub Dispose(paramQuienMeLLama As Boolean)
        'Nota: Siempre debemos liberar los recursos NO gestionados (los que no son  IDisposable o los que no pueden ser gestionados 
        'Los recursos NO gestionados suelen ser: DLL , conexiones a la BBDD, conexiones a ficheros, conexiones a puertos USB, liberar 
        ' una tarjeta gráfica de vídeo o red. Etc.
        If Not Me.campoDisposedValue Then
            ' The flag is set first, so a second call does nothing.
            campoDisposedValue = True
            If paramQuienMeLLama Then
                ' Liberal aquí los recursos gestionados (camposIDisposable) que deseemos soltar:
                If Not (campoMediaPlayer Is Nothing) Then

                    'Debe cerrarse obligatoriamente para evitar un pajaro volador
                    campoMediaPlayer.Close()

                    ' From here on the player is Nothing, so no other method may be called after
                    ' Dispose.
                    campoMediaPlayer = Nothing
                End If

            End If

            ' Both flags are reset even when called with False.
            Me.campoSemaforoReproduciendo = False
            Me.campoSemaforoPausa = False
        End If
    End Sub

    ' No cambiar este código.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Llamar al método Dispose de esta clase (la de arriba "Overloads Sub Dispose"). No cambiar el "True". Siempre tiene que ser TRUE
        Dispose(True)

        ' Instruir al recolector de basura para que no llame al método Finalize.
        GC.SuppressFinalize(Me)

    End Sub


#End Region


#End Region

End Class

End Namespace
