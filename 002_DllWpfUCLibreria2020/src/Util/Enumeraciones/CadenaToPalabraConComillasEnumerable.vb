Namespace Util.Enumeraciones

    ''' <summary>
    ''' Las palabras de una línea de Visual Basic. Un texto entre comillas dobles es una sola
    ''' palabra, y cada paréntesis, corchete, punto o coma es una palabra de un caracter. El espacio
    ''' que sigue a una palabra no se devuelve (quien la escribe le añade uno); los demás espacios
    ''' salen como la palabra " ".
    ''' </summary>
    Public Class CadenaToPalabraConComillasEnumerable
        Implements IEnumerable(Of String)

        Private Const SEPARADORES As String = "()[].,"
        Private ReadOnly campoPalabras As New List(Of String)

        Public Sub New(paramLinea As String)
            Dim i As Integer = 0
            Dim trasPalabra As Boolean = False
            Do While i < paramLinea.Length
                Dim caracter As Char = paramLinea(i)
                Dim fin As Integer = i + 1
                If caracter = " "c Then
                    If Not trasPalabra Then campoPalabras.Add(" ")
                    trasPalabra = False
                    i = fin
                    Continue Do
                End If
                If caracter = """"c Then
                    ' Hasta la comilla que cierra; "" dentro del texto es una comilla escrita.
                    fin = paramLinea.IndexOf(""""c, fin)
                    Do While fin >= 0 AndAlso fin + 1 < paramLinea.Length AndAlso paramLinea(fin + 1) = """"c
                        fin = paramLinea.IndexOf(""""c, fin + 2)
                    Loop
                    fin = If(fin < 0, paramLinea.Length, fin + 1)
                ElseIf SEPARADORES.IndexOf(caracter) < 0 Then
                    Do While fin < paramLinea.Length AndAlso (" """ & SEPARADORES).IndexOf(paramLinea(fin)) < 0
                        fin += 1
                    Loop
                End If
                campoPalabras.Add(paramLinea.Substring(i, fin - i))
                trasPalabra = SEPARADORES.IndexOf(caracter) < 0
                i = fin
            Loop
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Return campoPalabras.GetEnumerator()
        End Function

        Private Function GetEnumeratorSinTipo() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

End Namespace
