Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

<Serializable> _
Public Class RenameItem
    Implements IDisposable, IEquatable(Of RenameItem)
    Implements IComparable, IComparable(Of RenameItem)
    Implements IComparer, IComparer(Of RenameItem)

    ''' <summary>
    ''' Fichero original
    ''' Este nombre de ser NO NULL
    ''' </summary>
    Public Property FicheroOriginalViejoNF As NombreDeFichero2020
    ''' <summary>
    ''' Nuevo nombre de fichero generado y NOVO
    ''' Este nombre tambien debe ser NO NULL 
    ''' </summary>
    Public Property FicheroGeneradoNuevoNF As NombreDeFichero2020
    ''' <summary>
    ''' Bandera que indica si el objeto trabaja correctamente
    ''' </summary>
    ''' <remarks>Si el valor es TRUE es un objeto sin errores, en caso contrario si que tiene errores</remarks>
    Public Property IsUnNombreValido As Boolean

    ''' <summary>
    ''' Constructor Protegido
    ''' -> No permite crear a traves del New
    ''' -> Seria un objeto INVALIDO
    ''' </summary>
    Protected Sub New()
        ' An item built only through this constructor stays invalid: both names are empty and
        ' IsUnNombreValido is False.
        Me.FicheroOriginalViejoNF = NombreDeFichero2020.CreateNew
        Me.FicheroGeneradoNuevoNF = NombreDeFichero2020.CreateNew
        Me.IsUnNombreValido = False
    End Sub

    Public Shared Function CreateNew() As RenameItem
        Dim resultado As New RenameItem()
        Return resultado
    End Function

    ''' <summary>
    ''' Constructor completo y capaz de crear un objeto
    ''' sin errores
    ''' </summary>
    ''' <param name="paramFicheroOriginalViejoFI">Nombre de Fichero del Fichero original</param>
    Public Sub New(paramFicheroOriginalViejoFI As FileInfo)
        'Lamada al constructor protegido
        Me.New()
        ' FicheroGeneradoNuevoNF stays empty and IsUnNombreValido stays False until
        ' GenerarElNombreDeFicheroNuevo runs.
        Me.FicheroOriginalViejoNF = New NombreDeFichero2020(paramFicheroOriginalViejoFI)

    End Sub

    ''' <summary>
    ''' Método que se encarga de usar el texto del elemento inicial y el texto del elemento final
    ''' para poner ambos datos en el elemento.
    ''' El resultado será un objeto con ambos nombres completos, el original y el nuevo
    ''' Y estará marcad como Válido o No
    ''' </summary>
    ''' <param name="paramTextoViejo">Texto viejo del nombre original, texto que se debe remplzar</param>
    ''' <param name="paramTextoNuevo">Texto Nuevo que se escribe en el nombre de fichero viejo</param>
    Public Sub GenerarElNombreDeFicheroNuevo(paramTextoViejo As String, paramTextoNuevo As String)

        ' Whitespace-only text is rejected as well as Nothing. paramTextoNuevo may be empty, which
        ' removes every occurrence, e.g. "foto_2020" with "_2020" -> "" gives "foto".
        If (String.IsNullOrWhiteSpace(paramTextoViejo)) Then
            Throw New ArgumentNullException(paramName:="paramTextoViejo", message:="ERROR - No existe el texto Viejo, no se puede reemplazar nada")
        End If

        'Reemplazamos el texto Viejo por el texto Nuevo
        Dim auxNombreSinExtension = Me.FicheroOriginalViejoNF.GetFileNameWithoutExtension.Replace(paramTextoViejo, paramTextoNuevo)
        'Generamos el Nuevo nombre con la misma ruta y la misma extension
        Me.FicheroGeneradoNuevoNF = New NombreDeFichero2020(Me.FicheroOriginalViejoNF.Ruta, auxNombreSinExtension, Me.FicheroOriginalViejoNF.Extension)

        'Miramos si los nombres son iguales, y usamos el Equals ya QUE 
        'ES EL QUE VALIDA EL NOMBRE SIN EXTENSION EN MAYUSCULAS
        'La comparacion del nombre con extension permite ver si el nuevo nombre existe
        If NombreDeFichero2020.Equals(Me.FicheroOriginalViejoNF, Me.FicheroGeneradoNuevoNF) Then
            'No se permite usar nombres iguales aunque cambie la TipoDeLetra
            Me.IsUnNombreValido = False
        Else
            Me.IsUnNombreValido = True
        End If

    End Sub
