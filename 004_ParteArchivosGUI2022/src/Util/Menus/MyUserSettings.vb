' Typed wrapper over ApplicationSettingsBase for per-user window settings: position, size, topmost
' flag, background colour, window state and font size. Each property reads and writes the base
' indexer under a key equal to its own name, so renaming a property renames the stored setting.
' The DefaultSettingValue strings apply until a value has been saved. The class is marked
' Obsolete, so every use raises a compiler warning.
Imports System.Configuration
Imports System.Windows

Namespace Util.Menus
    ''' <summary>
    ''' Clase para guardar y recuperar los datos de la configuración del usuario.
    ''' </summary>
    <Obsolete>
    Public Class MyUserSettings
        Inherits ApplicationSettingsBase

        ''' <summary>
        ''' User-scoped, so each user keeps separate values, which are written only when the
        ''' inherited Save is called.
        ''' </summary>
        <UserScopedSetting()>
        <DefaultSettingValue("0")>
        <SettingsDescription("Valor de la propiedad [Left] del formulario ")>
        Public Property WindowLeft As Double
            Get
                Return Convert.ToDouble(Me("WindowLeft"))
            End Get
            Set(value As Double)
                Me("WindowLeft") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("0")>
        <SettingsDescription("Valor de la propiedad [Top] del formulario ")>
        Public Property WindowTop As Double
            Get
                Return Convert.ToDouble(Me("WindowTop"))
            End Get
            Set(value As Double)
                Me("WindowTop") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("0")>
        <SettingsDescription("Valor de la propiedad [Width] del formulario ")>
        Public Property WindowWidth As Double
            Get
                Return Convert.ToDouble(Me("WindowWidth"))
            End Get
            Set(value As Double)
                Me("WindowWidth") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("0")>
        <SettingsDescription("Valor de la propiedad [Height] del formulario ")>
        Public Property WindowHeight As Double
            Get
                Return Convert.ToDouble(Me("WindowHeight"))
            End Get
            Set(value As Double)
                Me("WindowHeight") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("False")>
        <SettingsDescription("Valor de la propiedad [TopMost] del formulario ")>
        Public Property WindowTopMost As Boolean
            Get
                Return Convert.ToBoolean(Me("WindowTopMost"))
            End Get
            Set(value As Boolean)
                Me("WindowTopMost") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("White")>
        <SettingsDescription("Valor de la propiedad [Background] del formulario ")>
        Public Property WindowBackgroundColor As Windows.Media.Color
            Get
                ' When nothing is stored yet, the settings system's string conversion turns the
                ' default text White into a Color.
                Return CType(Me("WindowBackgroundColor"), Windows.Media.Color)
            End Get
            Set(value As Windows.Media.Color)
                Me("WindowBackgroundColor") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("Normal")>
        <SettingsDescription("Valor de la propiedad [WindowState] del formulario ")>
        Public Property WindowState As WindowState
            Get
                ' The stored value goes through CInt before the cast back to WindowState.
                Return CType(CInt(Me("WindowState")), WindowState)
            End Get
            Set(value As WindowState)
                Me("WindowState") = value
            End Set
        End Property

        <UserScopedSetting()>
        <DefaultSettingValue("10")>
        <SettingsDescription("Valor de la propiedad [FontSize] del formulario ")>
        Public Property WindowFontSize As Double
            Get
                ' The default of 10 applies until a font size is saved.
                Return CDbl(Me("WindowFontSize"))
            End Get
            Set(value As Double)
                Me("WindowFontSize") = value
            End Set
        End Property
    End Class

End Namespace
