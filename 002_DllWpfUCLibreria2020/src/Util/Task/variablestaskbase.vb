Imports System.Threading
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros

Namespace Util.Task


    ''' <summary>
    ''' Variables de uso conjunto en una Tarea
    ''' </summary>
    ''' <remarks>
    ''' 
    '''  Las característica de esta clase es que requiere tres argumentos para la creación
    '''  
    '''     - ImplementacionValidationResult
    '''     - Progress         (Para el control de la información)
    '''     - TokenCancelacion (Para el control de la cancelación)
    ''' 
    ''' </remarks>
    Public MustInherit Class VariablesTaskBase
        Inherits ImplementacionValidationResult
        Implements IDisposable

        ''' <summary>
        ''' Variable que debe ser clase base de la herencia, para pasar informes
        ''' de progreso de NO menos de 0,5 segundos. Se realiza con clases
        ''' [PorcentajeRealizadoEventArgs]
        ''' </summary>
        Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)


        ''' <summary>
        ''' Token para la Cancelación de la Tarea
        ''' </summary>
        Public Property TokenCancelacion As CancellationToken

        ''' <summary>
        ''' Para que es SIEMPRE accesible por la propiedad [Sender]
        ''' Debe ser de clase Publica, para poder acceder
        '''  
        ''' </summary>
        Public Property IsBusy As Boolean

        Public Property TaskStatus As System.Threading.Tasks.TaskStatus

        ''' <summary>
        ''' Datos referentes a esta clase, para poder identificarla y diferenciarla de las demás
        '''  
        ''' </summary>
        Protected campoPorcentajeValor100x100Trabajo As Int64
        Protected campoPorcentajeTareaRealizada As Int64
        Protected campoPorcentajeTextoInformacion As String = String.Empty

        ''' <summary>
        ''' datos del porcentaje 
        ''' </summary>
        Protected Friend ProcentajeEvent As PorcentajeRealizadoEventArgs


        ''' <summary>
        ''' Constructor sin argumentos
        ''' </summary>
        Protected Sub New()
            Me.ProcentajeEvent = New PorcentajeRealizadoEventArgs(Me.campoPorcentajeTareaRealizada,
                                                                  Me.campoPorcentajeValor100x100Trabajo,
                                                                  Me.campoPorcentajeTextoInformacion)
            ' Reset sets the working defaults of 100 total, 1 done and empty text, and builds
            ' ProcentajeEvent again from them.
            Me.Reset()
        End Sub


        Public Sub New(paramProgress As IProgress(Of PorcentajeRealizadoEventArgs),
                       paramTokenCancelacion As CancellationToken)
            ' Me.New() runs Reset, which clears Progress and TokenCancelacion, so the arguments
            ' must be assigned after it.
            Me.New()

            Me.Progress = paramProgress
            Me.TokenCancelacion = paramTokenCancelacion
        End Sub


        ''' <summary>
        ''' Para hacer un reset de las variables que estan definidas aquí
        ''' </summary>
        Public Sub Reset()
            Me.ResultadoValidacion = System.Windows.Controls.ValidationResult.ValidResult

            Me.Progress = Nothing
            ' A default CancellationToken can never be cancelled, so a task that is reset does not
            ' respond to cancellation until a new token is assigned.
            Me.TokenCancelacion = New CancellationToken
            Me.IsBusy = False

            ' After Reset the status is WaitingForActivation, whereas Dispose leaves it as
            ' Created.
            Me.TaskStatus = System.Threading.Tasks.TaskStatus.WaitingForActivation
            Me.campoPorcentajeValor100x100Trabajo = 100
            Me.campoPorcentajeTareaRealizada = 1
            Me.campoPorcentajeTextoInformacion = String.Empty

            ' The event data is built from the three fields as they stand right now.
            Me.ProcentajeEvent = New PorcentajeRealizadoEventArgs(Me.campoPorcentajeTareaRealizada, Me.campoPorcentajeValor100x100Trabajo, Me.campoPorcentajeTextoInformacion)

        End Sub

