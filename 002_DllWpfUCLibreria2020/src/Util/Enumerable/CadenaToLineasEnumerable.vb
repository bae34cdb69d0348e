Namespace Util.Enumerable

    ''' <summary>
    ''' Las líneas de un texto, separadas por CR LF, LF o CR. Sin opciones de separación se quitan
    ''' las líneas vacías; con StringSplitOptions.None se conservan.
    ''' </summary>
    Public Class CadenaToLineasEnumerable
        Implements IEnumerable(Of String), IDisposable

        Private campoLineas As String()

        Public Sub New(paramCadena As String)
            Me.New(paramCadena, StringSplitOptions.RemoveEmptyEntries)
        End Sub

        Public Sub New(paramCadena As String, paramOpciones As StringSplitOptions)
            campoLineas = paramCadena.Split({vbCrLf, vbLf, vbCr}, paramOpciones)
        End Sub

        ''' <summary>
        ''' Número de líneas
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return campoLineas.Length
            End Get
        End Property

        Public Function GetEnumeratorOfString() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Return DirectCast(campoLineas, IEnumerable(Of String)).GetEnumerator()
        End Function

        Private Function GetEnumeratorSinTipo() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumeratorOfString()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            campoLineas = Nothing
        End Sub

    End Class

End Namespace
