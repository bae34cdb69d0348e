Namespace Util.Enumerable

    ''' <summary>
    ''' Las carpetas de una ruta, de la raíz hacia dentro; la unidad la da GetPathRoot.
    ''' "C:\Datos\Fotos\" da "Datos" y "Fotos".
    ''' </summary>
    Public Class RutaToCarpetasEnumerable
        Implements Collections.IEnumerable

        Private ReadOnly campoRaiz As String
        Private ReadOnly campoCarpetas As String()

        Public Sub New(paramRuta As String)
            campoRaiz = System.IO.Path.GetPathRoot(paramRuta)
            campoCarpetas = paramRuta.Substring(campoRaiz.Length).Split({System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
        End Sub

        ''' <summary>
        ''' La raíz de la ruta, por ejemplo "C:\"
        ''' </summary>
        Public Function GetPathRoot() As String
            Return campoRaiz
        End Function

        Public Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return campoCarpetas.GetEnumerator()
        End Function

    End Class

End Namespace
