Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography

Namespace Util.Criptografia
''' <summary>
''' Equivalente a Java  MessageDigest
''' </summary>
Public NotInheritable Class HashUtil2021
    ''' <summary>
    ''' Cuando trabajamos en .NET una String (cadena) es un tipo por referencia
    ''' Cualquier tipo por referencia, cuando tiene un valor de nulo se dice que 
    ''' no tiene ningun valor asociado       
    ''' </summary>   
    Public Const VALOR_HASH_VACIO As String = "0x0000"


    Private Sub New()
    End Sub

    Protected Friend Shared Function FabricaAlgortimoCriptografico(
                            paramAlgortimoDelCalculoHash As HashMetodosE) _
                                                            As HashAlgorithm

        Dim retValorDevuelto As HashAlgorithm
        Select Case paramAlgortimoDelCalculoHash

            ' None is rejected with ArgumentException before any object is created, so callers
            ' must choose an algorithm explicitly.
            Case HashMetodosE.None
                '..................................................................................
                '   Si no se recibe ningún algoritmo para realizar el calculo del Hash 
                '   Se produce un error
                '..................................................................................
                Throw New ArgumentException(
                                           "PROBLEMA" & Environment.NewLine &
                                           "No se ha elegido ningún método para el calculo del valor Hash" & Environment.NewLine &
                                           "No se realiza ningún calculo" & Environment.NewLine,
                                                paramName:="algortimoCalculoHash")

            Case HashMetodosE.Md5Hash
                ' Each call builds a new instance, so the caller owns it and, since HashAlgorithm
                ' is disposable, should dispose it after use; no instance is shared between calls.
                retValorDevuelto = New MD5CryptoServiceProvider
            Case HashMetodosE.Sha1Hash
                retValorDevuelto = New SHA1Managed
            Case HashMetodosE.Sha256Hash
                retValorDevuelto = New SHA256Managed
            Case HashMetodosE.Sha384Hash
                retValorDevuelto = New SHA384Managed
            Case HashMetodosE.Sha512Hash
                retValorDevuelto = New SHA512Managed
            ' Reached only by an enum value with no Case above, such as a HashMetodosE member not
            ' listed here or an integer cast to the enum. The message records the UTC time, class,
            ' method, enum type and received value before InvalidEnumArgumentException is thrown.
            Case Else
                Dim mensajeError As String
                Using miniWri As New StringWriter(CultureInfo.CurrentCulture)
                    miniWri.WriteLine(" ### ERROR ### ")
                    miniWri.WriteLine("Hora (UTC) = " & DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture))
                    miniWri.WriteLine("Nombre de la clase    = " & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    miniWri.WriteLine("Nombre de la función  = " & System.Reflection.MethodBase.GetCurrentMethod().Name)
                    miniWri.WriteLine("Enumeración = " & GetType(HashMetodosE).ToString)
                    miniWri.WriteLine("Valor de la enumeración = " & paramAlgortimoDelCalculoHash)
                    miniWri.WriteLine("Mensaje de error: ")
                    miniWri.WriteLine("  ¡¡¡ OJITO !!!Este error (normalmente) se produce  ")
                    miniWri.WriteLine("  porque se a modificado la enumeración y no se ha   ")
                    miniWri.WriteLine("  modificado los valores en la función que la utiliza ")
                    miniWri.Flush()
                    mensajeError = miniWri.ToString
                End Using

                Throw New System.ComponentModel.InvalidEnumArgumentException(mensajeError)

        End Select

        Return retValorDevuelto
    End Function

    Protected Friend Shared Function ConvertMatrizBytesToCadenaExadecimal(paramMatrizBytesConElValorHash As Byte()
                                                                ) As String

        Using miniWriter As New StringWriter(CultureInfo.CurrentCulture)
            ' X2 writes two uppercase digits per byte with a leading zero, so &H0F, &HA0 gives
            ' "0FA0" and a 16-byte MD5 digest gives 32 characters; an empty array gives an empty
            ' string.
            For Each numeroByte As Byte In paramMatrizBytesConElValorHash
                miniWriter.Write(numeroByte.ToString("X2", CultureInfo.CurrentCulture))
            Next
            miniWriter.Flush()
            Return miniWriter.ToString
        End Using
    End Function


End Class
End Namespace
