Imports Dll_Wpf_UC_Libreria_2020

Imports System.ComponentModel


Imports System.Windows
Imports System.Windows.Controls

Namespace LayerVista
''' <summary>
''' One colour row: a hex text box, a "..." button that opens the colour picker, and a label
''' describing where the colour is used. ZValueChanged is raised on every text change.
''' </summary>
Public Class Uc_UnLineaOpcionColor

#Region "Eventos y dependencyProperty del uc"
    ''' <summary>
    ''' Bubble routing lets a parent handle ZValueChanged from every row with one handler.
    ''' </summary>
    Private Shared ReadOnly ZValueChangedEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(Uc_UnLineaOpcionColor))

    ''' <summary>
    ''' Cuando utilicemos este control, registraremos para atender a este ruotedEvent
    ''' </summary>
    Public Custom Event ZValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ZValueChangedEventArgs, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZValueChangedEventArgs, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Manejador del evento
    ''' </summary>
    Protected Sub OnValueChanged()
        ' Raises the routed event directly. The custom event's RaiseEvent block is empty, so a
        ' RaiseEvent ZValueChanged statement would do nothing.
        Me.RaiseEvent(New RoutedEventArgs(ZValueChangedEventArgs))
    End Sub

    ''' <summary>
    ''' The registered name is "ZColorDelTexto", matching the CLR wrapper rather than this field.
    ''' Its default is an empty string.
    ''' </summary>
    Public Shared ReadOnly ZColorTextoProperty As DependencyProperty = DependencyProperty.Register("ZColorDelTexto", GetType(String), GetType(Uc_UnLineaOpcionColor), New PropertyMetadata(String.Empty, AddressOf OnZColorTextoPropertyChanged))
#End Region

#Region "Eventos de controles"
    ''' <summary>
    ''' Escuchador para el evento producido al pulsar el botón 'Eligo color.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonEscuchadorPulsacionEligeColor_Click(sender As Object, e As RoutedEventArgs)

        Dim objW As New WindowUnColorDialog
        ' The picker opens on the current text.
        objW.ZValorHexadecimalRGB = Me.TextBoxColor.Text

        Select Case objW.ShowDialog

            ' ShowDialog returns a Nullable(Of Boolean). Only True applies the picked value; False
            ' or Nothing leaves the text as it was.
            Case True
                AuxColorearTextoDescriptivo(objW.ZValorHexadecimalRGB)
            Case Else

        End Select

        objW.Close()

    End Sub
#End Region

#Region "Métodos Propiedades [ZqwErt1]"

    ''' <summary>
    ''' Cadena vinculante entre nuestra Dependency Property, registrada inicialmente
    ''' y el control de propiedades.
    ''' </summary>
    Public Property ZColorDelTexto As String
        Get
            Return (Convert.ToString(GetValue(ZColorTextoProperty)))
        End Get
        Set(ByVal value As String)
            SetValue(ZColorTextoProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Manejador de cambiosen la propiedad.    
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="e"></param>
    Private Shared Sub OnZColorTextoPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim myTarget = TryCast(target, Uc_UnLineaOpcionColor)

        ' Writing the text fires TextChanged, which raises ZValueChanged.
        myTarget.TextBoxColor.Text = (Convert.ToString(e.NewValue))
    End Sub
#End Region

#Region "Métodos uc"
    ''' <summary>
    ''' Método "puente", o delegado de ZColor
    ''' que es la propiedad expuesta al usuario
    ''' de este control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub TextBoxColor_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' The text already equals ZColor, so the setter changes nothing. The event still fires on
        ' every keystroke.
        Me.ZColor = Me.TextBoxColor.Text
        OnValueChanged()
    End Sub


    ''' <summary>
    ''' Este control se va a utilizar como un 'usercontrol'
    ''' que escuchará los eventos asociados a su propiedad asociada ZColor
    ''' </summary>
    Public Property ZColor As String
        Get
            ' Before InitializeComponent the text box is Nothing, and "FFFFFF" is returned.
            If Me.TextBoxColor Is Nothing Then Return "FFFFFF"

            Return Me.TextBoxColor.Text
        End Get
        Set(value As String)
            ' Nothing or whitespace becomes an empty string, so ToUpper below never runs on
            ' Nothing.
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            ' The comparison ignores case: "ff0000" equals "FF0000", so nothing is written and no
            ' extra TextChanged is raised.
            If (Not Me.TextBoxColor.Text.ToUpper() = value.ToUpper()) Then
                Me.TextBoxColor.Text = value

                AuxColorearTextoDescriptivo(value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Esta 'property' se corresponde con la descripción al lado del campo
    ''' ejemplos:
    ''' 1) [#FF950100] Lenguaje comentarios de Xaml ///* Comentarios */
    ''' </summary>
    Public Property ZDescripcionDelTextoAlQueSeAplicaElColor As String
        Get
            If Me.LabelDescripcionDestinoColor Is Nothing Then Return String.Empty

            Return CStr(Me.LabelDescripcionDestinoColor.Content)
        End Get
        Set(value As String)
            If String.IsNullOrWhiteSpace(value) Then
                value = String.Empty
            End If

            If Not (CStr(Me.LabelDescripcionDestinoColor.Content).ToUpper() = value.ToUpper()) Then
                Me.LabelDescripcionDestinoColor.Content = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Colorea el textoDescriptivo
    ''' </summary>
    ''' <param name="paramColorHexadecimalRGB"></param>
    Private Sub AuxColorearTextoDescriptivo(ByVal paramColorHexadecimalRGB As String)
        Try
            Dim strColorHexadecimalRGB = paramColorHexadecimalRGB

            ' Only one leading "#" is removed, for example "#FF950100" becomes "FF950100".
            If (strColorHexadecimalRGB.StartsWith("#")) Then
                strColorHexadecimalRGB = strColorHexadecimalRGB.Remove(0, 1) '"#" para el coloreador de código no nos vale
            End If

            Me.TextBoxColor.Text = strColorHexadecimalRGB

        Catch ex As Exception
            ' The error text replaces the row's description label.
            Me.ZDescripcionDelTextoAlQueSeAplicaElColor = $"ERROR - {ex.Message}"
        End Try
    End Sub

#End Region

End Class
End Namespace
