Imports System.Windows
Imports System.Windows.Controls

Namespace Util.Criptografia
''' <summary>
''' Lists the names of HashFormatoSalidaE as plain strings. Each item is a name, so the enum value
''' is recovered by parsing the selected text.
''' </summary>
Public Class HashFormatoSalidaHashComboBox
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
    Private Sub InicializarElComponente()
        'Creado el elemento visual'

        'The Items property holds references to all of the elements that are contained in the combo box.
        'To be able to select elements from the list at run time, you must first add items to the Items collection.
        'The combo box draws blank elements if its Items collection contains no elements.
        Me.Items.Clear()

        'General
        'http://msdn.microsoft.com/en-us/library/system.enum.getnames(v=VS.110).aspx

        Dim mihash As HashFormatoSalidaE
        Dim myListaComboHash() As String
        ' GetNames returns the names sorted by their underlying values. The default variable is
        ' used only to get the enum type.
        myListaComboHash = System.Enum.GetNames(mihash.GetType())

        Dim stringValorActual As String
        For Each stringValorActual In myListaComboHash
            'Crear elemento
            Me.AddText(stringValorActual)
        Next

        ' Starts with the first name selected. The setters and searches below rely on the items
        ' being exactly these names.
        Me.SelectedIndex = 0

        'Controla si está o no activado el modo escritura
        Me.IsEditable = False
    End Sub

#End Region
#End Region

#Region "Propiedades publicas del comboBox"

    Public Property ZValorToCampoEnumerado() As HashFormatoSalidaE
        Set(ByVal paramValor As HashFormatoSalidaE)
            Me.SelectedItem = paramValor.ToString
        End Set
        Get
            Dim currentSelectedItem As String
            Dim myEnumerado As HashFormatoSalidaE
            currentSelectedItem = Me.SelectedItem
            If currentSelectedItem Is Nothing Then
                ' Returning Nothing from an enum-typed property gives the enum's zero value, so an
                ' empty selection reads as that value.
                Return Nothing
            Else
                ' Enum.Parse is case-sensitive here. This works because every item is an exact
                ' enum name.
                myEnumerado = CType(System.Enum.Parse(myEnumerado.GetType(), currentSelectedItem), HashFormatoSalidaE)
                Return myEnumerado
            End If
        End Get
    End Property

	''' <summary>
	''' Devuelve el valor que tiene en la propiedad selectvalue de la clase unos de las listas
	''' y cambia el valor de la misma con la cadena que se le mete en el valor del property
	''' </summary>
	''' <remarks></remarks>
	Public Property ZValorToCadenaSelectedValue() As String
		Set(ByVal paramValor As String)
			'Que cambie solo si son distintos'
			If Not String.IsNullOrWhiteSpace(paramValor) Then
				' Both sides are lowered, so "base64" matches the item "Base64". Nothing is
				' reselected when the current value already matches.
				If Me.SelectedValue Is Nothing OrElse Not String.Equals(Me.SelectedValue.ToString.ToLower(), paramValor.ToLower()) Then
					Dim currentIndex As Integer
					Dim currentItemContainerGenerator As String
					Dim encontrado As Boolean = False

					For currentIndex = 0 To Me.Items.Count - 1
						currentItemContainerGenerator = CType(Me.Items(currentIndex), String)
						If String.Equals(currentItemContainerGenerator.ToLower(), paramValor.ToLower()) Then
							encontrado = True
							Exit For
						End If
					Next
					If encontrado Then
						Me.SelectedValue = currentItemContainerGenerator
					Else
						' A name that is not in the list clears the selection instead of keeping
						' the previous one.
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
	''' Returns the index of the first item from paramStartIndex on whose name contains the text,
	''' ignoring case, or -1. With an empty list, any start index throws.
	''' </summary>
	Public Function ZFindString(ByVal paramTextoBuscado As String, ByVal paramStartIndex As Integer) As Integer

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
			' Blank or null text returns 0, the same result as a match on the first item.
			Return 0
		End If

		'Que cambie solo si son distintos'
		paramTextoBuscado = paramTextoBuscado.ToLower

		For indiceBuscado = paramStartIndex To Me.Items.Count - 1
			elemento = Me.Items(indiceBuscado).ToString().ToLower
			Dim indiceContenido As Integer
			indiceContenido = elemento.IndexOf(paramTextoBuscado)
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
	''' Same rules as ZFindString, but the whole lowered name must equal the lowered text.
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
			'Que cambie solo si son distintos'
			paramTextoBuscado = paramTextoBuscado.ToLower

			For indiceBuscado = paramStartIndex To Me.Items.Count - 1
				elemento = Me.Items(indiceBuscado).ToString().ToLower
				' An item matches only when the whole name is equal, not a part of it.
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
