''' <summary>
''' Event data that carries a list position and any object, both of which a handler can reassign
''' through ZIndice and ZObjeto. ToString joins them with a space: index 3 with the string "abc"
''' gives "3 abc", and a Nothing object gives "3 ".
''' </summary>
Public Class Uc_Wpf_listboxEventArgs
    Inherits EventArgs

    Private m_Indice As Integer = 0

    Private m_objetoAModifiar As Object = Nothing

    Public Sub New(indice As Integer, unObjeto As Object)
        Me.m_Indice = indice
        m_objetoAModifiar = unObjeto
    End Sub

    Public Property ZIndice() As Integer
        Get
            Return m_Indice
        End Get
        Set(value As Integer)
            m_Indice = value
        End Set
    End Property

    Public Property ZObjeto() As Object
        Get
            Return Me.m_objetoAModifiar
        End Get
        Set(value As Object)
            Me.m_objetoAModifiar = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim elResultado As String = ""
        elResultado = m_Indice.ToString & " " & Convert.ToString(Me.m_objetoAModifiar)
        Return elResultado
    End Function

End Class
