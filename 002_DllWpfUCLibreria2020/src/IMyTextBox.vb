' Text-box surface under Z-prefixed names: text, selection, read-only, spell check, wrapping and
' background, plus scroll-to-end, clear, copy-all and select-all.
Imports System.Windows
Imports System.Windows.Controls

Public Interface IMyTextBox
    Property ZSpellCheck As Boolean
    Property ZText As String
    Property ZIsReadOnly As Boolean
    Property ZBackground As Media.Brush
    Property ZSelectedText As String
    Property ZSelectionStart() As Integer
    Property ZSelectionLength() As Integer
    Property ZTextWrapping As System.Windows.TextWrapping
    Sub ZScrollToEnd()
    Sub ZClear()
    Sub ZCopyAll()
    Sub ZSelectAll()
End Interface
