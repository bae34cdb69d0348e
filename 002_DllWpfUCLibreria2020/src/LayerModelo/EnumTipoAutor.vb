' Role a person plays for a work; None, zero, means unset.
Namespace LayerModelo
Public Enum EnumTipoAutor
    None = 0
    Autor = 1
    Publicador = 2
    Colaborador = 3
End Enum
End Namespace
