Imports Dll_Wpf_UC_Libreria_2020

Imports System.Windows

Namespace LayerVista
''' <summary>
''' Dialog showing the original text beside its coloured version through Uc_Coloreador. Both
''' properties read and write straight through to the inner controls, and the window keeps no copy.
''' </summary>
Public Class WindowColorearDialog

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Propiedades [ZqwErt1]"
    ''' <summary>
    ''' [ZqwErt1]
    ''' Este 'text' se cargará con el texto original insertado por el usuario en la ventana 'texto original'
    ''' </summary>
    ''' <returns></returns>
    Public Property TextoOriginal As String
        Get
            Return Me.ControlColoreador.ControlTextoEnClaro.ZText
        End Get
        Set(value As String)
            Me.ControlColoreador.ControlTextoEnClaro.ZText = value
        End Set
    End Property

    ''' <summary>
    ''' [ZqwErt1]
    ''' Este 'text' se cargará con el texto con los 'tags' aplicados que se visualiza en la ventana 'texto original coloreado'
    ''' </summary>
    ''' <returns></returns>
    Public Property TextoColoreado As String
        Get
            Return Me.ControlColoreador.ControltextoColoreado.ZText
        End Get
        Set(value As String)
            Me.ControlColoreador.ControltextoColoreado.ZText = value
        End Set
    End Property
#End Region


#Region "Métodos Eventos de Control [Ventana]"
    ''' <summary>
    ''' Método puente de lo que se pretende hacer al pulsar el botón 'Cancelar'
    ''' desde el control de la ventana.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub EventoBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlColoreador.ZBotonCancelarPulsado
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Método puente de lo que se pretende hacer al pulsar el botón 'Aceptar'
    ''' desde el control de la ventana.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlColoreador_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlColoreador.ZBotonAceptarPulsado
        ' DialogResult needs ShowDialog. After True, the caller reads TextoColoreado and
        ' TextoOriginal from the still-existing window object.
        Me.DialogResult = True
        Me.Close()
    End Sub
#End Region
End Class
End Namespace
