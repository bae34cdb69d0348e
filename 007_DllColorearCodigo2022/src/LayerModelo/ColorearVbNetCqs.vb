Imports System.IO
Imports Dll_ColorearCodigo2022.LayerModelo.VbNet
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
    Public Class ColorearVbNetCqs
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
#End Region

#Region "02 CQS Comandos"

        ''' <summary>
        '''     CREATE -> Constructor por defecto
        ''' </summary>
        Protected Sub New()
            ' Both strings start empty rather than Nothing, so TextoColoreado is empty before
            ' ExecuteOperacion runs.
            Me.TextoOriginal = String.Empty
            Me._TextoColoreado = String.Empty
        End Sub

        ''' <summary>
        '''     CreateNew -> Constructor por defecto
        ''' </summary>
        Public Shared Function CreateNew() As ColorearVbNetCqs
            ' The instance has no input, so CanExecute returns False until TextoOriginal is set.
            Dim localNuevaNavigator As New ColorearVbNetCqs
            Return localNuevaNavigator
        End Function

        ''' <summary>
        '''     Create -> Constructor de propiedades obligatorias
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        ''' <returns></returns>
        Public Shared Function Create(paramTextoOriginal As String) As ColorearVbNetCqs

            ' This writes the backing fields directly. The result matches New(paramTextoOriginal).
            Dim localNuevaNavigator As New ColorearVbNetCqs With {
                ._TextoOriginal = paramTextoOriginal,
                ._TextoColoreado = String.Empty
            }

            Return localNuevaNavigator

        End Function

        ''' <summary>
        ''' Colorea la cadena Enviada
        ''' </summary>
        ''' <param name="paramTextoOriginal">
        '''    Cadena sin formatear, 
        '''    directa de la cache de mi librería</param>
        ''' <returns>Cadena formateada para pintar en mi canvas</returns>
        Private Shared Function HacerElTrabajo(paramTextoOriginal As String) As String

            'Coloreo el texto original
            Dim localObjetoColoreador As New LayerModelo.VbNet.TodasLasLineasVb_Cqs(paramTextoOriginal)
            ' ExecuteOperacion must run before TextoColoreado is read, otherwise the colorer's
            ' empty default is returned.
            localObjetoColoreador.ExecuteOperacion()
            Dim localTextoColoreado As String = localObjetoColoreador.TextoColoreado

            ' The result always ends with a line break, because every line is written with
            ' WriteLine, including the note returned for empty input.
            Return localTextoColoreado

        End Function

        ''' <summary>
        ''' Constructor que recibe sólo una cadena y que la debe de colorear
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        Public Sub New(paramTextoOriginal As String)
            ' The default constructor runs first, then the input replaces the empty default.
            Me.New
            Me.TextoOriginal = paramTextoOriginal
        End Sub

        ''' <summary>
        ''' Campo que guarda
        ''' el valor  de la ultima consulta del método CanExecute().
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Evento utilizado por el patrón COMMAND cuando el comando puede cambiar
        ''' su estado para ejecutarse o no.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler

        ''' <summary>
        ''' Método desencadenante de CanExecuteChanged.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Protected Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)

            ' If no handler is attached, RaiseEvent does nothing.
            RaiseEvent CanExecuteChanged(sender, e)

        End Sub

        ''' <summary>
        ''' Método desencadenante de CanExecuteChanged
        ''' con las argumentaciones ya predefinidas [EventArgs]
        ''' </summary>
        Protected Sub OnCanExecuteChanged()

            RaiseEvent CanExecuteChanged(Me, New EventArgs())

        End Sub

        ''' <summary>
        ''' The rule is the same as in ClaseBaseCqs. Whitespace-only text is not executable, and the
        ''' event fires only when the answer flips from the previous call.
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
                ' The value is stored before raising the event, so a handler that queries
                ' CanExecute again does not trigger a second event.
                Me.campoCanExecuteAnterior = localPuedeEjecutarse
                OnCanExecuteChanged()
            End If

            Return localPuedeEjecutarse

        End Function

        ''' <summary>
        ''' CanExecute is not consulted here. Empty input still produces a full pre block, wrapping
        ''' the note that the line colorer returns for empty text.
        ''' </summary>
        Public Sub ExecuteOperacion()

            Using localSW As New StringWriter

                localSW.WriteLine("")
                localSW.WriteLine("")
                localSW.WriteLine("<!-- Inicio etiqueta PRE (Código Vb.Net Coloreado con etiquetas span) -->")
                ' The {0} argument is a double quote, so this writes <pre class="Pre_Class">.
                localSW.WriteLine("<pre class={0}{1}{0}>", """", "Pre_Class")
                localSW.WriteLine("")

                ' The body already ends with a line break and WriteLine adds another. Together
                ' with the next blank line, two empty lines precede </pre>, and a pre block
                ' displays them.
                localSW.WriteLine(HacerElTrabajo(Me.TextoOriginal))

                localSW.WriteLine("")
                localSW.WriteLine("</pre>")
                localSW.WriteLine("<!-- /Eof etiqueta PRE -->")
                localSW.WriteLine("")

                localSW.Flush()
                ' The text is read inside the Using block, before the writer is disposed.
                Me._TextoColoreado = localSW.ToString
            End Using
        End Sub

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
