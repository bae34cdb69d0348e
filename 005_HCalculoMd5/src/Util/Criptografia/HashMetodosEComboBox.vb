' A WPF ComboBox that lists every name of the HashMetodosE enumeration as a plain string item and
' lets callers read or change the selection either as an enumeration value or as text. The
' constructor fills the list once, selects the first entry and disables typing, so the items
' always match the enumeration names exactly. The enumeration property parses the selected string
' back into HashMetodosE, while the text property and the ZFindString/ZFindStringExact searches
' compare items case-insensitively by lowering both sides.
Imports System.Windows.Controls

Namespace Util.Criptografia
Public Class HashMetodosEComboBox
    Inherits ComboBox

#Region "Eventos CLR"
    ''' <summary>
    ''' Creando los modelos de datos
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InicializarElComponente()
    End Sub
#End Region

#Region "Metodos privados"
#Region "Métodos de inicialización privados"
    ''' <summary>
    ''' Items are cleared first so the list holds only the enumeration names, each added once.
    ''' </summary>
    Private Sub InicializarElComponente()
        'Creado el elemento visual'
        Me.Items.Clear()

        Dim mihash As HashMetodosE
        Dim myListaComboHash() As String
        ' GetNames returns the names ordered by their underlying values, so item index 0 is the
        ' name with the lowest value.
        myListaComboHash = System.Enum.GetNames(mihash.GetType())

        Dim stringValorActual As String
        For Each stringValorActual In myListaComboHash
            'Crear elemento
            Me.AddText(stringValorActual)
        Next

        ' Starting on index 0 means the getters return a name and not Nothing straight after
        ' construction.
        Me.SelectedIndex = 0

        'Controla si está o no activado el modo escritura
        Me.IsEditable = False
    End Sub

#End Region
#End Region

#Region "Propiedades publicas del comboBox"

    ''' <summary>
    ''' Both directions work on the name string, which Enum.Parse turns back into the value because
    ''' every item came from GetNames.
    ''' </summary>
    Public Property ZValorToCampoEnumerado() As HashMetodosE
        Set(ByVal paramValor As HashMetodosE)
            Me.SelectedItem = paramValor.ToString
        End Set
        Get
            Dim currentSelectedItem As String
            Dim myEnumerado As HashMetodosE
            currentSelectedItem = Me.SelectedItem
            If currentSelectedItem Is Nothing Then
                ' With no selection (for example after the text setter sets index -1), None is
                ' returned instead of parsing a null string.
                Return HashMetodosE.None
            Else
                myEnumerado = CType(System.Enum.Parse(myEnumerado.GetType(), currentSelectedItem), HashMetodosE)
                Return myEnumerado
            End If
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el valor que tiene en la propiedad selectvalue de la clase unos de las listas
    ''' y cambia el valor de la misma con la cadena que se le mete en el valor del property
    ''' </summary>
    Public Property ZValorToCadenaSelectedValue() As String
        Set(ByVal paramValor As String)
            'Que cambie solo si son distintos'
            If Not String.IsNullOrWhiteSpace(paramValor) Then
                ' Null or blank text is ignored, and nothing changes when the current value
                ' already equals the text ignoring case.
                If Me.SelectedValue Is Nothing OrElse Not String.Equals(Me.SelectedValue.ToString.ToLower(), paramValor.ToLower()) Then
                    Dim currentIndex As Integer
                    Dim currentItemContainerGenerator As String
                    Dim encontrado As Boolean = False

                    ' After Exit For, currentIndex still holds the matching position, which is
                    ' what the found branch selects.
                    For currentIndex = 0 To Me.Items.Count - 1
                        currentItemContainerGenerator = CType(Me.Items(currentIndex), String)
                        If String.Equals(currentItemContainerGenerator.ToLower(), paramValor.ToLower()) Then
                            encontrado = True
                            Exit For
                        End If
                    Next
                    If encontrado Then
                        ' Example: with text "ABC" and item "abc" at index 2, the loop stops with
                        ' currentIndex 2 and that item becomes selected.
                        Me.SelectedIndex = currentIndex
                    Else
                        ' Unknown text clears the selection rather than keeping the old one.
                        Me.SelectedIndex = -1
                    End If
                End If
            End If
        End Set
        Get
            Return CType(Me.SelectedValue, String)
        End Get
    End Property

    Public Function ZFindString(ByVal paramTextoBuscado As String) As Integer
        'Llamada al otro metodo con valor por defecto'
        Return Me.ZFindString(paramTextoBuscado, 0)
    End Function

    ''' <summary>
    ''' Returns the index of the first item, from paramStartIndex on, whose lowered text contains
    ''' the lowered search text, or -1.
    ''' </summary>
    Public Function ZFindString(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer

        Dim indiceEncotrado As Integer = 0
        Dim indiceBuscado As Integer
        Dim elemento As String
        Dim encontrado As Boolean = False


        If paramStartIndex < 0 Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        End If

        ' Valid starts are 0 to Items.Count - 1, so with an empty list every call throws here.
        If paramStartIndex >= Me.Items.Count Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")
        End If

        If String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            ' Blank search text yields 0, the first index, not -1.
            Return 0
        End If

        paramTextoBuscado = paramTextoBuscado.ToLower

        For indiceBuscado = paramStartIndex To Me.Items.Count - 1
            elemento = Me.Items(indiceBuscado).ToString().ToLower
            Dim indiceContenido As Integer
            indiceContenido = elemento.IndexOf(paramTextoBuscado)
            ' A partial match is enough: searching "b" in item "xbz" gives position 1, so that
            ' item's index is returned.
            If indiceContenido <> -1 Then
                encontrado = True
                indiceEncotrado = indiceBuscado
                Exit For
            End If

        Next

        If encontrado = False Then
            indiceEncotrado = -1
        End If

        Return indiceEncotrado

    End Function
    Public Function ZFindStringExact(ByVal paramTextoBuscado As String) As Integer
        Return Me.ZFindStringExact(paramTextoBuscado, 0)
    End Function

    ''' <summary>
    ''' Same bounds and blank-text rules as ZFindString, but an item matches only when its whole
    ''' lowered text equals the lowered search text.
    ''' </summary>
    Public Function ZFindStringExact(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer

        Dim indiceEncotrado As Integer = 0
        Dim indiceBuscado As Integer
        Dim elemento As String
        Dim encontrado As Boolean = False


        If paramStartIndex < 0 Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es menor que -1")
        End If

        If paramStartIndex >= Me.Items.Count Then
            Throw New ArgumentOutOfRangeException("paramStartIndex", "paramStartIndex es igual o mayor que el numero de elementos de la colección")
        End If

        If String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            Return 0
        End If

        If Not String.IsNullOrWhiteSpace(paramTextoBuscado) Then
            paramTextoBuscado = paramTextoBuscado.ToLower

            For indiceBuscado = paramStartIndex To Me.Items.Count - 1
                elemento = Me.Items(indiceBuscado).ToString().ToLower
                If String.Equals(elemento, paramTextoBuscado) Then
                    encontrado = True
                    indiceEncotrado = indiceBuscado
                    Exit For
                End If
            Next

            If encontrado = False Then
                indiceEncotrado = -1
            End If
        End If

        Return indiceEncotrado

    End Function
#End Region

End Class
End Namespace
