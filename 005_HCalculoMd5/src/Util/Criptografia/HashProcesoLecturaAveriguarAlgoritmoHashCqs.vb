Namespace Util.Criptografia

    ''' <summary>Averigua, a partir del texto de un valor Hash, el algoritmo con el que se calculó y su formato de salida.
    ''' <para>El formato sale del alfabeto (binario: 0 y 1; hexadecimal: 0-9 A-F; si no, Base64) y el algoritmo
    ''' del número de bytes que representa (16 MD5, 20 SHA-1, 32 SHA-256, 48 SHA-384, 64 SHA-512).
    ''' Si no se reconoce, los dos quedan en None.</para></summary>
    Public Class HashProcesoLecturaAveriguarAlgoritmoHashCqs
        Implements IDisposable

        Private campoTextoHash As String

        ''' <summary>Algoritmo averiguado por <see cref="ExecuteTrabajo"/></summary>
        Public ReadOnly Property AlgortimoCalculoHash As HashMetodosE

        ''' <summary>Formato de salida averiguado por <see cref="ExecuteTrabajo"/></summary>
        Public ReadOnly Property FormatoDeSalida As HashFormatoSalidaE

        Public Sub New(ByVal paramTextoHash As String)
            Me.campoTextoHash = paramTextoHash
        End Sub

        ''' <summary>
        ''' El texto se toma tal cual: un espacio o salto de línea de más (salvo en Base64) lo deja sin reconocer.
        ''' </summary>
        Public Sub ExecuteTrabajo()
            _AlgortimoCalculoHash = HashMetodosE.None
            _FormatoDeSalida = HashFormatoSalidaE.None
            If String.IsNullOrEmpty(Me.campoTextoHash) Then Exit Sub

            Dim auxNumeroBytes As Integer
            If Me.campoTextoHash.All(Function(c) c = "0"c OrElse c = "1"c) AndAlso Me.campoTextoHash.Length Mod 8 = 0 Then
                _FormatoDeSalida = HashFormatoSalidaE.Binario
                auxNumeroBytes = Me.campoTextoHash.Length \ 8
            ElseIf Me.campoTextoHash.All(Function(c) Uri.IsHexDigit(c)) AndAlso Me.campoTextoHash.Length Mod 2 = 0 Then
                _FormatoDeSalida = HashFormatoSalidaE.Hexadecimal_Base16
                auxNumeroBytes = Me.campoTextoHash.Length \ 2
            Else
                Try
                    ' Admite los saltos de línea que pone Base64FormattingOptions.InsertLineBreaks.
                    auxNumeroBytes = System.Convert.FromBase64String(Me.campoTextoHash).Length
                    _FormatoDeSalida = HashFormatoSalidaE.Base64
                Catch ex As FormatException
                    Exit Sub
                End Try
            End If

            Select Case auxNumeroBytes
                Case 16
                    _AlgortimoCalculoHash = HashMetodosE.Md5Hash
                Case 20
                    _AlgortimoCalculoHash = HashMetodosE.Sha1Hash
                Case 32
                    _AlgortimoCalculoHash = HashMetodosE.Sha256Hash
                Case 48
                    _AlgortimoCalculoHash = HashMetodosE.Sha384Hash
                Case 64
                    _AlgortimoCalculoHash = HashMetodosE.Sha512Hash
                Case Else
                    _FormatoDeSalida = HashFormatoSalidaE.None
            End Select
        End Sub

        ''' <summary>No tiene recursos propios: sólo suelta el texto.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.campoTextoHash = Nothing
        End Sub

    End Class

End Namespace
