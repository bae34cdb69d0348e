Imports ParteArchivosGUI2022

''' <summary>
''' Tamaños de las partes (004, TamanyosPredefinidosLandavel.vb)
''' </summary>
Public Class TamanyosPredefinidosTests

    ''' <summary>
    ''' The decimal units multiply by 1000 and the binary ones by 1024 for each step: 750 KB =
    ''' 750000, 1.5 KiB = 1.5 × 1024 = 1536, 5 MB = 5000000, and 4.375 GiB = 4.375 × 1073741824 =
    ''' 4697620480.
    ''' </summary>
    <Theory>
    <InlineData(750.0, LocalUnidadesCapacidadE.KB, 750000L)>
    <InlineData(1.5, LocalUnidadesCapacidadE.KiB, 1536L)>
    <InlineData(1.44, LocalUnidadesCapacidadE.MB, 1458176L)>
    <InlineData(5.0, LocalUnidadesCapacidadE.MB, 5000000L)>
    <InlineData(4.375, LocalUnidadesCapacidadE.GiB, 4697620480L)>
    <InlineData(512.0, LocalUnidadesCapacidadE.Byte, 512L)>
    Public Sub ToBytes_SegunLaUnidad(paramCantidad As Double, paramUnidad As LocalUnidadesCapacidadE, paramBytes As Long)
        Assert.Equal(paramBytes, New TamañoPredefinido(paramCantidad, paramUnidad).ToBytes())
    End Sub

    ''' <summary>
    ''' A negative size is expected to become 0 bytes. 1024 stays as 1024 bytes, not 1 KiB, while
    ''' 2048 becomes 2 KiB. 3145728 = 3 × 1048576 becomes 3 MiB, and 2147483648 = 2 × 1073741824
    ''' becomes 2 GiB. So Parse is expected to choose binary units.
    ''' </summary>
    <Theory>
    <InlineData(-5.0, 0.0, LocalUnidadesCapacidadE.Byte)>
    <InlineData(1024.0, 1024.0, LocalUnidadesCapacidadE.Byte)>
    <InlineData(2048.0, 2.0, LocalUnidadesCapacidadE.KiB)>
    <InlineData(3145728.0, 3.0, LocalUnidadesCapacidadE.MiB)>
    <InlineData(2147483648.0, 2.0, LocalUnidadesCapacidadE.GiB)>
    Public Sub Parse_EligeLaUnidad(paramBytes As Double, paramCantidad As Double, paramUnidad As LocalUnidadesCapacidadE)
        Dim Tamaño = TamañoPredefinido.Parse(paramBytes)
        Assert.Equal(paramCantidad, Tamaño.Cantidad)
        Assert.Equal(paramUnidad, Tamaño.Unidad)
    End Sub

End Class
