' Persists a window's position, size, top-most flag, background colour, state and font size in the
' user-scoped .NET configuration store, so a window can restore its layout on a later run. Each
' property is a typed wrapper over the base class indexer, keyed by the property's own name. The
' DefaultSettingValue strings supply the value returned before anything has been saved. Values
' reach disk only when the caller invokes the inherited Save method. The class is marked Obsolete,
' so every use produces a compiler warning.
Imports System.Windows.Media


Namespace Util.Menus
    <System.Obsolete()>
    Public Class MyUserSettings
        ' Oct2021 -> Compilador apunta (a reportar) Warning Obsoleto
        Inherits System.Configuration.ApplicationSettingsBase


#Region "Principio del area que genera el IDE"
#End Region

        ''' <summary>
        ''' A fresh profile yields 0 for Left, Top, Width and Height, because "0" is the default for
        ''' all four.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [Left] del formulario "),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property WindowLeft() As Double
            Get
                ' The indexer key must match the property name exactly. ApplicationSettingsBase
                ' throws SettingsPropertyNotFoundException for an unknown key, so renaming a
                ' property also means renaming its key string.
                Return Convert.ToDouble(Me("WindowLeft"))
            End Get
            Set(value As Double)
                Me("WindowLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("0"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [Top] del formulario ")>
        Public Property WindowTop() As Double
            Get
                Return Convert.ToDouble(Me("WindowTop"))
            End Get
            Set(value As Double)
                Me("WindowTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("0"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [Width] del formulario ")>
        Public Property WindowWidth() As Double
            Get
                Return Convert.ToDouble(Me("WindowWidth"))
            End Get
            Set(value As Double)
                Me("WindowWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("0"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [Height] del formulario ")>
        Public Property WindowHeight() As Double
            Get
                Return Convert.ToDouble(Me("WindowHeight"))
            End Get
            Set(value As Double)
                Me("WindowHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("False"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [TopMost] del formulario ")>
        Public Property WindowTopMost() As Boolean
            Get
                ' An unsaved profile returns False here, from the "False" default string.
                Return Convert.ToBoolean(Me("WindowTopMost"))
            End Get
            Set(value As Boolean)
                Me("WindowTopMost") = value
            End Set
        End Property

        ''' <summary>
        ''' When no saved value exists, the settings provider's type conversion turns the default
        ''' text "White" into a Color.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("White"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [Background] del formulario ")>
        Public Property WindowBackgroundColor() As Windows.Media.Color
            Get
                Return CType(Me("WindowBackgroundColor"), Color)
            End Get
            Set(value As Color)
                Me("WindowBackgroundColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValueAttribute("Normal"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [WindowState] del formulario ")>
        Public Property WindowState() As Windows.WindowState
            Get
                ' The stored Object is returned without an explicit cast, relying on Visual
                ' Basic's implicit conversion to WindowState.
                Return Me("WindowState")
            End Get
            Set(value As Windows.WindowState)
                Me("WindowState") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("10"),
         Global.System.Configuration.SettingsDescription("Valor de la propiedad [FontSize] del formulario ")>
        Public Property WindowFontSize() As Double
            Get
                Return CType(Me("WindowFontSize"), Double)
            End Get
            Set(value As Double)
                Me("WindowFontSize") = value
            End Set
        End Property


    End Class
End Namespace
