''' <summary>
''' Unidades de capacidad: KB, MB y GB son múltiplos de 1000; KiB, MiB y GiB de 1024
''' </summary>
Public Enum LocalUnidadesCapacidadE
    [Byte]
    KB
    KiB
    MB
    MiB
    GB
    GiB
End Enum
