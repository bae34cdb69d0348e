' A Label that raises a bubbling routed event, ZBackgroundChanged, whenever Background is assigned
' through a MyLabelExpandido reference.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class MyLabelExpandido
    Inherits Label


    ''' <summary>
    ''' Bubble routing sends the event from this label up through its ancestors.
    ''' </summary>
    Private Shared ReadOnly ZBackgroundChangedEventArgs As RoutedEvent =
    EventManager.RegisterRoutedEvent("ZBackgroundChanged",
    RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MyLabelExpandido))

    Public Custom Event ZBackgroundChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBackgroundChangedEventArgs, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBackgroundChangedEventArgs, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)

        End RaiseEvent
    End Event
    ''' <summary>
    ''' Raises the routed event with this label as source; the custom event's empty RaiseEvent block
    ''' plays no part in this.
    ''' </summary>
    Protected Sub OnLabelBackgroundChanged()
        Me.RaiseEvent(New RoutedEventArgs(ZBackgroundChangedEventArgs))
    End Sub

    ''' <summary>
    ''' Overloads hides the base property by name. Each assignment through this type raises the
    ''' event, even for the same brush, while Label-typed references or SetValue bypass it.
    ''' </summary>
    Public Overloads Property Background As Brush
        Get
            If Me Is Nothing Then
                Return (New SolidColorBrush(Colors.White))
            Else
                Return MyBase.Background
            End If
        End Get
        Set(ByVal value As Brush)
            MyBase.Background = value
            OnLabelBackgroundChanged()
        End Set
    End Property


End Class
