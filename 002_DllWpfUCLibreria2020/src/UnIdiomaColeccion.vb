Imports System.Globalization

''' <summary>
''' Lista de idiomas para ComboBoxUnIdiomaColeccion, tomada de las culturas neutras de .NET
''' (códigos ISO 639-2 y nombre inglés; el nombre francés no lo da .NET y queda vacío).
''' </summary>
Public Class UnIdiomaColeccion
    Inherits List(Of UnIdiomaVO)

    ''' <summary>
    ''' Códigos de la colección mínima; "spa" es el idioma por defecto.
    ''' </summary>
    Private Shared ReadOnly CodigosMinima As String() = {"spa", "eng", "fra", "deu", "ita", "por"}

    Private Shared Function Todos() As List(Of UnIdiomaVO)
        Return CultureInfo.GetCultures(CultureTypes.NeutralCultures).
            Where(Function(c) c.ThreeLetterISOLanguageName.Length = 3 AndAlso Not String.IsNullOrEmpty(c.Name)).
            GroupBy(Function(c) c.ThreeLetterISOLanguageName).
            Select(Function(g) UnIdiomaVO.Create(g.Key, g.Key, g.First.TwoLetterISOLanguageName, g.First.EnglishName, String.Empty)).
            OrderBy(Function(i) i.Nombre_Ingles).ToList()
    End Function

    Public Sub ZCargaColeccionTodaLa()
        Clear()
        AddRange(Todos())
    End Sub

    Public Sub ZCargaColeccionMinima()
        Clear()
        AddRange(Todos().Where(Function(i) CodigosMinima.Contains(i.Codigo_ISO_3166_ALPHA_3)))
    End Sub

    ''' <summary>
    ''' Los idiomas que tienen código de dos caracteres (ISO 639-1).
    ''' </summary>
    Public Sub ZCargaColeccionCodigoDosCarateres()
        Clear()
        AddRange(Todos().Where(Function(i) i.Codigo_ISO_3166_ALPHA_2.Length = 2))
    End Sub

    ''' <summary>
    ''' Busca en la colección completa por código de tres o de dos caracteres, sin distinguir
    ''' mayúsculas; si no está, devuelve un UnIdiomaVONothing.
    ''' </summary>
    Public Function ZGetElementById(paramCodigo_ISO_3166_ALPHA As String) As UnIdiomaVO
        Dim encontrado As UnIdiomaVO = Todos().FirstOrDefault(Function(i) String.Equals(i.Codigo_ISO_3166_ALPHA_3, paramCodigo_ISO_3166_ALPHA, StringComparison.OrdinalIgnoreCase) OrElse
                                                                 String.Equals(i.Codigo_ISO_3166_ALPHA_2, paramCodigo_ISO_3166_ALPHA, StringComparison.OrdinalIgnoreCase))
        Return If(encontrado, UnIdiomaVONothing.CreateNew())
    End Function

End Class
