Namespace Util.Converter
Public Enum EEntidades
    ''' <summary>
    ''' None is 0, the default for an unassigned value.
    ''' </summary>
    None
    Html
    Xml
End Enum
End Namespace
