Namespace LayerModelo.VbNet

    ''' <summary>
    ''' One word of a Visual Basic line together with its kind. The kind decides both its color and
    ''' whether a space is added after it when written.
    ''' </summary>
    Friend Class UnaPalabraInfoVb
        Implements IDisposable

        Private Const Un_ESPACIO As Char = " "c

        Property Palabra As String

        Property TipoPalabrasEnum As TipoPalabrasE

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            'LLenar con datos como una cadena para
            'poder colorear con mas facilidad
            'una palabra encontrada en una linea vb.net
            TipoPalabrasEnum = TipoPalabrasE.None
            Palabra = String.Empty
            TipoPalabrasEnum = TipoPalabrasE.None
        End Sub

        ''' <summary>
        ''' Spaces, brackets, dots, commas, angle brackets and entities come back bare. Every other
        ''' kind gets one trailing space, so "Dim" becomes "Dim ". WriteColoreado later removes the
        ''' space that this leaves before punctuation.
        ''' </summary>
        Public Function WriteUnaPalabra() As String
            Dim salida As String = String.Empty
            Select Case TipoPalabrasEnum
                Case TipoPalabrasE.UnEspacio
                    salida = Palabra
                Case TipoPalabrasE.ParentesisApertura
                    salida = Palabra
                Case TipoPalabrasE.ParentesisCierre
                    salida = Palabra
                Case TipoPalabrasE.XamlAngulitos
                    salida = Palabra
                Case TipoPalabrasE.UnPunto
                    salida = Palabra
                Case TipoPalabrasE.UnaComa
                    salida = Palabra
                Case TipoPalabrasE.UnaEntidad
                    salida = Palabra
                Case Else
                    salida = String.Format("{0}{1}", Palabra, Un_ESPACIO)
            End Select
            Return salida
        End Function

#Region "Dispose del patron de diseño IDisposable"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Private campoDisposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' The flag is set before anything is released, so a second Dispose call falls
                    ' through the outer If and does nothing.
                    campoDisposedValue = True

                    ' Libero recursos no administrados explícitamente
                    LiberarRecursosNoAdministrados()

                    ' Libero recursos administrados al llamar explícitamente
                    ' Libero memoria de los recursos administrados

                    Palabra = Nothing
                    TipoPalabrasEnum = TipoPalabrasE.None
                Else
                    ' Finalizer path: only unmanaged resources are released, because managed
                    ' fields may already be collected.
                    LiberarRecursosNoAdministrados()
                End If
            End If
        End Sub

        Private Sub LiberarRecursosNoAdministrados()

        End Sub


        ''' <summary>
        ''' Llamar a dispose. Se pule
        ''' </summary>
        ''' <remarks>https://docs.microsoft.com/en-us/dotnet/visual-basic/programming-guide/language-features/objects-and-classes/how-to-implement-a-dispose-method</remarks>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código. Coloque el código de limpieza en Dispose (bool supervisando) arriba.
            Dispose(paramQuienMeLLama:=True)
            ' No use GC.SuppressFinalize (Esto) si pasa una clase derivada que
            ' puede aparecer a un destructor a Dispose (Bloolean)
            GC.SuppressFinalize(Me)
        End Sub


#End Region


    End Class

End Namespace
