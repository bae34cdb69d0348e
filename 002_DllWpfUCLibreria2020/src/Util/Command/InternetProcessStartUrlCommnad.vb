Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.Log
Imports System.Windows.Controls

Namespace Util.Command
''' <summary>
''' Pone en marcha la Uri recibida a través del parámetro,
''' la idea es que sea una canción, o un video.
''' </summary>
''' <remarks></remarks>
Public Class InternetProcessStartUrlCommnad
    Inherits DelegateCommand
    Implements ICommand

    ''' <summary>
    ''' Holds the string passed to the last run of Execute. It is empty when the parameter was
    ''' rejected and Nothing after Dispose(True).
    ''' </summary>
    Private _DireccionUrlQueSeMuestra As String
    Private _ResultadoOperacion As ValidationResult

    ''' <summary>
    ''' Dirección URL que se ha lanzado en la última ejecución
    ''' </summary>
    ''' <returns>La dirección URL</returns>
    Public ReadOnly Property DireccionUrlQueSeMuestra As String
        Get
            Return _DireccionUrlQueSeMuestra
        End Get
    End Property

    ''' <summary>
    ''' Establece la dirección URL que se muestra
    ''' </summary>
    ''' <value>El dato a actualizar</value>
    Protected WriteOnly Property SetDireccionUrlQueSeMuestra As String
        Set(value As String)
            _DireccionUrlQueSeMuestra = value
        End Set
    End Property

    ''' <summary>
    ''' Control de la operaciones
    ''' </summary>
    ''' <returns>True, si no hay fallos, Falso si hay fallos</returns>
    ''' <value>El dato a actualizar</value>
    Public ReadOnly Property ResultadoOperacion As ValidationResult
        Get
            Return _ResultadoOperacion
        End Get
    End Property

    ''' <summary>
    ''' Control de la operaciones
    ''' </summary>
    ''' <returns>True, si no hay fallos, Falso si hay fallos</returns>
    ''' <value>El dato a actualizar</value>
    Private Property ResultadoOperacionCanExecute As ValidationResult

    ''' <summary>
    ''' Both delegates point at this class's own CanExecute and Execute, so the base class and any
    ''' direct ICommand caller run the same checks.
    ''' </summary>
    Public Sub New()
        _executeAction = New Action(Of Object)(AddressOf Execute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CanExecute)
        ' Reflection gives this class's own name, so the command name follows the class if it is
        ' renamed.
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Pone en marcha la Uri recibida a través del parámetro, la idea es que sea una canción, o un video."
        DispararEventosExecuterStartCompleted = False
    End Sub

    ''' <summary>
    ''' Conversion del parámetro recibido en su formato original.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <remarks></remarks>
    Private Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        ' Any path that does not reach the end of the check returns False. This covers Nothing, a
        ' non-string, or blank text.
        Dim status As Boolean = False
        Try
            If parameter IsNot Nothing Then
                ' The check is on the exact type, so a boxed string is accepted but any other
                ' object is rejected before it is parsed.
                If parameter.GetType Is GetType(String) Then
                    Dim err As String = TryCast(parameter, String)
                    If Not String.IsNullOrWhiteSpace(err) Then
                        ' Comprobamos si se puede convertir en URI
                        Dim urlSal As New Uri(err)
                        status = True
                    End If
                End If
            End If
            ' A plain rejection (Nothing, not a string, blank) also stores IsValid False, but its
            ' ErrorContent is Nothing. Only a parse failure carries a message.
            ResultadoOperacionCanExecute = New ValidationResult(status, Nothing)
        Catch ex As Exception
            status = False
            ResultadoOperacionCanExecute = New ValidationResult(False, ex.Message)
        End Try
        Return status
    End Function

    ''' <summary>
    ''' Proceso de tratamiento del parámetro recibido
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <remarks></remarks>
    Private Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        ' Starts as False, so the result is a failure unless a branch sets it.
        Dim isOk As Boolean
        Dim txtSalidaMensaje As String
        Dim urlSalida As String = String.Empty
        Using txtSalidaStringWrinter As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            txtSalidaStringWrinter.WriteLine()
            txtSalidaStringWrinter.WriteLine("---")
            txtSalidaStringWrinter.WriteLine("Ensamblado [{0}]",
                                         System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            txtSalidaStringWrinter.WriteLine("Clase .... [{0}]",
                                         System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
            txtSalidaStringWrinter.WriteLine("Función .. [{0}]",
                                         System.Reflection.MethodBase.GetCurrentMethod().Name)
            txtSalidaStringWrinter.WriteLine("Realiza la tarea de lanzar una dirección URL, en el navegador")
            txtSalidaStringWrinter.WriteLine("---")
            Try
                isOk = True
                txtSalidaMensaje = String.Empty
                urlSalida = String.Empty

                ' ----------------------------------------------------------------------------------------------------------------------
                ' El código de proceso a realizar en la tarea
                ' ----------------------------------------------------------------------------------------------------------------------

                ' Comprobamos si el objeto parámetro cumple las condiciones necesarias para ser tratado.
                txtSalidaStringWrinter.WriteLine("Proceso [Start] - Comprobación parámetro - Iniciando")
                ' The check runs again here because Execute can be called directly without
                ' CanExecute. This also refreshes ResultadoOperacionCanExecute, which the Else
                ' branch reads.
                If CanExecute(parameter) = True Then
                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Comprobación parámetro - Finalizado OK")

                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Conversion a cadena - Iniciando")
                    urlSalida = TryCast(parameter, String)
                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Conversion a cadena - Finalizado OK")

                    ' Hasta aquí lo que esta en el Can-Execute
                    ' -----------------------------------------------------------
                    ' Ahora lo que tengo que hacer en el command
                    ' Ejecutar la URL

                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Iniciando")
                    ' Disposing the Process object releases only the handle held here. The
                    ' launched program keeps running.
                    Using miProceso As New Process
                        With miProceso
                            txtSalidaStringWrinter.WriteLine("Proceso [Start] - Cargando propiedades")

                            .StartInfo.FileName = urlSalida
                            txtSalidaStringWrinter.WriteLine("Proceso [Start] - [.StartInfo.FileName = {0}] ", urlSalida)
                            ' The shell must resolve the URL to its registered handler, such as
                            ' the default browser. Without this, FileName would be treated as an
                            ' executable path and Start would fail.
                            .StartInfo.UseShellExecute = True
                            txtSalidaStringWrinter.WriteLine("Proceso [Start] - [.StartInfo.UseShellExecute = True] ")
                            .StartInfo.CreateNoWindow = True
                            txtSalidaStringWrinter.WriteLine("Proceso [Start] - [.StartInfo.CreateNoWindow = True] ")
                            .Start()
                            txtSalidaStringWrinter.WriteLine("Proceso [Start] - Ejecutado")
                        End With
                    End Using
                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Finalizado OK")
                    txtSalidaStringWrinter.WriteLine("---")
                Else
                    ' Resultado Obtenido NO
                    ' El objeto parámetro NO cumple las condiciones necesarias para ser tratado.
                    txtSalidaStringWrinter.WriteLine("---")
                    txtSalidaStringWrinter.WriteLine("El objeto [parámetro] recibido no cumple las condiciones necesarias")
                    ' This is also True for a rejection without an exception. In that case the
                    ' error line printed below is empty.
                    If ResultadoOperacionCanExecute.IsValid = False Then
                        txtSalidaStringWrinter.WriteLine("ERROR en el parámetro")
                        txtSalidaStringWrinter.WriteLine("[{0}]", parameter)
                        txtSalidaStringWrinter.WriteLine("---")
                        txtSalidaStringWrinter.WriteLine(Convert.ToString(ResultadoOperacionCanExecute.ErrorContent))
                    End If
                    txtSalidaStringWrinter.WriteLine(" - Debe ser una cadena de texto (OBLIGATORIAMENTE)")
                    txtSalidaStringWrinter.WriteLine(" - No puede ser NULL")
                    txtSalidaStringWrinter.WriteLine(" - Tiene que contener un objeto String")
                    txtSalidaStringWrinter.WriteLine(" - El String no puede ser Null, empty o WhiteSpace")
                    txtSalidaStringWrinter.WriteLine(" - Tiene que poder convertirse en una URL Valida")
                    txtSalidaStringWrinter.WriteLine()
                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - Finalizado Problema con parámetro")
                    txtSalidaStringWrinter.WriteLine("Proceso [Start] - No se ejecuta")
                    txtSalidaStringWrinter.WriteLine("---")
                    isOk = False
                End If
            Catch ex As Exception
                txtSalidaStringWrinter.WriteLine("---")
                txtSalidaStringWrinter.WriteLine("Proceso [Start] - ERROR")
                txtSalidaStringWrinter.WriteLine("Proceso [Start] - No se ejecuta por un error")
                txtSalidaStringWrinter.WriteLine(ex.Message)
                txtSalidaStringWrinter.WriteLine("---")
                isOk = False
            Finally
                ' Written on every path, including after an exception, so every message ends with
                ' the same marker.
                txtSalidaStringWrinter.WriteLine("/Eof")

                ' Gestión de mensajes
                txtSalidaMensaje = txtSalidaStringWrinter.ToString
            End Try
        End Using

        ' ----------------------------------------------------------------------------------------------------------------------
        ' La salida de datos del proceso
        ' ----------------------------------------------------------------------------------------------------------------------

        ' Objeto donde se almacena el resultado de la tarea.
        _DireccionUrlQueSeMuestra = urlSalida
        ' The full trace is kept even on success. Callers read IsValid for the outcome and
        ' ErrorContent for the text.
        _ResultadoOperacion = New ValidationResult(isOk, txtSalidaMensaje)

        ' ----------------------------------------------------------------------------------------------------------------------
        ' Control de Salida
        '  A) - OK
        '  B) - Con Errores
        ' ----------------------------------------------------------------------------------------------------------------------
        If _ResultadoOperacion.IsValid = False Then
            ' B) - Con Errores
            ' --------------------------------------
            ' Control de errores
            Using ObjLog As New LogAplicacion2020(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)
                ObjLog.WriteEntryError(txtSalidaMensaje, "D:\NET\Definitivos\lnfraestructura_2020\SharedInfraestructura_2020\04_Entity_Layer\04_22_Infraestructura\04_22_03_Command\InternetProcessStartUrlCommnad.vb")
            End Using
            ' Control de errores
            ' --------------------------------------
        End If
    End Sub

    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' Si el objeto se ha liberado salgo
        If IsDisposed Then
            ' Salgo porque ya se libero
            Exit Sub
        End If
        ' Only the managed path clears the last URL and result. A call with False leaves them and
        ' skips the base class.
        If paramQuienMeLLama Then
            If ResultadoOperacion IsNot Nothing Then
                _ResultadoOperacion = Nothing
            End If
            _DireccionUrlQueSeMuestra = Nothing
            MyBase.Dispose(True)
        End If
    End Sub

End Class
End Namespace
