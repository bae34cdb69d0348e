' Builds the fixed Spanish description text for the application, which describes the
' split-and-join tool. It builds it once and keeps it in a shared field, so later calls return the
' same string without rebuilding it.
Imports System.Globalization
Imports System.IO

Namespace Util.Menus
    Public Class TextoDescripcionAplicacion

        ''' <summary>
        ''' Shared cache that stays empty until the first call to GetDescripcion; every caller sees
        ''' the same value.
        ''' </summary>
        Private Shared campoTextoDescripcion As String

        Public Shared Function GetDescripcion() As String
            ' The text is built only while the cache is null, empty or whitespace; after the first
            ' call it is returned as is.
            If (String.IsNullOrWhiteSpace(campoTextoDescripcion)) Then
                ' WriteLine appends the platform newline, so the lines are joined with
                ' Environment.NewLine.
                Using strwriter As New StringWriter(formatProvider:=CultureInfo.CurrentCulture)
                    strwriter.WriteLine("")
                    strwriter.WriteLine("============================================================")
                    strwriter.WriteLine("Herramienta para: ")
                    strwriter.WriteLine(" A) Partir un archivo en trozos mas pequeños y ")
                    strwriter.WriteLine(" B) Volverlos a juntar recuperando el archivo original")
                    strwriter.WriteLine("============================================================")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("Es una herramienta para programadores ")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("Esta Herramienta se ha diseñado para partir un archivo grande en partes mas pequeñas.")
                    strwriter.WriteLine("Y después  poder volver a unirlas en un único archivo idéntico al original")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("Esta Herramienta esta actualizada de otra que escribí hace muuuuccchhhoo tiempo")
                    strwriter.WriteLine("para poder mandar archivos grandes por correo electrónico, y si evitar")
                    strwriter.WriteLine("el problema de los tamaños máximos de los correos adjuntos.")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("Hoy en día con los discos virtuales creo que tiene poco recorrido,")
                    strwriter.WriteLine("pero funciona muy bien (y me gusta) y por eso la he actualizado")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("")
                    strwriter.WriteLine("Una última Observación:")
                    strwriter.WriteLine("Esta Herramienta ha sido diseñada para resolver un problema concreto mio,")
                    strwriter.WriteLine("si a ti te sirve de ayuda me alegrare por ello.")
                    strwriter.WriteLine("-----------------------------------")
                    strwriter.WriteLine("Zaragoza a 21 de diciembre del 2021")
                    strwriter.WriteLine("-----------------------------------")

                    ' Flush comes before ToString, so the result holds every line written above.
                    strwriter.Flush()

                    ' The text is stored before the Using block ends, so the cache still holds it
                    ' after the writer is disposed.
                    campoTextoDescripcion = strwriter.ToString()
                End Using
            End If

            Return campoTextoDescripcion
        End Function

    End Class
End Namespace
