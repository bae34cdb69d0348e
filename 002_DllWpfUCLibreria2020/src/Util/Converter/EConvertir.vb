Namespace Util.Converter
<Flags()>
Public Enum EConvertir
    None = 0
    SoloAmpersand = 1
    SoloAngulitos = 2
    SoloComilasDobles = 4
    SoloComilasSencillas = 8
    SoloCaracteres = 16
    SoloVocalesAcentuadas = 32
    Todo = 64
End Enum
End Namespace
