Namespace Util.Criptografia
''' <summary>
''' Formatos de salida en los que se muestra un valor Hash.<br/>
''' None (valor 0) es el primero: significa que no se ha elegido ninguno.
''' </summary>
Public Enum HashFormatoSalidaE As Integer
    None = 0
    Hexadecimal_Base16 = 1
    Binario = 2
    Base64 = 3
End Enum
End Namespace
