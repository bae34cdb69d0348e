' WPF validation rule that accepts only whole numbers typed as text. The value is converted to a
' string and rejected if it is Nothing, empty or only spaces. It is then checked character by
' character against digits, dot and comma. What passes is parsed with Decimal.Parse in the given
' culture, and is still rejected if it contains that culture's decimal separator. Each failure
' returns a ValidationResult of False with a Spanish message, and any exception becomes a failure
' that carries its message.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls


Namespace Util.Numeros
    Friend NotInheritable Class NumeroEnteroValidationRule
        Inherits ValidationRule

        Public Overrides Function Validate(value As Object, cultureInfo As System.Globalization.CultureInfo) As ValidationResult
            If (value Is Nothing) Then
                Return New ValidationResult(False, "Problema - Parámetro 'Value' con valor Nothing")
            Else
                Dim cantidadcadena As String = String.Empty
                Try
                    cantidadcadena = Convert.ToString(value)

                    If (cantidadcadena Is Nothing) Then
                        Return New ValidationResult(False, "La cantidad no puede ser una cadena nula (Nothing)")
                    End If
                    If (cantidadcadena.Length = 0) Then
                        Return New ValidationResult(False, "La cantidad no puede ser una cadena vacía (Empty)")
                    End If
                    ' Trimming happens only after the empty test, so "   " reaches the separate
                    ' spaces message.
                    cantidadcadena = cantidadcadena.Trim

                    If (cantidadcadena.Length = 0) Then
                        Return New ValidationResult(False, "La cantidad no puede ser una cadena de espacios")
                    End If

                    ' Any other character, including a minus sign, fails here, so "-5" is rejected
                    ' before parsing.
                    For Each c As Char In cantidadcadena
                        Select Case c
                            ' Both separators pass this loop. Decimal.Parse then decides which one
                            ' is valid, using the cultureInfo argument.
                            Case "."c
                            Case ","c
                                ' Sin problemas
                            Case "0"c To "9"c
                                ' Sin problemas
                            Case Else
                                Using strwriter As New StringWriter(formatProvider:=cultureInfo)
                                    strwriter.WriteLine("La cantidad tiene caracteres NO validos")
                                    strwriter.WriteLine(" carácter problemático [{0}], cantidad [{1}]", c, cantidadcadena)
                                    strwriter.Flush()

                                    Return New ValidationResult(False, strwriter.ToString)
                                End Using

                        End Select
                    Next

                    ' Parse acts as a format check; its result is not used further, and a string
                    ' it cannot read throws into the Catch below.
                    Dim cantidaddecimal As Decimal = Decimal.Parse(cantidadcadena, cultureInfo)
                    ' In a culture with a dot decimal separator, "12.5" parses but is rejected
                    ' here, while "12" passes.
                    If (cantidadcadena.Contains(NumberFormatInfo.GetInstance(cultureInfo).NumberDecimalSeparator)) Then
                        Return New ValidationResult(False, "La cantidad debe ser un número entero")
                    End If
                    ' Sin Problemas
                Catch unaExcepcion As Exception
                    Using strwriter As New StringWriter(formatProvider:=cultureInfo)
                        strwriter.WriteLine("La cadena con la cantidad no tiene un formato correcto")
                        strwriter.WriteLine(unaExcepcion.Message)
                        strwriter.WriteLine("Cantidad = [{0}] ", cantidadcadena)
                        strwriter.Flush()


                        Return New ValidationResult(False, strwriter.ToString)
                    End Using
                End Try
                ' This line is reached only when every check has passed, and the error content is
                ' Nothing.
                Return New ValidationResult(True, Nothing)
            End If

        End Function

    End Class
End Namespace
