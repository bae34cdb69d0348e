' Runs the Help menu actions of a main window. The content, licence, support and about actions
' each create their own window and pass it to AccionLanzaVentana, which shows it modally over the
' stored owner. The tool-launch methods each call a TryLanzarAyudaHerramienta that returns a
' ValidationResult, and route any failure to AuxiliarMensajeBox. A shared flag lets the
' help-content action run ReproducirSonidoHelp only the first time it is used. Dispose only clears
' the owner reference.
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.LayerAccesoDatos
Imports Dll_Wpf_UC_Libreria_2020.LayerVistas
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar

Friend NotInheritable Class WpfMenuAyuda
    Implements IDisposable

    ''' <summary>
    ''' Shared by every instance, so the check in AccionMenuAyudaContenidos succeeds only once per
    ''' process, however many menu objects are created.
    ''' </summary>
    Private Shared SEMAFORO_SUENA_HELP As Boolean = True

#Region "Propiedades"

    ''' <summary>
    ''' Can stay Nothing when the constructor is given Nothing; the shown windows then simply get no
    ''' owner.
    ''' </summary>
    Private Property Owner As Window = Nothing

#End Region

#Region "Constructores"
    Public Sub New(ByVal paramVentanaPadre As Window)
        MyBase.New()
        Owner = paramVentanaPadre
    End Sub
#End Region

#Region "Metodos"

    ''' <summary>
    ''' Shared by all window actions. A Nothing argument is ignored silently.
    ''' </summary>
    Private Sub AccionLanzaVentana(ByVal paramVentanaQueSeMuestra As Window)
        If paramVentanaQueSeMuestra Is Nothing Then Exit Sub
        With paramVentanaQueSeMuestra
            ' An owned window stays above its owner and is minimized with it; the owner is
            ' assigned before ShowDialog, because WPF rejects changing Owner while the window is
            ' open.
            If Owner IsNot Nothing Then .Owner = Owner
            ' ShowDialog blocks until the user closes the window, and only then does Close run.
            .ShowDialog()
            .Close()
        End With
    End Sub

    Friend Sub AccionMenuAyudaContenidos()
        ' The flag is cleared before the work starts, so a failure inside ExecuteTrabajo still
        ' prevents any later attempt.
        If (SEMAFORO_SUENA_HELP = True) Then
            SEMAFORO_SUENA_HELP = False
            Using miSonido As New ReproducirSonidoHelp
                miSonido.ExecuteTrabajo()
            End Using
        End If

        Dim miVentana As New WindowAyudaContenidos
        AccionLanzaVentana(miVentana)

    End Sub

    Friend Sub AccionMenuAyudaWikypedia()

        ' Process.Start hands the address to the system and returns at once without waiting for
        ' the page.
        System.Diagnostics.Process.Start("https://es.wikipedia.org/")

    End Sub

    Friend Sub AccionMenuAyudaLicencia()
        Dim miVentana As New WindowAyudaLicencia
        AccionLanzaVentana(miVentana)
    End Sub

    Friend Sub AccionMenuAyudaSoporteTecnico()
        Dim miVentana As New WindowAyudaSiHaySoporteTecnico
        AccionLanzaVentana(miVentana)
    End Sub

    Friend Sub AccionMenuAyudaAcercaDe()
        Dim miVentana As New WindowAyudaAcercaDe
        AccionLanzaVentana(miVentana)
    End Sub

    Friend Sub AccionMenuAyudaInformarError()
        WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

    Public Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        ' The same pattern repeats in every tool method: an invalid result carries its reason in
        ' ErrorContent, and nothing is shown when the launch succeeds.
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaInformacionDelSistema.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRecursos.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRendimiento.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaPanelDeControl()
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaPanelDeControl.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaSimboloDelSistema()
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaSimboloDelSistema.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaVersionWindows()
        Dim miResultado As ValidationResult = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaVersionWindows.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        ' This method refers to a type reached through the imported Util.Lanzar namespace, while
        ' its sibling methods spell out the full path.
        Dim miResultado As ValidationResult = WpfLanzarAydaHerrDiagnosticoDirectX.TryLanzarAyudaHerramienta
        If miResultado.IsValid = False Then
            AuxiliarMensajeBox(miResultado.ErrorContent.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the message between a "Descripción" header line and an "/Eof" trailer line, then shows
    ''' it in an error box with a single OK button.
    ''' </summary>
    Private Sub AuxiliarMensajeBox(ByVal paramMensaje As String)
        Dim miCaption As String = "Problema"

        Dim miTexto As String
        Using miStringWriter As New IO.StringWriter
            miStringWriter.WriteLine("Descripción  : ")
            miStringWriter.WriteLine(paramMensaje)
            miStringWriter.WriteLine("/Eof")
            miStringWriter.Flush()
            miTexto = miStringWriter.ToString
        End Using

        ' The text ends with a line break from WriteLine, so the box shows a trailing empty line.
        MessageBox.Show(miTexto, miCaption, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
    End Sub


#End Region

#Region "IDisposable Support"

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property
    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    ''' <summary>
    ''' Runs its body at most once; later calls see disposedValue set and do nothing. Besides
    ''' setting the flag, it only drops the Owner reference when called with True.
    ''' </summary>
    Protected Sub Dispose(quienMeLLama As Boolean)
        If Not Me.disposedValue Then
            Me.disposedValue = True

            If quienMeLLama Then
                If Owner IsNot Nothing Then Owner = Nothing
            End If

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en el Dispose(disposing As Boolean)
        Dispose(True)
        ' The class declares no finalizer, so this call has no effect on finalization here.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
