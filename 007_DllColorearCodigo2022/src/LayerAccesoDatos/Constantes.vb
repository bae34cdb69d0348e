' Shared character and string constants for scanning source text: a space, a double quote, single
' and XML-doc comment markers for Visual Basic and C-style code, a period, a comma, a line break
' and the null character.
Namespace LayerAccesoDatos
    Public NotInheritable Class Constantes
        ''' <summary>
        ''' The private constructor blocks instances, so members are reached through the class name.
        ''' </summary>
        Private Sub New()

        End Sub
        Public Shared ReadOnly Property UN_ESPACIO() As Char
            Get
                Return ChrW(32)
            End Get

        End Property
        Public Shared ReadOnly Property COMILLAS_DOBLES() As Char
            Get
                Return ChrW(34)
            End Get

        End Property
        Public Const UN_COMENTARIO_Vb As Char = "'"c
        Public Const UN_COMENTARIO_Vb_XML As String = "'''"
        ''' <summary>
        ''' A single slash, so spotting a full C-style comment takes two consecutive matches.
        ''' </summary>
        Public Const UN_COMENTARIO_C As Char = "/"c
        Public Const UN_COMENTARIO_C_XML As String = "///"
        Public Const UN_PUNTO As Char = ChrW(46)
        Public Const UNA_COMA As Char = ChrW(44)

        Public Shared Function CrLf() As String
            ' The two-character carriage return plus line feed pair, 13 then 10, as a String.
            Return ControlChars.CrLf

        End Function
        Public Shared Function NULL_CHAR() As Char
            Return ChrW(0)
        End Function
    End Class
End Namespace
