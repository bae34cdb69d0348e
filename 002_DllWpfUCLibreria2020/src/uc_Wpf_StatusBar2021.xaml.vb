' A status bar user control that shows a creation year and, when the current year is later, a
' trailing "- year". HacerTrabajo rebuilds both texts on Loaded and whenever ZAñoCreacion changes.
' Clicking the image opens a modal window.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Controls.Primitives
Imports System.Windows

Public Class UC_Wpf_StatusBar2021


    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        ' Puts the control at the bottom of its container and stretches it across the full width.
        VerticalAlignment = VerticalAlignment.Bottom
        VerticalContentAlignment = VerticalAlignment.Bottom

        HorizontalAlignment = HorizontalAlignment.Stretch
        HorizontalContentAlignment = HorizontalAlignment.Stretch


    End Sub

    Private Sub UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Call HacerTrabajo()

    End Sub

    ''' <summary>
    ''' El valor por defecto para el 'ZAñoCreacion
    ''' </summary>
    Private Const AÑO_VALOR_POR_DEFECTO As Integer = 2022

    ''' <summary>
    ''' Setting ZAñoCreacion after InitializeComponent fires OnSomeTextPropertyChanged, because 2022
    ''' differs from the metadata default. That is safe only once the named text blocks exist.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        ZAñoCreacion = CStr(AÑO_VALOR_POR_DEFECTO)

    End Sub


    Public Shadows Property Background As Media.Brush
        Get
            Return StatusBarQuadedex.Background
        End Get
        Set(value As Media.Brush)
            StatusBarQuadedex.Background = value
        End Set
    End Property

    ''' <summary>
    ''' El 'ZAñoCreacion' es el año en que comenzó el desarrollo de la APP
    ''' </summary>

    Public Property ZAñoCreacion As String
        Get
            Return Convert.ToString(GetValue(ZAñoCreacionProperty))
        End Get
        Set(value As String)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' New Date() is year 1, so the registered default is "0001" until the constructor or a binding
    ''' replaces it.
    ''' </summary>
    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty _
            = DependencyProperty.Register("ZAñoCreacion", GetType(String), GetType(UC_Wpf_StatusBar2021),
                                          New PropertyMetadata(String.Format("{0,4:0000}", New Date().Year),
                                                               AddressOf OnSomeTextPropertyChanged))

    Private Shared Sub OnSomeTextPropertyChanged(ByVal target As DependencyObject,
                                        ByVal e As DependencyPropertyChangedEventArgs)
        Dim myUserControl As UC_Wpf_StatusBar2021 = TryCast(target, UC_Wpf_StatusBar2021)
        myUserControl.ZAñoCreacion = CStr(e.NewValue)

        Call myUserControl.HacerTrabajo()

    End Sub


    Private Sub HacerTrabajo()

        StatusBarTextoAñoActual.Text = String.Empty

        Dim AñoActual As Integer = System.DateTime.Now.Year

        ' The text must parse as an integer, or Convert.ToInt32 throws.
        Dim Año As Integer = Convert.ToInt32(ZAñoCreacion)
        StatusBarTextoAñoCreacion.Text = String.Format("{0,4:0000}", Año)


        ' With creation year 2022 and a later current year N, the texts become "2022" and "- N".
        ' In the same year, the second text stays empty.
        If AñoActual > Año Then
            StatusBarTextoAñoActual.Text += String.Format("- {0,4:0000}", AñoActual)
        End If

    End Sub

    Private Sub StatusBarImagen_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)

        Dim ventanaBandera As WindowMuestraBanderaEspaña = New WindowMuestraBanderaEspaña

        ventanaBandera.WindowStartupLocation = WindowStartupLocation.CenterScreen
        ventanaBandera.Topmost = True

        ' ShowDialog blocks until the user closes the flag window.
        Call ventanaBandera.ShowDialog()

        Call ventanaBandera.Close()

    End Sub


End Class
