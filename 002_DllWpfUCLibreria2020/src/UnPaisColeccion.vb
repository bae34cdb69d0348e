Imports System.Globalization

''' <summary>
''' Lista de países para ComboBoxUnPaisColeccion, tomada de las regiones de las culturas de .NET
''' (códigos ISO 3166 y nombre inglés; los datos que .NET no da quedan vacíos).
''' </summary>
Public Class UnPaisColeccion
    Inherits List(Of UnPaisVo)

    ''' <summary>
    ''' Códigos de la colección mínima, en su orden; Portugal es el primero, el país por defecto.
    ''' </summary>
    Private Shared ReadOnly CodigosMinima As String() = {"PT", "IT", "ES", "FR"}

    Private Shared Function UnPais(paramRegion As RegionInfo) As UnPaisVo
        Return UnPaisVo.Create(paramRegion.TwoLetterISORegionName, paramRegion.ThreeLetterISORegionName, String.Empty, paramRegion.EnglishName,
                               String.Empty, paramRegion.EnglishName, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
    End Function

    Public Sub ZCargaColeccionMinima()
        Clear()
        AddRange(CodigosMinima.Select(Function(c) UnPais(New RegionInfo(c))))
    End Sub

    Public Sub ZCargaColeccionTodaLa()
        Clear()
        AddRange(CultureInfo.GetCultures(CultureTypes.SpecificCultures).
            Select(Function(c) New RegionInfo(c.Name)).
            Where(Function(r) Char.IsLetter(r.TwoLetterISORegionName(0))).
            GroupBy(Function(r) r.TwoLetterISORegionName).
            Select(Function(g) UnPais(g.First)).
            OrderBy(Function(p) p.Nombre_ISO_oficial))
    End Sub

End Class
