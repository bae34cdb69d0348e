' A user control that pairs the ProgressBarBarra bar with the TextBlockPorcentaje text block.
' Range, value and brush properties are passed straight through to the bar, and each Value set
' also rewrites the text.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows

Public Class UC_Wpf_ProgressBarConPorcentaje

    Private updatePbDelegate As UpdateProgressBarDelegate

    Public Property Value As Double
        Get
            Return ProgressBarBarra.Value
        End Get
        Set(value As Double)
            ProgressBarBarra.Value = value
            ' The text shows the raw value, not a share of Minimum to Maximum, with two decimals
            ' and padded to width 5. For example, 7.5 gives "07.50 %" and 100 gives "100.00 %".
            TextBlockPorcentaje.Text = String.Format("{0,5:00.00} %", value)
        End Set
    End Property

    Private Delegate Sub UpdateProgressBarDelegate(
      ByVal dp As DependencyProperty, ByVal value As Object)

    Public Property Maximum As Double
        Get
            Return ProgressBarBarra.Maximum
        End Get
        Set(value As Double)
            ProgressBarBarra.Maximum = value
        End Set
    End Property
    Public Property Minimum As Double
        Get
            Return ProgressBarBarra.Minimum
        End Get
        Set(value As Double)
            ProgressBarBarra.Minimum = value
        End Set
    End Property

    ''' <summary>
    ''' ZBackground and Background both read and write the inner bar's Background, not the user
    ''' control's own background.
    ''' </summary>
    Public Property ZBackground As Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(value As Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property


    Public Property Background As Media.Brush
        Get
            Return ProgressBarBarra.Background
        End Get
        Set(value As Media.Brush)
            ProgressBarBarra.Background = value
        End Set
    End Property

End Class
