Namespace Util.Log

    ''' <summary>
    ''' Una entrada del log: tipo (INFO, WARNING, ERROR...), localización (Clase | Método) y texto.
    ''' </summary>
    Public Class LineaLog2020

        Public ReadOnly Property EntryType As MyEventLogEntryType
        Public ReadOnly Property Localizacion As String
        Public ReadOnly Property Texto As String
        Public ReadOnly Property Fecha As DateTime = DateTime.Now

        Public Sub New(paramEntryType As MyEventLogEntryType, paramTextoDelEvento As String)
            Me.New(paramEntryType, String.Empty, paramTextoDelEvento)
        End Sub

        Public Sub New(paramEntryType As MyEventLogEntryType, paramLocalizacionDelEvento As String, paramTextoDelEvento As String)
            Me.EntryType = paramEntryType
            Me.Localizacion = paramLocalizacionDelEvento
            Me.Texto = paramTextoDelEvento
        End Sub

        ''' <summary>
        ''' Una línea vacía, la etiqueta del tipo con la localización tras dos tabuladores y debajo
        ''' el texto. En DEBUG se añaden antes del texto la fecha local y la UTC (formato 'F').
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim etiqueta As String
            Select Case Me.EntryType
                Case MyEventLogEntryType.Information : etiqueta = "INFO"
                Case Else : etiqueta = Me.EntryType.ToString.ToUpperInvariant
            End Select
            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine("{0}{1}{1}{2}", etiqueta, ControlChars.Tab, Me.Localizacion)
#If DEBUG Then
                sw.WriteLine(Me.Fecha.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                sw.WriteLine(Me.Fecha.ToUniversalTime.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
#End If
                sw.Write(Me.Texto)
                Return sw.ToString
            End Using
        End Function

    End Class

End Namespace