#Region "Operadores relacionales de igualdad"
    Public Overloads Shared Function Equals(item1 As RenameItem, item2 As RenameItem) As Boolean
        Dim resultado As Boolean = False

        ' Names are compared in upper case, so letter case is ignored. Both the original and the
        ' generated full names must match. Nothing is equal only to Nothing.
        If item1 Is Nothing OrElse item2 Is Nothing Then Return item1 Is item2
        If String.Equals(item1.FicheroOriginalViejoNF.FullName.ToUpper, item2.FicheroOriginalViejoNF.FullName.ToUpper) AndAlso String.Equals(item1.FicheroGeneradoNuevoNF.FullName.ToUpper, item2.FicheroGeneradoNuevoNF.FullName.ToUpper) Then
            resultado = True
        End If

        Return resultado

    End Function

    Public Overrides Function GetHashCode() As Integer
        'Dificil crear un hashcode que no de problemas de desbordamiento
        'Así que por si las moscas
        ' The Xor of two Integer hashes is itself an Integer, so it cannot overflow.
        Return Me.FicheroOriginalViejoNF.GetHashCode Xor Me.FicheroGeneradoNuevoNF.GetHashCode
    End Function
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim referencia As RenameItem
        Dim resultadoCompararTodo As Boolean

        ' The runtime types must match exactly, so a subclass instance never equals a RenameItem.
        If obj Is Nothing OrElse Not obj.GetType Is Me.GetType Then Return False

        'Pasamos de obj el valor a un RenameItem
        referencia = DirectCast(obj, RenameItem)
        resultadoCompararTodo = Equals(Me, referencia)
        'Evaluamos
        Return resultadoCompararTodo

    End Function
    Public Overloads Function Equals(other As RenameItem) As Boolean Implements IEquatable(Of RenameItem).Equals
        Return Equals(Me, other)
    End Function
    Public Shared Operator =(item1 As RenameItem, item2 As RenameItem) As Boolean

        Dim resultado As Boolean = Equals(item1, item2)

        Return resultado

    End Operator

    Public Shared Operator <>(item1 As RenameItem, item2 As RenameItem) As Boolean
        Return Not Equals(item1, item2)
    End Operator
