' Writes text to a display as info, warning or error entries; ZClearErrror clears errors.
Imports System.Windows
Imports System.Windows.Controls


Public Interface IMyTextBoxWriteLine
    Sub ZWriteEntryInfo(ByVal paramTextoQueSeAñade As String)
    Sub ZWriteEntryWarning(ByVal paramTextoQueSeAñade As String)
    Sub ZWriteEntryError(ByVal paramTextoQueSeAñade As String)
    Sub ZClearErrror()
End Interface
