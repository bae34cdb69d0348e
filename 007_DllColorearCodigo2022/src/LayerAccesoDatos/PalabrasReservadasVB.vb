' Holds three lists of Visual Basic tokens (reserved words, control-flow words and operators) and
' answers whether a given piece of text belongs to each. The constructor fills all three lists
' once, so the lookup functions can be used right after creation. Each lookup upper-cases both
' sides and scans its list until the first match. The reserved-word list also contains every
' control word and every operator, so a caller that needs to tell these kinds apart must ask the
' narrower questions first. Dispose empties and releases the lists, after which the lookups can no
' longer be used.
Namespace LayerAccesoDatos
Friend Class PalabrasReservadasVB
    Implements IDisposable

    ''' <summary>
    ''' Broadest list: keywords, contextual words such as Aggregate or Yield, preprocessor
    ''' directives with their leading #, and the assignment and arithmetic operators. Entries keep
    ''' their mixed case because comparison ignores case.
    ''' </summary>
    Private listaPalabrasReservadasVB As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Control-flow words only; every entry here also appears in the reserved-word list.
    ''' </summary>
    Private listaInstruccionDeControl As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Operator symbols only; the same nineteen symbols are also added to the reserved-word list.
    ''' </summary>
    Private ListaOperadores As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Fills the reserved-word list. The order of entries does not matter, because lookups scan the
    ''' list until any match. It is private and called only from the constructor, so each instance
    ''' loads the entries once.
    ''' </summary>
    Private Sub CargaColeccionPalabrasReservadas()
        listaPalabrasReservadasVB.Add("AddHandler")
        listaPalabrasReservadasVB.Add("AddressOf")
        listaPalabrasReservadasVB.Add("Alias")
        listaPalabrasReservadasVB.Add("And")
        listaPalabrasReservadasVB.Add("AndAlso")
        listaPalabrasReservadasVB.Add("As")

        listaPalabrasReservadasVB.Add("Boolean")
        listaPalabrasReservadasVB.Add("ByRef")
        listaPalabrasReservadasVB.Add("Byte")
        listaPalabrasReservadasVB.Add("ByVal")

        listaPalabrasReservadasVB.Add("Call")
        listaPalabrasReservadasVB.Add("Case")
        listaPalabrasReservadasVB.Add("Catch")
        listaPalabrasReservadasVB.Add("CBool")
        listaPalabrasReservadasVB.Add("CByte")
        listaPalabrasReservadasVB.Add("CChar")
        listaPalabrasReservadasVB.Add("CDate")
        listaPalabrasReservadasVB.Add("CDbl")
        listaPalabrasReservadasVB.Add("CDec")
        listaPalabrasReservadasVB.Add("Char")
        listaPalabrasReservadasVB.Add("CInt")
        listaPalabrasReservadasVB.Add("Class")
        listaPalabrasReservadasVB.Add("CLng")
        listaPalabrasReservadasVB.Add("CObj")
        listaPalabrasReservadasVB.Add("Const")
        listaPalabrasReservadasVB.Add("Continue")
        listaPalabrasReservadasVB.Add("CSByte")
        listaPalabrasReservadasVB.Add("CShort")
        listaPalabrasReservadasVB.Add("CSng")
        listaPalabrasReservadasVB.Add("CStr")
        listaPalabrasReservadasVB.Add("CType")
        listaPalabrasReservadasVB.Add("CUInt")
        listaPalabrasReservadasVB.Add("CULng")
        listaPalabrasReservadasVB.Add("CUShort")

        listaPalabrasReservadasVB.Add("Date")
        listaPalabrasReservadasVB.Add("Decimal")
        listaPalabrasReservadasVB.Add("Declare")
        listaPalabrasReservadasVB.Add("Default")
        listaPalabrasReservadasVB.Add("Delegate")
        listaPalabrasReservadasVB.Add("Dim")
        listaPalabrasReservadasVB.Add("DirectCast")
        listaPalabrasReservadasVB.Add("Do")
        listaPalabrasReservadasVB.Add("Double")

        listaPalabrasReservadasVB.Add("Each")
        listaPalabrasReservadasVB.Add("Else")
        listaPalabrasReservadasVB.Add("ElseIf")
        listaPalabrasReservadasVB.Add("End")
        listaPalabrasReservadasVB.Add("EndIf")
        listaPalabrasReservadasVB.Add("Enum")
        listaPalabrasReservadasVB.Add("Erase")
        listaPalabrasReservadasVB.Add("Error")
        listaPalabrasReservadasVB.Add("Event")
        listaPalabrasReservadasVB.Add("Exit")

        listaPalabrasReservadasVB.Add("False")
        listaPalabrasReservadasVB.Add("Finally")
        listaPalabrasReservadasVB.Add("For")
        listaPalabrasReservadasVB.Add("Friend")
        listaPalabrasReservadasVB.Add("Function")

        listaPalabrasReservadasVB.Add("Get")
        listaPalabrasReservadasVB.Add("GetType")
        listaPalabrasReservadasVB.Add("GetXMLNamespace")
        listaPalabrasReservadasVB.Add("Global")
        listaPalabrasReservadasVB.Add("GoSub")
        listaPalabrasReservadasVB.Add("GoTo")
        listaPalabrasReservadasVB.Add("Handles")
        listaPalabrasReservadasVB.Add("If")
        listaPalabrasReservadasVB.Add("Implements")
        listaPalabrasReservadasVB.Add("Imports")
        listaPalabrasReservadasVB.Add("In")
        listaPalabrasReservadasVB.Add("Inherits")
        listaPalabrasReservadasVB.Add("Integer")
        listaPalabrasReservadasVB.Add("Interface")
        listaPalabrasReservadasVB.Add("Is")
        listaPalabrasReservadasVB.Add("IsNot")

        listaPalabrasReservadasVB.Add("Let")
        listaPalabrasReservadasVB.Add("Lib")
        listaPalabrasReservadasVB.Add("Like")
        listaPalabrasReservadasVB.Add("Long")
        listaPalabrasReservadasVB.Add("Loop")

        listaPalabrasReservadasVB.Add("Me")

        listaPalabrasReservadasVB.Add("Mod")
        listaPalabrasReservadasVB.Add("Module")
        listaPalabrasReservadasVB.Add("MustInherit")
        listaPalabrasReservadasVB.Add("MustOverride")
        listaPalabrasReservadasVB.Add("MyBase")
        listaPalabrasReservadasVB.Add("MyClass")

        listaPalabrasReservadasVB.Add("NameOf")
        listaPalabrasReservadasVB.Add("Namespace")
        listaPalabrasReservadasVB.Add("Narrowing")
        listaPalabrasReservadasVB.Add("New")
        listaPalabrasReservadasVB.Add("Next")

        listaPalabrasReservadasVB.Add("Not")
        listaPalabrasReservadasVB.Add("Nothing")
        listaPalabrasReservadasVB.Add("NotInheritable")
        listaPalabrasReservadasVB.Add("NotOverridable")

        listaPalabrasReservadasVB.Add("Object")
        listaPalabrasReservadasVB.Add("Of")
        listaPalabrasReservadasVB.Add("On")
        listaPalabrasReservadasVB.Add("Operator")
        listaPalabrasReservadasVB.Add("Option")
        listaPalabrasReservadasVB.Add("Optional")
        listaPalabrasReservadasVB.Add("Or")
        listaPalabrasReservadasVB.Add("OrElse")
        listaPalabrasReservadasVB.Add("Out")
        listaPalabrasReservadasVB.Add("Overloads")
        listaPalabrasReservadasVB.Add("Overridable")
        listaPalabrasReservadasVB.Add("Overrides")

        listaPalabrasReservadasVB.Add("ParamArray")
        listaPalabrasReservadasVB.Add("Partial")
        listaPalabrasReservadasVB.Add("Private")
        listaPalabrasReservadasVB.Add("Property")
        listaPalabrasReservadasVB.Add("Protected")
        listaPalabrasReservadasVB.Add("Public")

        listaPalabrasReservadasVB.Add("RaiseEvent")
        listaPalabrasReservadasVB.Add("ReadOnly")
        listaPalabrasReservadasVB.Add("ReDim")
        listaPalabrasReservadasVB.Add("REM")
        listaPalabrasReservadasVB.Add("RemoveHandler")
        listaPalabrasReservadasVB.Add("Resume")
        listaPalabrasReservadasVB.Add("Return")

        listaPalabrasReservadasVB.Add("SByte")
        listaPalabrasReservadasVB.Add("Select")
        listaPalabrasReservadasVB.Add("Set")
        listaPalabrasReservadasVB.Add("Shadows")
        listaPalabrasReservadasVB.Add("Shared")
        listaPalabrasReservadasVB.Add("Short")
        listaPalabrasReservadasVB.Add("Single")
        listaPalabrasReservadasVB.Add("Split")
        listaPalabrasReservadasVB.Add("Static")
        listaPalabrasReservadasVB.Add("Step")
        listaPalabrasReservadasVB.Add("Stop")
        listaPalabrasReservadasVB.Add("String")
        listaPalabrasReservadasVB.Add("Structure")
        listaPalabrasReservadasVB.Add("Sub")
        listaPalabrasReservadasVB.Add("SyncLock")

        listaPalabrasReservadasVB.Add("Then")
        listaPalabrasReservadasVB.Add("Throw")
        listaPalabrasReservadasVB.Add("To")
        listaPalabrasReservadasVB.Add("True")
        listaPalabrasReservadasVB.Add("Try")
        listaPalabrasReservadasVB.Add("TryCast")
        listaPalabrasReservadasVB.Add("TypeOf")

        listaPalabrasReservadasVB.Add("UInteger")
        listaPalabrasReservadasVB.Add("ULong")
        listaPalabrasReservadasVB.Add("UShort")
        listaPalabrasReservadasVB.Add("Using")

        listaPalabrasReservadasVB.Add("Variant")

        listaPalabrasReservadasVB.Add("Wend")
        listaPalabrasReservadasVB.Add("When")
        listaPalabrasReservadasVB.Add("While")
        listaPalabrasReservadasVB.Add("Widening")
        listaPalabrasReservadasVB.Add("With")
        listaPalabrasReservadasVB.Add("WithEvents")
        listaPalabrasReservadasVB.Add("WriteOnly")

        listaPalabrasReservadasVB.Add("Xor")

        ' Directives are stored with the # attached, so only a token that keeps it, such as "#If",
        ' matches here; a bare "If" is found through its plain entry.
        listaPalabrasReservadasVB.Add("#Const")
        listaPalabrasReservadasVB.Add("#Else")
        listaPalabrasReservadasVB.Add("#ElseIf")
        listaPalabrasReservadasVB.Add("#End")
        listaPalabrasReservadasVB.Add("#If")

        ' Operators are listed here as well, so EsUnaPalabraClaveVb("+=") returns True even though
        ' EsUnOperador is the narrower test for symbols.
        listaPalabrasReservadasVB.Add("=")
        listaPalabrasReservadasVB.Add("&")
        listaPalabrasReservadasVB.Add("&=")
        listaPalabrasReservadasVB.Add("*")
        listaPalabrasReservadasVB.Add("*=")
        listaPalabrasReservadasVB.Add("/")
        listaPalabrasReservadasVB.Add("/=")
        listaPalabrasReservadasVB.Add("\")
        listaPalabrasReservadasVB.Add("\=")
        listaPalabrasReservadasVB.Add("^")
        listaPalabrasReservadasVB.Add("^=")
        listaPalabrasReservadasVB.Add("+")
        listaPalabrasReservadasVB.Add("+=")
        listaPalabrasReservadasVB.Add("-")
        listaPalabrasReservadasVB.Add("-=")
        listaPalabrasReservadasVB.Add(">>")
        listaPalabrasReservadasVB.Add(">>=")
        listaPalabrasReservadasVB.Add("<<")
        listaPalabrasReservadasVB.Add("<<=")
        ' Contextual words from here down are treated the same as reserved words, so an identifier
        ' named Key or Text is also reported as a keyword.
        listaPalabrasReservadasVB.Add("Aggregate")

        listaPalabrasReservadasVB.Add("Ansi")
        listaPalabrasReservadasVB.Add("Assembly")
        listaPalabrasReservadasVB.Add("Async")
        listaPalabrasReservadasVB.Add("Auto")
        listaPalabrasReservadasVB.Add("Await")


        listaPalabrasReservadasVB.Add("Binary")

        listaPalabrasReservadasVB.Add("Compare")
        listaPalabrasReservadasVB.Add("Custom")

        listaPalabrasReservadasVB.Add("Equals")
        listaPalabrasReservadasVB.Add("Explicit")
        listaPalabrasReservadasVB.Add("From")

        listaPalabrasReservadasVB.Add("Group")
        listaPalabrasReservadasVB.Add("By")

        listaPalabrasReservadasVB.Add("Join")
        listaPalabrasReservadasVB.Add("Into")

        listaPalabrasReservadasVB.Add("IsFalse")
        listaPalabrasReservadasVB.Add("IsTrue")
        listaPalabrasReservadasVB.Add("Iterator")

        ' Join is already in the list above; a repeated entry does not change any result because
        ' the lookup only asks whether some entry matches.
        listaPalabrasReservadasVB.Add("Join")

        listaPalabrasReservadasVB.Add("Key")

        listaPalabrasReservadasVB.Add("Mid")

        listaPalabrasReservadasVB.Add("Off")
        listaPalabrasReservadasVB.Add("Order")

        listaPalabrasReservadasVB.Add("Preserve")

        listaPalabrasReservadasVB.Add("Skip")
        listaPalabrasReservadasVB.Add("Strict")

        listaPalabrasReservadasVB.Add("Take")
        listaPalabrasReservadasVB.Add("Text")

        listaPalabrasReservadasVB.Add("Unicode")
        listaPalabrasReservadasVB.Add("Until")

        listaPalabrasReservadasVB.Add("Where")

        listaPalabrasReservadasVB.Add("Yield")

        listaPalabrasReservadasVB.Add("#ExternalSource")
        listaPalabrasReservadasVB.Add("#Region")


    End Sub

    ''' <summary>
    ''' Fills the control-flow list; If is added twice, which has no effect on lookups for the same
    ''' reason as the repeated Join.
    ''' </summary>
    Private Sub CargaColeccionListaInstruccionDeControl()
        listaInstruccionDeControl.Add("AndAlso")
        listaInstruccionDeControl.Add("Catch")
        listaInstruccionDeControl.Add("Continue")
        listaInstruccionDeControl.Add("Do")
        listaInstruccionDeControl.Add("Each")
        listaInstruccionDeControl.Add("Else")
        listaInstruccionDeControl.Add("ElseIf")
        listaInstruccionDeControl.Add("End")
        listaInstruccionDeControl.Add("If")
        listaInstruccionDeControl.Add("Exit")
        listaInstruccionDeControl.Add("Finally")
        listaInstruccionDeControl.Add("For")
        listaInstruccionDeControl.Add("GoTo")
        listaInstruccionDeControl.Add("If")
        listaInstruccionDeControl.Add("In")
        listaInstruccionDeControl.Add("Loop")
        listaInstruccionDeControl.Add("Next")
        listaInstruccionDeControl.Add("OrElse")
        listaInstruccionDeControl.Add("Return")
        listaInstruccionDeControl.Add("Then")
        listaInstruccionDeControl.Add("Try")
        listaInstruccionDeControl.Add("TryCast")
        listaInstruccionDeControl.Add("Wend")
        listaInstruccionDeControl.Add("When")
        listaInstruccionDeControl.Add("While")
        listaInstruccionDeControl.Add("Until")
        listaInstruccionDeControl.Add("Where")
    End Sub

    ''' <summary>
    ''' Both the plain operators and their compound-assignment forms are listed because a token is
    ''' matched whole: "+=" does not match the "+" entry.
    ''' </summary>
    Private Sub CargaColeccionListaOperadores()
        ListaOperadores.Add("&")
        ListaOperadores.Add("=")
        ListaOperadores.Add("&=")
        ListaOperadores.Add("*")
        ListaOperadores.Add("*=")
        ListaOperadores.Add("/")
        ListaOperadores.Add("/=")
        ListaOperadores.Add("\")
        ListaOperadores.Add("\=")
        ListaOperadores.Add("^")
        ListaOperadores.Add("^=")
        ListaOperadores.Add("+")
        ListaOperadores.Add("+=")
        ListaOperadores.Add("-")
        ListaOperadores.Add("-=")
        ListaOperadores.Add(">>")
        ListaOperadores.Add(">>=")
        ListaOperadores.Add("<<")
        ListaOperadores.Add("<<=")
    End Sub

    ''' <summary>
    ''' Loads all three lists up front. The order of the three calls does not matter, since each
    ''' touches a separate list.
    ''' </summary>
    Public Sub New()
        CargaColeccionPalabrasReservadas()
        CargaColeccionListaOperadores()
        CargaColeccionListaInstruccionDeControl()
    End Sub

    ''' <summary>
    ''' Shared factory equivalent to New, returning an instance whose lists are already loaded.
    ''' </summary>
    Public Shared Function CreateNew() As PalabrasReservadasVB
        Return New PalabrasReservadasVB
    End Function

    ''' <summary>
    ''' Compares the upper-cased input against each entry upper-cased, so the match ignores case but
    ''' must cover the whole string: "dim" returns True, while "Dims" or " Dim" with a leading space
    ''' return False. paramTexto must not be Nothing and the instance must not be disposed,
    ''' otherwise ToUpper or the For Each on a Nothing list throws NullReferenceException.
    ''' </summary>
    Protected Friend Function EsUnaPalabraClaveVb(ByVal paramTexto As String) As Boolean
        'recibe una palabra
        'se controla si dicha palabra es una palabra clave de Vb 

        Dim textoDeControl As String = paramTexto.ToUpper()
        Dim retorno As Boolean = False

        For Each item As String In listaPalabrasReservadasVB
            ' Each entry is upper-cased again on every comparison, with the same current-culture
            ' rules as the input, so both sides are converted alike; the cost grows with the
            ' number of entries scanned before a match.
            If String.Equals(item.ToUpper, textoDeControl) Then
                retorno = True
                Exit For
            End If
        Next
        ' False when the scan ends without a match, including for an empty string, since no entry
        ' is empty.
        Return retorno
    End Function


    ''' <summary>
    ''' Same whole-string, case-insensitive scan as EsUnaPalabraClaveVb, limited to control-flow
    ''' words: "then" returns True, while "Dim" returns False although it is a reserved word.
    ''' </summary>
    Protected Friend Function EsUnaInstruccionDeControl(ByVal paramTexto As String) As Boolean
        'recibe una palabra
        'se controla si dicha palabra es una instruccion de control de Vb 

        Dim textoDeControl As String = paramTexto.ToUpper()
        Dim retorno As Boolean = False

        For Each item As String In listaInstruccionDeControl
            If String.Equals(item.ToUpper, textoDeControl) Then
                retorno = True
                Exit For
            End If
        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Same scan over operator symbols. Upper-casing leaves these symbols unchanged, so the
    ''' comparison is effectively exact: "&lt;&lt;=" returns True, while "&lt;" returns False
    ''' because it is not in the list.
    ''' </summary>
    Protected Friend Function EsUnOperador(ByVal paramTexto As String) As Boolean
        'recibe una palabra
        'se controla si dicha palabra es una operador de Vb 


        Dim textoDeControl As String = paramTexto.ToUpper()
        Dim retorno As Boolean = False

        For Each item As String In ListaOperadores
            If String.Equals(item.ToUpper, textoDeControl) Then
                retorno = True
                Exit For
            End If
        Next
        Return retorno
    End Function


    ''' <summary>
    ''' Reports whether Dispose(True) has run. Once it is True the lists are Nothing, so the lookup
    ''' functions must not be called.
    ''' </summary>
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' paramQuienMeLLama True means managed cleanup; False reaches only the empty unmanaged branch
    ''' and does not set the flag, so such a call leaves the object usable.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Makes every call after the first successful managed dispose a no-op.
        If campoDisposedValue Then
            Return
        End If

        ' The flag is set before the lists are released, so IsDisposed already reads True by the
        ' time they become Nothing.
        If paramQuienMeLLama Then
            'libero Recursos Manages
            campoDisposedValue = True
            'Libero recursos administrado

            If Not IsNothing(listaPalabrasReservadasVB) Then
                listaPalabrasReservadasVB.Clear()
                listaPalabrasReservadasVB = Nothing
            End If

            If Not IsNothing(listaInstruccionDeControl) Then
                listaInstruccionDeControl.Clear()
                listaInstruccionDeControl = Nothing
            End If

            If Not IsNothing(ListaOperadores) Then
                ListaOperadores.Clear()
                ListaOperadores = Nothing
            End If

        Else
            'libero Recursos Unmanaged

        End If
    End Sub


    ''' <summary>
    ''' Public entry point: runs the managed cleanup, then tells the garbage collector that this
    ''' instance needs no finalization.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
