' Reads and writes values in an INI-style file by section and key. Each typed getter receives a
' default value alongside the section and key names; WriteValue is overloaded for strings, Double,
' Int16, Int32, Single and Boolean. Sections and keys can be enumerated, deleted, or read as whole
' sections. The interface inherits IDisposable and exposes Flush.
Imports System.Collections.Generic


Namespace Util.Ini
Public Interface IIniFile
    Inherits IDisposable

    ''' <summary>
    ''' File the implementation reads and writes.
    ''' </summary>
    ReadOnly Property IniFileInfo As System.IO.FileInfo

    Function GetDouble(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As Double) As Double
    Function GetInt16(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As Int16) As Int16
    Function GetInt32(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As Int32) As Int32
    Function GetBoolean(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As Boolean) As Boolean
    Function GetString(ByVal sectionName As String, ByVal keyName As String, ByVal defaultValue As String) As String

    ''' <summary>
    ''' Section names come back as a plain array, usable to drive GetKeyNames or the section readers
    ''' below.
    ''' </summary>
    Function GetSectionNames() As String()
    Function GetKeyNames(ByVal sectionName As String) As String()

    ''' <summary>
    ''' A Dictionary holds each key name once at most.
    ''' </summary>
    Function GetSectionValuesToDictionary(ByVal sectionName As String) As Dictionary(Of String, String)
    ''' <summary>
    ''' A list of pairs can hold repeated key names, which the dictionary form cannot.
    ''' </summary>
    Function GetSectionValuesToList(ByVal sectionName As String) As List(Of KeyValuePair(Of String, String))

    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As String)
    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As Double)
    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As Int16)
    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As Int32)
    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As Single)
    Sub WriteValue(ByVal sectionName As String, ByVal keyName As String, ByVal value As Boolean)

    ''' <summary>
    ''' claveABorrar is the name of the key inside sectionName.
    ''' </summary>
    Sub DeleteKey(ByVal sectionName As String, ByVal claveABorrar As String)
    Sub DeleteSection(ByVal sectionName As String)

    Sub Flush()

End Interface
End Namespace
