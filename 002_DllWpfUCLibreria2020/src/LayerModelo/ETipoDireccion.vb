' Says whether a path or address is absolute or relative.
Imports System.Runtime.CompilerServices


Namespace LayerModelo
Public Enum ETipoDireccion
  Absoluta
  Relativa
End Enum
End Namespace
