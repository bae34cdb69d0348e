Imports System.ComponentModel

Namespace LayerModelo

    ''' <summary>
    '''     Patrón enfocado en los Tres empujones [COMMAND - QUERY - SEGREGATION]
    '''     -------------------------------------------------------------------
    '''     Usa comandos para operaciones que modifican datos,  ----> [COMMAND]
    '''     y consultas para operaciones que recuperan datos.   ----> [QUERY]
    '''     ==> Segregation.
    '''  
    '''         OnCanExecuteChanged(sender as object, e as EventArgs)
    ''' 
    '''         CanExecute() as Boolean
    ''' 
    '''         ExecuteOperacion()
    ''' </summary>
    Public MustInherit Class ClaseBaseCqs
        Implements IDisposable


#Region "01 CQS"
        ''' <summary>
        '''     Campo/Propiedad de entrada .
        '''     Es la cadena original (fichero.vb) que quiero colorear.
        ''' </summary>
        ''' <value>Mi código Vbnet en forma de texto puro y duro, </value>
        ''' <returns>sin formatear, directo de la cache de mi librería.</returns>
        Public Property TextoOriginal As String = String.Empty

        ''' <summary>
        '''     Campo/Propiedad de salida .
        '''     Es la cadena ya coloreada con etiquetas span
        ''' </summary>
        ''' <value>Mi código Vbnet ya formateado </value>
        ''' <returns>con etiquetas span para pintar</returns>
        Public ReadOnly Property TextoColoreado As String = String.Empty

        ''' <summary>
        '''     Permite a las clases hijas asignar la cadena ya coloreada
        ''' </summary>
        Protected WriteOnly Property SetTextoColoreado As String
            Set(value As String)
                ' TextoColoreado is ReadOnly, so derived classes can only set the output through
                ' this setter, which writes its backing field directly.
                Me._TextoColoreado = value
            End Set
        End Property
#End Region

#Region "02 CQS Comandos"

        ''' <summary>
        '''     CREATE -> Constructor por defecto
        ''' </summary>
        Protected Sub New()
            ' Both strings start empty rather than Nothing, so reading TextoColoreado before
            ' ExecuteOperacion gives an empty string.
            Me.TextoOriginal = String.Empty
            Me._TextoColoreado = String.Empty
        End Sub

        ''' <summary>
        '''     Constructor que recibe la cadena que se debe colorear
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        Public Sub New(paramTextoOriginal As String)
            ' The default constructor runs first, then the input replaces the empty default.
            ' Passing Nothing leaves TextoOriginal as Nothing, which CanExecute reports as False.
            Me.New
            Me.TextoOriginal = paramTextoOriginal
        End Sub

        ''' <summary>
        '''     Campo que guarda
        '''     el valor  de la ultima consulta del método CanExecute().
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        '''     Evento utilizado por el patrón COMMAND cuando el comando puede cambiar
        '''     su estado para ejecutarse o no.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        '''     Método desencadenante de CanExecuteChanged.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Protected Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)

            ' If no handler is attached, RaiseEvent does nothing.
            RaiseEvent CanExecuteChanged(sender, e)

        End Sub

        ''' <summary>
        '''     Método desencadenante de CanExecuteChanged
        '''     con las argumentaciones ya predefinidas [EventArgs]
        ''' </summary>
        Protected Sub OnCanExecuteChanged()

            RaiseEvent CanExecuteChanged(Me, New EventArgs())

        End Sub

        ''' <summary>
        ''' This query also has a side effect. It remembers its last answer and raises
        ''' CanExecuteChanged only when that answer flips. The remembered value starts True, so a
        ''' first call on empty text raises the event and a first call on real text does not.
        ''' Example: "" then "x" raise the event twice, and "x" again raises nothing.
        ''' </summary>
        Public Function CanExecute() As Boolean

            '-------------------------------
            Dim localPuedeEjecutarse As Boolean = Not (String.IsNullOrWhiteSpace(Me.TextoOriginal))
            '-------------------------------

            '--------------------------------------------------------------
            ' Ver si el valor a devolver ha cambiado respecto a la última vez (campoCanExecuteAnterior).
            ' Solo desencadenar el evento 
            ' - si hay controles (visuales) que dependen de la información 
            ' - de si canExecute (o no) y cambia su estado entre una consulta y otra.
            '--------------------------------------------------------------
            If Not (Object.Equals(Me.campoCanExecuteAnterior, localPuedeEjecutarse)) Then
                ' The new value is stored before raising the event. A handler that calls
                ' CanExecute again then sees no change, so the event does not fire twice.
                Me.campoCanExecuteAnterior = localPuedeEjecutarse
                OnCanExecuteChanged()
            End If

            ' Nothing, an empty string and whitespace-only text all count as not executable.
            Return localPuedeEjecutarse

        End Function


        ''' <summary>
        '''     Lanza el proceso que hace el trabajo de colorear 
        '''     la cadena cargada en [TextoOriginal] 
        '''     y lo devuelve en [TextoColoreado]
        ''' </summary>
        Public MustOverride Sub ExecuteOperacion()

