Class Application

    ''' <summary>
    ''' Escribe un texto de error en el log de la aplicación (My.Log)
    ''' </summary>
    Friend Sub WriteEntryError(ByVal paramTextoDelError As String)
        My.Log.WriteEntry(paramTextoDelError, TraceEventType.Error)
    End Sub

End Class
