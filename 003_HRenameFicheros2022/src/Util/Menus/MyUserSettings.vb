' Keeps a window's position, size, topmost flag, background color, state and font size as
' user-scoped application settings. Each property reads and writes the ApplicationSettingsBase
' indexer under a key equal to its own name, so the getter and setter of one property always share
' one stored value. When no stored value exists yet, the settings infrastructure converts the
' DefaultSettingValue string to the property's type. Setting a property changes only the in-memory
' value; it persists only when Save is called on the instance.
Imports System.Configuration
Imports System.Windows
Imports System.Windows.Media

Namespace Util.Menus


''' <summary>
''' Marked Obsolete, so any code that still uses this class gets a compiler warning.
''' </summary>
<Obsolete>
Public Class MyUserSettings
    Inherits ApplicationSettingsBase

    ' ----------------------------------------------------------------
    ' NOTA PARA CAMBIAR ALGUNA PROPIEDAD DEBO MIRAR EL ARCHIVO CONFIG
    ' TAMBIEN LO PUEDO HACER EN TIEMPO DE DISEÑO, PROPIEDADES DEL PROYECTO, CONFIGURAR,
    ' ----------------------------------------------------------------

    <UserScopedSetting()>
    <SettingsDescription("Valor de la propiedad [Left] del formulario ")>
    <DefaultSettingValue("0")>
    Public Property WindowLeft As Double
        Get
            ' The indexer key must match the property name exactly; a mismatched key makes the
            ' settings base throw because no such setting is defined.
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

    ''' <summary>
    ''' The default "White" is a string that is turned into a Color by the type's converter on the
    ''' first read.
    ''' </summary>
    <UserScopedSetting()>
    <DefaultSettingValue("White")>
    <SettingsDescription("Valor de la propiedad [Background] del formulario ")>
    Public Property WindowBackgroundColor As Color
        Get
            Return CType(Me("WindowBackgroundColor"), Color)
        End Get
        Set(value As Color)
            Me("WindowBackgroundColor") = value
        End Set
    End Property

    <UserScopedSetting()>
    <DefaultSettingValue("Normal")>
    <SettingsDescription("Valor de la propiedad [WindowState] del formulario ")>
    Public Property WindowState As Windows.WindowState
        Get
            ' The default "Normal" is parsed into the WindowState enumeration value of the same
            ' name.
            Return CType(Me("WindowState"), Windows.WindowState)
        End Get
        Set(value As Windows.WindowState)
            Me("WindowState") = value
        End Set
    End Property


    <UserScopedSetting()>
    <DefaultSettingValue("10")>
    <SettingsDescription("Valor de la propiedad [FontSize] del formulario ")>
    Public Property WindowFontSize As Double
        Get
            Return CDbl(Me("WindowFontSize"))
        End Get
        Set(value As Double)
            Me("WindowFontSize") = value
        End Set
    End Property



End Class
End Namespace
