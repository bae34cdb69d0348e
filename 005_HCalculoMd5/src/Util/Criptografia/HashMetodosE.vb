Namespace Util.Criptografia
''' <summary>
''' Algoritmos criptográficos con los que se calcula un valor Hash.<br/>
''' None (valor 0) es el primero: significa que no se ha elegido ninguno.
''' </summary>
Public Enum HashMetodosE As Integer
    None = 0
    Md5Hash = 1
    Sha1Hash = 2
    Sha256Hash = 3
    Sha384Hash = 4
    Sha512Hash = 5
End Enum
End Namespace
