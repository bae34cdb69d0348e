' Lets the counters of the base dictionary be incremented and read with a TipoProblemaValidacionE
' value, by passing the enum member's name to the string-keyed overloads. Disposal adds no cleanup
' of its own.
Imports System.Security.Cryptography

Namespace Util.Ficheros.Busquedas

    Partial Public Class BusquedasDiccionarioContadores : Inherits Util.Numeros.DiccionarioContadores
        Private campoSincronizadorDiccionario As New Object
        Public Overloads Sub ZSumarUno(ByVal paramClave As TipoProblemaValidacionE)
            Me.ZSumarUno(paramClave.ToString)
        End Sub
        Public Overloads Function ZGetValor(ByVal paramClave As TipoProblemaValidacionE) As Integer?
            Return Me.ZGetValor(paramClave.ToString)
        End Function

#Region "Clase base: IDisposable - Estándar Microsoft"

        ''' <summary>
        ''' Whatever flag the caller passes, the base receives True, and only while IsDisposed is
        ''' False, so a second call does nothing here.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Me.IsDisposed = False Then
               If paramQuienMeLLama = True Then
               End If
               MyBase.Dispose(True)
            End If
        End Sub

#End Region

    End Class
End Namespace
