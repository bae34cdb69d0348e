Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Media

Public Class UC_Wpf_StatusBar2018

    Const campo_AÑO_CREACION As Integer = 2020

    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.VerticalAlignment = Windows.VerticalAlignment.Bottom
        Me.VerticalContentAlignment = Windows.VerticalAlignment.Bottom
        Me.HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        Me.HorizontalContentAlignment = Windows.HorizontalAlignment.Stretch
    End Sub

    Private Sub UC_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The label is filled only once the control is loaded; until then it keeps whatever the
        ' markup gave it.
        StatusBarNombreQuadedex.Content = GetText


    End Sub

#Region "DECLARACION DE CAMPOS"

#End Region

#Region "IMPLEMENTACION DE PROPIEDADES"

    ''' <summary>
    ''' Reads and writes the inner status bar's brush, not the user control's own background.
    ''' </summary>
    Public Property Background As Brush
        Get
            Return Me.StatusBarQuadedex.Background
        End Get
        Set(value As Brush)
            Me.StatusBarQuadedex.Background = value
        End Set
    End Property

#Region "PROPIEDAD AÑO_CREACION"

    '''''DEPENDECY PROPERTY''''''
    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty =
        DependencyProperty.Register("ZAñoCreacion",
                                    GetType(Integer), GetType(UC_Wpf_StatusBar2018),
                                    New PropertyMetadata(0,
                                    New System.Windows.PropertyChangedCallback(AddressOf OnSomeTextPropertyChanged)))

    Public Property ZAñoCreacion() As Integer
        Get
            ' The registered default of 0 means "unset": the first read stores the constant
            ' instead, so the change callback fires and the label is rebuilt.
            Dim laPropi As Integer = Convert.ToInt32(GetValue(ZAñoCreacionProperty))
            If (laPropi = 0) Then
                laPropi = campo_AÑO_CREACION
                SetValue(ZAñoCreacionProperty, campo_AÑO_CREACION)
            End If
            Return laPropi

        End Get
        Set(value As Integer)
            Me.SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property

    Private Shared Sub OnSomeTextPropertyChanged(ByVal target As DependencyObject,
                                                 ByVal e As DependencyPropertyChangedEventArgs)
        ' Assigning the value the property already holds raises no further change, so this does
        ' not recurse; the real work is the Reset that follows.
        Dim deliver As UC_Wpf_StatusBar2018 = TryCast(target, UC_Wpf_StatusBar2018)
        deliver.ZAñoCreacion = CInt(e.NewValue)
        Call deliver.Reset()

    End Sub


    Public Sub Reset()
        StatusBarNombreQuadedex.Content = GetText
    End Sub

    ''' <summary>
    ''' Content here is plain text; setting it replaces the notice until the next Reset.
    ''' </summary>
    Public Property Content As String
        Get
            Return Convert.ToString(Me.StatusBarNombreQuadedex.Content)
        End Get
        Set(value As String)
            Me.StatusBarNombreQuadedex.Content = value
        End Set
    End Property

    Public ReadOnly Property GetText() As String
        Get
            Return Me.ResetTextoBarra()
        End Get
    End Property

    Private Function ResetTextoBarra() As String
        Dim usaCultura As IFormatProvider = CultureInfo.CurrentCulture
        Using resultado As New StringWriter(usaCultura)
            ' Imprimimos el resultado
            Dim elformato As String
            ' With creation year 2020, a current year of 2020 or earlier prints one year, while
            ' 2024 prints "2020 - 2024".
            If Date.Now.Year <= ZAñoCreacion Then
                elformato = " © Pedro 'pgr01' Gomez Ruiz {0} "
                resultado.Write(elformato,
                               ZAñoCreacion.ToString(usaCultura)
                               )
            Else
                elformato = " © Pedro 'pgr01' Gomez Ruiz {0} - {1} "
                resultado.Write(elformato,
                               ZAñoCreacion.ToString(usaCultura),
                               Date.Now.Year.ToString(usaCultura)
                               )
            End If

            ' Flushing before ToString makes sure everything written ends up in the returned
            ' string.
            resultado.Flush()

            Return resultado.ToString()
        End Using
    End Function
#End Region


#End Region


End Class
