Namespace Util.UtilConverter
Public Enum EEntidades
    ''' <summary>
    ''' None is 0, the default for an unassigned value.
    ''' </summary>
    None
    Html
    Xml
    ''' <summary>
    ''' Código mostrado en una página: solo ampersand y angulitos, como entidades numéricas.
    ''' </summary>
    CS
End Enum
End Namespace