#Region "Informe"

        ''' <summary>
        ''' Datos de esta clase en cadena de datos
        ''' </summary>
        Friend Function ToInforme() As String

            Using sw As New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                With sw
                    .WriteLine("------------------------------------")
                    ' GetCurrentMethod is ToInforme, so the header always names VariablesTaskBase
                    ' rather than the derived class.
                    .WriteLine("Clase [{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    .WriteLine("Datos de esta clase")
                    .WriteLine("----")

                    'Para cada propiedad se genera una línea
                    If Me.Progress Is Nothing Then
                        ' Each label is padded with dots to 40 characters and then followed by ":
                        ' [value]". For example, " - IsBusy ......" (40 wide) then ": [False]".
                        .WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Valor NULL")
                    Else
                        .WriteLine("{0,-40}: [{1}]", " - Progress ".PadRight(40, "."c), "Esta definido OK")
                    End If

                    ' The comparison is against the default token, so "Valor NULL" here means an
                    ' uncancellable token like the one Reset assigns, not a null reference.
                    If Me.TokenCancelacion = Nothing Then
                        .WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Valor NULL")
                    Else
                        .WriteLine("{0,-40}: [{1}]", " - TokenCancelacion ".PadRight(40, "."c), "Esta definido OK")
                    End If

                    .WriteLine("{0,-40}: [{1}]", " - IsBusy ".PadRight(40, "."c), Me.IsBusy)

                    .WriteLine("{0,-40}: [{1}]", " - TaskStatus ".PadRight(40, "."c), Me.TaskStatus)

                    .WriteLine("{0,-40}: [{1}]", " - campoPorcentajeValor100x100Trabajo ".PadRight(40, "."c), Me.campoPorcentajeValor100x100Trabajo)

                    .WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTareaRealizada ".PadRight(40, "."c), Me.campoPorcentajeTareaRealizada)

                    .WriteLine("{0,-40}: [{1}]", " - campoPorcentajeTextoInformacion ".PadRight(40, "."c), Me.campoPorcentajeTextoInformacion)

                    If Me.ProcentajeEvent Is Nothing Then
                        .WriteLine("{0,-40}: [{1}]", " - ProcentajeEvent ".PadRight(40, "."c), "Valor NULL")
                    Else
                        .WriteLine("{0,-40}: [{1}]", " - ProcentajeEvent ".PadRight(40, "."c), "Esta definido OK")
                        ' The nested report of the event data is appended below its own line.
                        .WriteLine(Me.ProcentajeEvent.ToInforme)
                    End If

                    .WriteLine("----")
                    .WriteLine("/Eof  Clase [{0}]", Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                    .Flush()

                    ToInforme = .ToString()

                End With

            End Using

        End Function

#End Region


#Region "Implementación del estandar DISPOSE"

        Private campoDisposedValue As Boolean        ' Para detectar llamadas redundantes

        ' IDisposable
        ''' <param name="paramQuienMeLLama">Quien me llama</param>
        ''' <remarks>
        ''' 
        ''' Dispose determina cuando la llamada es a un código propio, o el sistema a través del destructor
        ''' Tener en cuenta que dependiendo de esta llamada, se tiene acceso (o no) a los objetos y variables que deseemos liberar
        ''' 
        ''' Tipos de variables que pueden ser liberadas:
        ''' 
        ''' Variables del sistema (estandar)
        ''' *******************************
        '''     - Memory [Los datos administrados en la memoria son liberados por el sistema de Reciclaje de memoria]
        ''' Variables propias
        ''' ********************
        ''' Un ejemplo muy básico para entender la liberación de las  variables es el siguiente:
        ''' 
        ''' Definimos las variables:
        ''' 
        '''  Variables que se generan:
        ''' 
        '''   Sistema
        '''     miLong as Int64
        '''     miCadena as string
        '''     miFecha as Date
        ''' 
        ''' Variables que son objetos
        ''' 
        '''   Propias
        '''      MiObjeto1 as miDefinido
        '''      MiObjeto2 as miClase
        ''' 
        ''' </remarks>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

            ' A second Dispose call does nothing.
            If Not campoDisposedValue Then

                ' campoDisposedValue, and therefore IsDisposed, becomes True only through
                ' Dispose(True). The False path releases unmanaged resources and leaves the flag
                ' unset.
                If paramQuienMeLLama Then

                    ' Indicamos que estamos liberando recursos
                    campoDisposedValue = True

                    ' Liberamos los recursos NO administrados
                    LiberarRecursosNoAdministrados()

                    ' Eliminación de las variables [PROPIEDADES] declaradas en esta clase
                    If Not (Me.Progress Is Nothing) Then
                        Me.Progress = Nothing
                    End If

                    If Me.TokenCancelacion <> (New CancellationToken) Then
                        Me.TokenCancelacion = New CancellationToken
                    End If

                    Me.IsBusy = False
                    ' After disposal, the counters are 0 and the text is Nothing, so ToInforme
                    ' shows empty values instead of the 100/1 defaults.
                    Me.TaskStatus = System.Threading.Tasks.TaskStatus.Created
                    Me.campoPorcentajeValor100x100Trabajo = 0
                    Me.campoPorcentajeTareaRealizada = 0
                    Me.campoPorcentajeTextoInformacion = Nothing

                    Me.ProcentajeEvent = Nothing

                Else
                    ' Liberamos los recursos NO administrados en método Dispose
                    LiberarRecursosNoAdministrados()
                End If

            End If

        End Sub

        ''' <summary>
        ''' Bloque de recursos no administrados que liberan los objetos no administrados
        ''' </summary>
        Private Sub LiberarRecursosNoAdministrados()

        End Sub

        ''' <summary>
        ''' Publica Dispose para que el usuario y su código pueda liberar el recurso
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar este código. Coloque el código de limpieza en Dispose(disposing As Boolean) arriba.
            Dispose(True)
            ' This stops the garbage collector from running a finalizer that a derived class may
            ' declare, since cleanup has already run.
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Variable que se debe añadir en el caso de heredar de Dispose
        ''' </summary>
        ''' <remarks>
        ''' 
        ''' La idea que se transmite es el conocer que se ha llamado ya a la función/bloque Dispose y por tanto esta destruido,
        ''' y que no se puede acceder a ninguna de las referencias anteriores. Por ello creamos una variable en las que
        ''' nos relaciona y conoce que hemos estado en ella y por tanto no se ha creado, no siendo necesario hacerlo.
        ''' 
        ''' Ejemplo:
        ''' 
        '''     Function miFuncion()
        ''' 
        '''         If Me.IsDisposed (Porque ya hemos pasado por aquí)
        '''         
        '''             Return Nothing
        ''' 
        ''' </remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

#End Region

    End Class

End Namespace
