''' <summary>
''' Declares the application class without adding any members or behaviour of its own.
''' </summary>
Class Application

End Class
