' Handles the Help and Tools menu commands of a window. Dialog commands create a help window and
' hand it to AccionLanzaVentana, which parents it to the window given to the constructor and shows
' it modally. Tool commands call launcher classes from the shared library and report a failed
' result through an error message box. A shared flag limits the help sound to the first Contents
' request in the process. Dispose drops the reference to the parent window.
Imports Dll_Wpf_UC_Libreria_2020.LayerVistas
Imports Dll_Wpf_UC_Libreria_2020.LayerAccesoDatos
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar
Imports System.IO
Imports System.Windows

Friend NotInheritable Class WpfMenuAyuda
    Implements IDisposable

#Region "Propiedades de Regulacion del comportamiento"
    ''' <summary>
    ''' Shared across all instances, so once the first Contents request clears it, the sound stays
    ''' off until the process restarts.
    ''' </summary>
    Private Shared SEMAFORO_SUENA_HELP As Boolean = True

#End Region

#Region "Campos de Trabajo"
    ''' <summary>
    ''' The parent window may be Nothing, in which case dialogs are shown without an owner.
    ''' </summary>
    Public Sub New(paramVentanaPadre As Windows.Window)
        MyBase.New()
        Owner = paramVentanaPadre
    End Sub

    ' https://docs.microsoft.com/es-es/dotnet/visual-basic/programming-guide/language-features/procedures/how-to-return-a-value-from-a-procedure

    ''' <summary>
    ''' Campo de retorno de la ventana de ayuda
    ''' </summary>
    Private Property Owner As System.Windows.Window = Nothing


#End Region

    ''' <summary>
    ''' A Nothing window is ignored. Setting Owner keeps the dialog above its parent, and ShowDialog
    ''' blocks the calling menu handler until the user closes the dialog.
    ''' </summary>
    Private Sub AccionLanzaVentana(paramVentanaQueSeMuestra As Windows.Window)
        If paramVentanaQueSeMuestra IsNot Nothing Then
            With paramVentanaQueSeMuestra
                If Owner IsNot Nothing Then
                    .Owner = Owner
                End If
                .ShowDialog()
                .Close()
            End With ' paramVentanaQueSeMuestra
        End If
    End Sub

    ''' <summary>
    ''' The flag is cleared before the sound plays, so it is never retried even if playback does
    ''' nothing. Using disposes the player once ExecuteTrabajo returns.
    ''' </summary>
    Friend Sub AccionMenuAyudaContenidos()
        If SEMAFORO_SUENA_HELP Then
            SEMAFORO_SUENA_HELP = False ' Solo suena una vez
            Using newSonido As New ReproducirSonidoHelp()
                newSonido.ExecuteTrabajo()
            End Using ' End Using newSonido As New ReproducirSonidoHelp
        End If

        Dim Helper = New WindowAyudaContenidos()
        AccionLanzaVentana(Helper)

    End Sub

    Friend Sub AccionMenuAyudaWikypedia()
        ' Hands the web address to Process.Start with no arguments. A failure to start surfaces as
        ' an exception to the menu caller.
        System.Diagnostics.Process.Start("https://es.wikipedia.org/", Nothing)
    End Sub

    Friend Sub AccionMenuAyudaLicencia()
        Dim frmAyuda = New WindowAyudaLicencia()
        AccionLanzaVentana(frmAyuda)

    End Sub

    Friend Sub AccionMenuAyudaSoporteTecnico()
        Dim frmAyuda = New WindowAyudaSiHaySoporteTecnico()
        AccionLanzaVentana(frmAyuda)
    End Sub

    Friend Sub AccionMenuAyudaAcercaDe()
        Dim frmAyuda = New WindowAyudaAcercaDe()
        AccionLanzaVentana(frmAyuda)
    End Sub

    Friend Sub AccionMenuAyudaInformarError()
        ' Delegates bug reporting entirely to the library helper, and no owner window is passed to
        ' it.
        WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub


    'No exactamente ayuda, pero cerca
#Region "Menu Herramientas"
    ''' <summary>
    ''' Every launcher in this region follows the same pattern. The library returns a result whose
    ''' IsValid is False on failure, and ErrorContent then carries the text shown to the user.
    ''' </summary>
    Public Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaInformacionDelSistema.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRecursos.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaMonitorDeRendimiento.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaPanelDeControl()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaPanelDeControl.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaSimboloDelSistema()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaSimboloDelSistema.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    Public Sub WpfLanzarAyudaHerramientaVersionWindows()
        Dim result = Dll_Wpf_UC_Libreria_2020.Util.Lanzar.WpfLanzarAyudaHerramientaVersionWindows.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub

    ' https://es.ccm.net/faq/2106-el-diagnostico-de-directx-o-dxdiag-es-una-herramienta-que-proporciona-informacion-sobre-el-estado-de-su-sistema
    ' Informacion sobre herramientas de diagnostico de DxDiag
    Public Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        ' This launcher is referenced through the imported namespace, while the others in the
        ' region use their full library path.
        Dim result = WpfLanzarAydaHerrDiagnosticoDirectX.TryLanzarAyudaHerramienta()
        If Not result.IsValid Then
            AuxiliarMensajeBox(result.ErrorContent.ToString())
        End If
    End Sub


#End Region

#Region "Codigo auxiliar"
    ''' <summary>
    ''' Builds a three-line body from a label, the message and an "/Eof" marker line. It then shows
    ''' the body modally with an error icon, a single OK button and the title "Problema".
    ''' </summary>
    Private Sub AuxiliarMensajeBox(paramMensaje As String)
        Dim LiteralTitulo As String = "Problema"

        Dim textoErrorDetalle As String
        Using vWriter As New StringWriter()

            vWriter.WriteLine("Descripción  : ")
            vWriter.WriteLine(paramMensaje)
            vWriter.WriteLine("/Eof")

            vWriter.Flush()
            textoErrorDetalle = vWriter.ToString

        End Using ' vWriter = new StringWriter()

        Dim botones As MessageBoxButton = MessageBoxButton.OK
        Dim icono As MessageBoxImage = MessageBoxImage.Error
        Dim resultadoDefecto As MessageBoxResult = MessageBoxResult.OK
        Dim opciones As MessageBoxOptions = MessageBoxOptions.None
        Dim AccionReturn = MessageBox.Show(textoErrorDetalle, LiteralTitulo, botones, icono, resultadoDefecto, opciones)

    End Sub

#End Region

#Region "Miembros de IDisposable"

    Private _disposedValue As Boolean

    ''' <summary>
    ''' Property IsDisposed, informa si esta disponsedo o no
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Soporte de la desconstructora 
    ''' </summary>
    ''' <param name="quienMeLLama">Boolean de decide si precisa o no</param>
    Protected Sub Dispose(quienMeLLama As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            If quienMeLLama Then
                ' DESTRUIR AQUI EL ESTADO ADMINISTRADO (OBJETOS ADMINISTRADOS)

                ' NO ME COMO UN RECORD, PERO ME LO TRAGO
                If (Owner IsNot Nothing) Then
                    Owner = Nothing
                End If
            End If

            ' ==================================================================================
            ' RECORD :)   Libero recursos no administrado Exceptuadas la LIBRERIAS (DLL, ActiveX)
            ' ==================================================================================
            '
            System.Diagnostics.Debug.WriteLine("Clase: WpfMenuAyuda / Libero recursos no administrado Exceptuadas la LIBRERIAS (DLL, ActiveX)")
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código; coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
