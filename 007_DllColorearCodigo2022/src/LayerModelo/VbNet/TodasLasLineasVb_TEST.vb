' Fixed Visual Basic samples are run through the colouring commands and their span-tagged result
' is returned. Two single lines go through UnaLineaVb_Cqs, and the multi-line TextoLargo sample
' goes through TodasLasLineasVb_Cqs.
Namespace LayerModelo.VbNet


    Public Class TodasLasLineasVb_TEST

        Public Function PruebaSeparadores() As String

            Dim cadena As String = "   Public Overloads Sub SaveFile(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo) Implements ISaveFileTextos2020.SaveFile"

            ' This pauses in an attached debugger. The sample is returned coloured.
            If Diagnostics.Debugger.IsAttached Then Diagnostics.Debugger.Break()

            Dim linea As New UnaLineaVb_Cqs(cadena)
            linea.ExecuteOperacion()
            Return linea.TextoColoreado

        End Function

        Public Function PruebaComillas() As String

            ' The text has no braces, so String.Format returns it unchanged.
            Dim cadena As String = String.Format("Dim subs As String() = s.Split(separators, StringSplitOptions.RemoveEmptyEntries)")

            Dim linea As New UnaLineaVb_Cqs(cadena)
            linea.ExecuteOperacion()
            Return linea.TextoColoreado

        End Function

        Public Function PruebaTextoLargo() As String

            ' TodasLasLineasVb_Cqs colours each line of the sample separately and joins the
            ' results with line breaks.
            Dim resultado As New TodasLasLineasVb_Cqs(TextoParaPruebas.TextoLargo)
            resultado.ExecuteOperacion()

            Return resultado.TextoColoreado

        End Function


    End Class

End Namespace
