' Keeps the main window's position, size, state and appearance as user-scoped settings through
' ApplicationSettingsBase. Each property reads and writes the base indexer under a key equal to
' its own name. The attributes supply the default text used when no saved value exists. Changes
' stay in memory until the base class Save method is called.
Namespace Util.Menus
''' <summary>
''' Obsolete makes the compiler warn at every use of this class, although the settings still work.
''' </summary>
<Obsolete>
Public Class MyUserSettings
    Inherits System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' ApplicationSettingsBase discovers settings from properties marked UserScopedSetting and uses
    ''' the property name as the key, so the string passed to Me(...) must stay identical to the
    ''' property name or the lookup fails.
    ''' </summary>
    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [Left] del formulario ")>
    <Global.System.Configuration.DefaultSettingValue("0")>
    Public Property WindowLeft() As Double
        Get
            ' When nothing has been saved, the value comes from the DefaultSettingValue text
            ' converted to the property type, so a fresh user gets 0 here.
            Return Convert.ToDouble(Me("WindowLeft"))
        End Get
        Set(ByVal value As Double)
            Me("WindowLeft") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("0")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [Top] del formulario ")>
    Public Property WindowTop() As Double
        Get
            Return Convert.ToDouble(Me("WindowTop"))
        End Get
        Set(ByVal value As Double)
            Me("WindowTop") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("0")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [Width] del formulario ")>
    Public Property WindowWidth() As Double
        Get
            Return Convert.ToDouble(Me("WindowWidth"))
        End Get
        Set(ByVal value As Double)
            Me("WindowWidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("0")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [Height] del formulario ")>
    Public Property WindowHeight() As Double
        Get
            Return Convert.ToDouble(Me("WindowHeight"))
        End Get
        Set(ByVal value As Double)
            Me("WindowHeight") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("False")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [TopMost] del formulario ")>
    Public Property WindowTopMost() As Boolean
        Get
            ' With no saved value this reads the default text "False", giving a window that is not
            ' kept on top.
            Return Convert.ToBoolean(Me("WindowTopMost"))
        End Get
        Set(ByVal value As Boolean)
            Me("WindowTopMost") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("White")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [Background] del formulario ")>
    Public Property WindowBackgroundColor() As System.Windows.Media.Color
        Get
            ' The default "White" is text that the settings system must convert to a Color; the
            ' stored object is then cast back with CType, so an unconvertible value fails here.
            Return CType(Me("WindowBackgroundColor"), System.Windows.Media.Color)
        End Get
        Set(ByVal value As System.Windows.Media.Color)
            Me("WindowBackgroundColor") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("Normal")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [WindowState] del formulario ")>
    Public Property WindowState() As System.Windows.WindowState
        Get
            Return CType(Me("WindowState"), System.Windows.WindowState)
        End Get
        Set(ByVal value As System.Windows.WindowState)
            Me("WindowState") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSetting()>
    <Global.System.Configuration.DefaultSettingValue("10")>
    <Global.System.Configuration.SettingsDescription("Valor de la propiedad [FontSize] del formulario ")>
    Public Property WindowFontSize() As Double
        Get
            Return CType(Me("WindowFontSize"), Double)
        End Get
        Set(ByVal value As Double)
            Me("WindowFontSize") = value
        End Set
    End Property


End Class
End Namespace
