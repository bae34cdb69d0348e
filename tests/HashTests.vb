Imports H_CalculoMd5.Util.Criptografia

''' <summary>
''' Valores Hash de 005 y la deducción del algoritmo y del formato de un valor Hash escrito.
''' </summary>
Public Class HashTests

    ''' <summary>
    ''' Digests of "abc" are written as upper-case hexadecimal with no separators.
    ''' </summary>
    <Theory>
    <InlineData(HashMetodosE.Md5Hash, "900150983CD24FB0D6963F7D28E17F72")>
    <InlineData(HashMetodosE.Sha1Hash, "A9993E364706816ABA3E25717850C26C9CD0D89D")>
    <InlineData(HashMetodosE.Sha256Hash, "BA7816BF8F01CFEA414140DE5DAE2223B00361A396177A9CB410FF61F20015AD")>
    Public Sub HashDeAbcConLaFabrica(algoritmo As HashMetodosE, esperado As String)
        Using calculo = HashUtil2021.FabricaAlgortimoCriptografico(algoritmo)
            Dim bytes = calculo.ComputeHash(System.Text.Encoding.UTF8.GetBytes("abc"))
            Assert.Equal(esperado, HashUtil2021.ConvertMatrizBytesToCadenaExadecimal(bytes))
        End Using
    End Sub

    <Fact>
    Public Sub FabricaSinAlgoritmoFalla()
        ' HashMetodosE.None has no algorithm behind it, so the factory is expected to throw
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() HashUtil2021.FabricaAlgortimoCriptografico(HashMetodosE.None))
    End Sub

    ''' <summary>
    ''' The binary check runs before the hex check, so the 128 binary digits count as 16 bytes
    ''' (MD5). The first Base64 value has 28 characters ending in one '=', which is 20 bytes
    ''' (SHA-1). The 96 hex digits are 48 bytes (SHA-384). The last Base64 value has 88 characters,
    ''' once the CRLF is skipped, ending in "==", which is 64 bytes (SHA-512). "0x0000" is neither
    ''' hex nor valid Base64. 30 hex digits are 15 bytes, which matches no algorithm, so the format
    ''' goes back to None too.
    ''' </summary>
    <Theory>
    <InlineData("900150983CD24FB0D6963F7D28E17F72", HashMetodosE.Md5Hash, HashFormatoSalidaE.Hexadecimal_Base16)>
    <InlineData("10010000000000010101000010011000001111001101001001001111101100001101011010010110001111110111110100101000111000010111111101110010", HashMetodosE.Md5Hash, HashFormatoSalidaE.Binario)>
    <InlineData("qZk+NkcGgWq6PiVxeFDCbJzQ2J0=", HashMetodosE.Sha1Hash, HashFormatoSalidaE.Base64)>
    <InlineData("CB00753F45A35E8BB5A03D699AC65007272C32AB0EDED1631A8B605A43FF5BED8086072BA1E7CC2358BAECA134C825A7", HashMetodosE.Sha384Hash, HashFormatoSalidaE.Hexadecimal_Base16)>
    <InlineData("3a81oZNherrMQXNJriBBMRLm+k6JqX6iCp7u5ktV05ohkpkqJ0/BqDa6PCOj/uu9RU1EI2Q86A4q" & vbCrLf & "mslPpUyknw==", HashMetodosE.Sha512Hash, HashFormatoSalidaE.Base64)>
    <InlineData("0x0000", HashMetodosE.None, HashFormatoSalidaE.None)>
    <InlineData("900150983CD24FB0D6963F7D28E17F", HashMetodosE.None, HashFormatoSalidaE.None)>
    Public Sub AveriguaAlgoritmoYFormato(texto As String, algoritmo As HashMetodosE, formato As HashFormatoSalidaE)
        Using proceso As New HashProcesoLecturaAveriguarAlgoritmoHashCqs(texto)
            proceso.ExecuteTrabajo()
            Assert.Equal(algoritmo, proceso.AlgortimoCalculoHash)
            Assert.Equal(formato, proceso.FormatoDeSalida)
        End Using
    End Sub

End Class
