Namespace Util.UtilConverter
<Flags()>
Public Enum EConvertir
    None = 0
    SoloAmpersand = 1
    SoloAngulitos = 2
    SoloComilasDobles = 4
    SoloComilasSencillas = 8
    SoloCaracteres = 16
    SoloVocalesAcentuadas = 32
    ''' <summary>
    ''' Todos los caracteres; si a la vez se marca alguno de los cuatro, solo esos.
    ''' </summary>
    Todo = 64
    ''' <summary>
    ''' Todos los caracteres, dejando como está una entidad que ya trae el texto (no convierte dos veces).
    ''' </summary>
    Automatico = 128
    ''' <summary>
    ''' Con Automatico, convierte de nuevo también el ampersand de las entidades que ya trae el texto.
    ''' </summary>
    NuevoConvert = 256
End Enum
End Namespace
