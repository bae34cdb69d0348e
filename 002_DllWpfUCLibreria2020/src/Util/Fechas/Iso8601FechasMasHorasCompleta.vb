Imports System.Globalization

Namespace Util.Fechas

    ''' <summary>
    ''' Fecha más hora completas según ISO 8601.
    ''' </summary>
    Public Class Iso8601FechasMasHorasCompleta

        ''' <summary>
        ''' Formato extendido en UTC: "2022-03-01T17:05:09Z".
        ''' </summary>
        Public Function FechaCompletaUtcFormatoExtendido(paramFecha As Date) As String
            Return paramFecha.ToUniversalTime().ToString("yyyy-MM-dd'T'HH:mm:ss'Z'", CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