#End Region
#Region "Operadores relacionales de comparacion"
    Public Shared Operator <(item1 As RenameItem, item2 As RenameItem) As Boolean
        Dim resultado As Boolean = False

        ' True when the original full name sorts lower, or when the original names match and the
        ' generated full name sorts lower, compared in upper case.
        If (item1.FicheroOriginalViejoNF.FullName.ToUpper < item2.FicheroOriginalViejoNF.FullName.ToUpper) OrElse (item1.FicheroOriginalViejoNF.FullName.ToUpper = item2.FicheroOriginalViejoNF.FullName.ToUpper AndAlso item1.FicheroGeneradoNuevoNF.FullName.ToUpper < item2.FicheroGeneradoNuevoNF.FullName.ToUpper) Then
            resultado = True
        End If

        Return resultado

    End Operator

    Public Shared Operator >(d1 As RenameItem, d2 As RenameItem) As Boolean
        ' Defined as the negation of <, so it is also true for equal items.
        Return Not d1 < d2
    End Operator

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim resultado As Integer
        Dim referencia As RenameItem

        ' Nothing is accepted and ranks below this item. An object of another type throws.
        If obj IsNot Nothing AndAlso Not obj.GetType Is Me.GetType Then
            Throw New ArgumentException("Los objetos a comparar no son del mismo tipo")
        End If

        'Pasamos de obj el valor a un RenameItem
        If obj Is Nothing Then Return 1

        referencia = DirectCast(obj, RenameItem)
        resultado = Me.CompareTo(referencia)

        Return resultado
    End Function

    Public Function CompareTo(other As RenameItem) As Integer Implements IComparable(Of RenameItem).CompareTo
        Dim codigoResultado As Integer = 0

        If other Is Nothing Then Return 1

        If Me > other Then
            codigoResultado = 1
        End If

        ' Checked after > because > is also true for equal items; this resets equal items to 0.
        If Me = other Then
            codigoResultado = 0
        End If

        ' Checked last, so a true < overrides both earlier results.
        If Me < other Then
            codigoResultado = -1
        End If

        Return codigoResultado

    End Function

    ''' <summary>
    ''' Nothing sorts after any item, and the same reference compares as 0 without casting.
    ''' </summary>
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

        'Control de los casos nulos
        If System.Object.ReferenceEquals(x, Nothing) AndAlso System.Object.ReferenceEquals(y, Nothing) Then
            Return 0
        ElseIf System.Object.ReferenceEquals(x, Nothing) Then
            Return 1
        ElseIf System.Object.ReferenceEquals(y, Nothing) Then
            Return -1
        ElseIf System.Object.ReferenceEquals(x, y) Then
            Return 0
        End If

        ' A failed cast is rethrown as ArgumentException, which is what IComparer callers expect
        ' for wrong types. The original error is kept as inner exception.
        Try

            Dim xx As RenameItem = DirectCast(x, RenameItem)
            Dim yy As RenameItem = DirectCast(y, RenameItem)

            Return Me.Compare(xx, yy)

        Catch ex As System.Exception

            Throw New ArgumentException(ex.Message, ex)

        End Try

    End Function

    Public Function Compare(x As RenameItem, y As RenameItem) As Integer Implements IComparer(Of RenameItem).Compare

        'Control de los casos nulos
        If x Is Nothing AndAlso y Is Nothing Then
            Return 0
        ElseIf x Is Nothing Then
            Return 1
        ElseIf y Is Nothing Then
            Return -1
        ElseIf System.Object.ReferenceEquals(x, y) Then
            Return 0
        Else
            Dim resultadoComparacion As Integer = x.CompareTo(y)
            Return resultadoComparacion
        End If

    End Function

    ''' <summary>
    ''' Orders with the class's own &lt;, = and &gt; operators, so both the original and the
    ''' generated names take part.
    ''' </summary>
    Friend Class OrdenarPorNombreViejo
        Implements IComparer
        Implements IComparer(Of RenameItem)
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare

            'Control de los casos nulos
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return 1
            ElseIf y Is Nothing Then
                Return -1
            End If

            Dim xx As RenameItem
            Dim yy As RenameItem
            If System.Object.ReferenceEquals(x, y) Then
                Return 0
            Else
                Try
                    xx = DirectCast(x, RenameItem)
                    yy = DirectCast(y, RenameItem)
                    Return Me.Compare(xx, yy)
                Catch ex As System.Exception
                    Throw New ArgumentException(ex.Message, ex)
                End Try
            End If

        End Function

        Public Function Compare(x As RenameItem, y As RenameItem) As Integer Implements IComparer(Of RenameItem).Compare

            'Control de los casos nulos
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return 1
            ElseIf y Is Nothing Then
                Return -1
            ElseIf System.Object.ReferenceEquals(x, y) Then
                Return 0
            Else
                Dim resultado As Integer = 0
                If (x < y) Then
                    resultado = -1
                End If
                ' The order of these checks matters: > is true whenever < is false, so it is
                ' only tested when the items are not equal.
                If (x = y) Then
                    resultado = 0
                ElseIf (x > y) Then
                    resultado = 1
                End If
                Return resultado
            End If

        End Function

    End Class

    ''' <summary>
    ''' Returns a new comparer on every call. CompararPorNombreViejoOF gives the generic view of the
    ''' same class.
    ''' </summary>
    Public Shared Function CompararPorNombreViejo() As IComparer
        Dim resultado As IComparer = New OrdenarPorNombreViejo()
        Return resultado
    End Function

    Public Shared Function CompararPorNombreViejoOF() As IComparer(Of RenameItem)
        Dim resultado As IComparer(Of RenameItem) = New OrdenarPorNombreViejo()
        Return resultado
    End Function

#End Region

#Region "Dispose Pattern"
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' The item holds no resources. Disposing only sets the flag, and later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True

            'Trabajo con recursos manejados
            If paramQuienMeLLama Then
            End If

        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' 2) Acabemos rápido

        'Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
