' Abstract base with character-level hexadecimal helpers shared by converters: a check that a
' string holds only hex digits, and lookups from digit values 0 to 15 to characters and back.
' DecimalToHexadecimalConverter calls EsUnNumeroHexadecimal before it uses
' CaracterHexadecimal_ValorNumericoDecimal for each digit. Both lookups throw
' ArgumentOutOfRangeException for anything outside the sixteen digits. The class also carries a
' minimal dispose pattern that only sets a flag and releases nothing.
Namespace Util.Conversiones
Public MustInherit Class HexadecimalBaseConverter
    Implements IDisposable

    ''' <summary>
    ''' Returns False for an empty string and True when every character is 0-9 or A-F after
    ''' uppercasing; a null argument fails at ToUpper.
    ''' </summary>
    Friend Function EsUnNumeroHexadecimal(ByVal paramCadenaConUnNumeroHexadecimal As String) As Boolean
        Dim indice, Longitud As Integer
        Dim CaracterEnCuestion As Char
        EsUnNumeroHexadecimal = True
        indice = 0
        Longitud = 0
        CaracterEnCuestion = Nothing

        ' Uppercasing first lets lowercase digits such as "ff" pass the range test.
        paramCadenaConUnNumeroHexadecimal = paramCadenaConUnNumeroHexadecimal.ToUpper
        Longitud = paramCadenaConUnNumeroHexadecimal.Length
        ' An empty string is reported as not hexadecimal rather than as zero.
        If Longitud = 0 Then
            EsUnNumeroHexadecimal = False
            Exit Function
        End If
        For Each CaracterEnCuestion In paramCadenaConUnNumeroHexadecimal
            ' A code-range test: a character passes when it sorts from '0' through '9' or from 'A' through 'F'.
            ' CaracterHexadecimal_ValorNumericoDecimal still rejects anything outside 0-9 and A-F.
            If CaracterEnCuestion.CompareTo("0"c) < 0 Or CaracterEnCuestion.CompareTo("F"c) > 0 Or (CaracterEnCuestion.CompareTo("9"c) > 0 And CaracterEnCuestion.CompareTo("A"c) < 0) Then
                ' Stops at the first failing character: "1G" fails on 'G' because it sorts after
                ' 'F', and ":" fails because it sorts between '9' and 'A'.
                EsUnNumeroHexadecimal = False
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Maps a digit value to its uppercase character, for example 10 to "A" and 15 to "F"; negative
    ''' values or values above 15 throw.
    ''' </summary>
    Friend Function ValorNumericoDecimal_CaracterHexadecimal(ByVal paramValorNumericoDecimal As Integer) As Char
        ValorNumericoDecimal_CaracterHexadecimal = Nothing
        Select Case paramValorNumericoDecimal
            Case 0
                ValorNumericoDecimal_CaracterHexadecimal = "0"
            Case 1
                ValorNumericoDecimal_CaracterHexadecimal = "1"
            Case 2
                ValorNumericoDecimal_CaracterHexadecimal = "2"
            Case 3
                ValorNumericoDecimal_CaracterHexadecimal = "3"
            Case 4
                ValorNumericoDecimal_CaracterHexadecimal = "4"
            Case 5
                ValorNumericoDecimal_CaracterHexadecimal = "5"
            Case 6
                ValorNumericoDecimal_CaracterHexadecimal = "6"
            Case 7
                ValorNumericoDecimal_CaracterHexadecimal = "7"
            Case 8
                ValorNumericoDecimal_CaracterHexadecimal = "8"
            Case 9
                ValorNumericoDecimal_CaracterHexadecimal = "9"
            Case 10
                ValorNumericoDecimal_CaracterHexadecimal = "A"
            Case 11
                ValorNumericoDecimal_CaracterHexadecimal = "B"
            Case 12
                ValorNumericoDecimal_CaracterHexadecimal = "C"
            Case 13
                ValorNumericoDecimal_CaracterHexadecimal = "D"
            Case 14
                ValorNumericoDecimal_CaracterHexadecimal = "E"
            Case 15
                ValorNumericoDecimal_CaracterHexadecimal = "F"
            Case Else
                ValorNumericoDecimal_CaracterHexadecimal = "0"
                ' The exception carries the rejected value, so a caller can report which number
                ' was out of range.
                Throw New ArgumentOutOfRangeException("ValorNumericoDecimal_CaracterHexadecimal", paramValorNumericoDecimal, "El valor decimal no corresponde a un Dígito hexadecimal")
        End Select
    End Function

    ''' <summary>
    ''' Inverse of the lookup above: for example 'c' is uppercased to 'C' and returns 12; any
    ''' non-digit character throws.
    ''' </summary>
    Friend Function CaracterHexadecimal_ValorNumericoDecimal(ByVal paramCaracterHexadecimal As Char) As Integer

        ' UCase makes lowercase letters fall into the "A" to "F" cases.
        paramCaracterHexadecimal = UCase(paramCaracterHexadecimal)
        Select Case paramCaracterHexadecimal
            Case "0"
                CaracterHexadecimal_ValorNumericoDecimal = 0
            Case "1"
                CaracterHexadecimal_ValorNumericoDecimal = 1
            Case "2"
                CaracterHexadecimal_ValorNumericoDecimal = 2
            Case "3"
                CaracterHexadecimal_ValorNumericoDecimal = 3
            Case "4"
                CaracterHexadecimal_ValorNumericoDecimal = 4
            Case "5"
                CaracterHexadecimal_ValorNumericoDecimal = 5
            Case "6"
                CaracterHexadecimal_ValorNumericoDecimal = 6
            Case "7"
                CaracterHexadecimal_ValorNumericoDecimal = 7
            Case "8"
                CaracterHexadecimal_ValorNumericoDecimal = 8
            Case "9"
                CaracterHexadecimal_ValorNumericoDecimal = 9
            Case "A"
                CaracterHexadecimal_ValorNumericoDecimal = 10
            Case "B"
                CaracterHexadecimal_ValorNumericoDecimal = 11
            Case "C"
                CaracterHexadecimal_ValorNumericoDecimal = 12
            Case "D"
                CaracterHexadecimal_ValorNumericoDecimal = 13
            Case "E"
                CaracterHexadecimal_ValorNumericoDecimal = 14
            Case "F"
                CaracterHexadecimal_ValorNumericoDecimal = 15
            Case Else
                CaracterHexadecimal_ValorNumericoDecimal = 0
                ' The rejected character is passed as the exception's actual value.
                Throw New ArgumentOutOfRangeException("CaracterHexadecimal_ValorNumericoDecimal", paramCaracterHexadecimal, "No es un Dígito hexadecimal")
        End Select
    End Function

    ' Flag de detección de llamadas redundantes
    Private campoDisposedValue As Boolean
    ''' <summary>
    ''' Reports whether Dispose has already run on this base part.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        ' The guard makes disposal run only once; repeated Dispose calls skip the body.
        If Not campoDisposedValue Then
            'To detect redundant calls

            campoDisposedValue = True


            If paramQuienMeLLama Then
            End If

        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(paramQuienMeLLama As Boolean) above.
        ' Este código lo ha añadido Visual Basic para implementar el patrón Disposable correctamente.
        ' No cambie este código.  Coloque el código de limpieza en el Dispose(paramQuienMeLLama As Boolean) anterior.
        Dispose(True)
        ' Tells the garbage collector not to call a finalizer for this object, since disposal has
        ' already happened.
        GC.SuppressFinalize(Me)
    End Sub

End Class

End Namespace