#End Region

#Region "09 Miembros de IDisposable"

        ''' <summary>
        '''     Campo que guarda si el objeto ya ha sido liberado
        ''' </summary>
        Private campoDisposedValue As Boolean

        ''' <summary>
        '''     Posibles situaciones de la clase
        ''' </summary>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        '''     Limpia los recursos administrados y no administrados de result=me.GetType.FullName
        ''' </summary>
        ''' <param name="paramQuienMeLLama">
        '''         True, Limpieza (normal) del objeto
        '''         False, Si me está llamando el GC, libera sólo recursos no administrados, los gestionados ya los ha limpiado él
        ''' </param>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' A second Dispose call falls through to the empty Else branch and does nothing.
            If (campoDisposedValue = False) Then

                ' True comes from the public Dispose(). False is the finalizer path, where only
                ' unmanaged cleanup may run.
                If (paramQuienMeLLama) Then

                    '-----------------------------------------------------
                    ' Llamada interna - quiero liberar todos los recursos
                    '-----------------------------------------------------
                    Me.campoDisposedValue = True


                    '---------------------------
                    ' A) Liberar recursos NO administrados de esta clase
                    Call LiberarRecursosNoAdministrados()


                    '--------------------------------------------------------------------------------------------------------
                    ' C) Vaciar recursos administrados, ojo estoy en la misma clase - los de la clase hijas no los toco 
                    '  ['me' hace referencia a "esta clase" ( y 'MyBase' a la clase padre).]
                    Me.TextoOriginal = Nothing
                    ' After disposal both properties read Nothing, not an empty string.
                    Me._TextoColoreado = Nothing

                Else

                    '--------------------------------------------------------------------
                    ' Llamada del GC por destrucción del programa sin haberme liberado
                    ' todos los recursos gestionados.
                    '--------------------------------------------------------------------

                    '---------------------------
                    ' A) Liberar recursos NO administrados de esta clase
                    Call LiberarRecursosNoAdministrados()

                End If

            Else
                ' Si ya estoy deshabilitado, no hago nada mas.

            End If

        End Sub

        ''' <summary>
        ''' Liberación de TODOS los recursos NO Administrados por mis objetos
        ''' </summary>
        Private Sub LiberarRecursosNoAdministrados()
            'MSDN - Skelets for un class that it has unmanaged resources 
            ' https://msdn.microsoft.com/es-es/library/b1yfkh5e(v=vs.110).aspx

        End Sub

        ''' <summary>
        ''' Limpieza de mis recursos, debe seguir las siguientes pautas:
        ''' 1.- Si quién la llama soy yo (paramQuienMeLLama=true), limpia todos mis recursos (ManagedResources, NotManagedResources).
        ''' 2.- Si la llamada la hace el recolector de basura límpiame
        '''     solo los recursos NO administrados.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose

            ' No cambiar este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            ' Finalization is suppressed only after Dispose(True) has finished.
            GC.SuppressFinalize(Me)

        End Sub
#End Region

    End Class

End Namespace
