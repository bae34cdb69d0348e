Imports H_CalculoMd5.Util.Conversiones
Imports System.Security.Cryptography
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Imports Dll_Wpf_UC_Libreria_2020.Util.Task
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports System.Threading
Imports System.IO
Imports System.Globalization
Imports System.Windows.Controls

Namespace Util.Criptografia
''' <summary>
''' Hashes one file block by block with the chosen algorithm. It can report progress and stop on
''' cancellation, and it keeps the result as hexadecimal, binary and Base64 text.
''' </summary>
Public Class HashDeUnFicheroCqsTask2021
    Inherits VariablesTaskBase
    Implements ICommandSencilla

#Region "Setter/getter de baquelita"
    Public Property NombreFicheroFI As System.IO.FileInfo = Nothing
    ''' <summary>
    ''' Tamaño del bloque de lectura al calcular el hash
    ''' El valor por defecto sera de 4KB
    ''' </summary>
    Private Const VALOR_BLOK_SIZE As Integer = 4 * 1024
    ''' <summary>
    ''' Tamaño del bloque de lectura al calcular el hash
    ''' El valor por defecto sera de 4KB
    ''' </summary>
    Public Property BlockSize As Integer

    ''' <summary>
    ''' Valor del hash en claro formato hexadecimal
    ''' No tiene ninguna conversión
    ''' </summary>
    Public Property ValorHashCalculadoHexadecimal As String
    ''' <summary>
    ''' Valor del hash en formato binario ( una cadena con 0 y 1s)
    ''' </summary>
    Public Property ValorHashCalculadoBinario As String
    ''' <summary>
    ''' Valor de la cadena hash en formatro base64 (Texto claro)
    ''' </summary>
    Public Property ValorHashCalculadoBase64 As String


    Public Property AlgortimoCalculoHash As HashMetodosE

    Public Property FormatoDeSalida As HashFormatoSalidaE
#End Region

#Region "Gettter/setter no  de baquelita"
    ''' <summary>
    ''' Valor del hash en formato de salida elegido
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ValorHash As String
        Get
            ' With format None the placeholder is returned before the Select, so the None case
            ' below is never reached.
            If Me.FormatoDeSalida = HashFormatoSalidaE.None Then
                Return "0x0000"
            End If

            Dim miSalida As String
            Select Case Me.FormatoDeSalida
                Case HashFormatoSalidaE.None
                    miSalida = Me.ValorHashCalculadoHexadecimal
                Case HashFormatoSalidaE.Hexadecimal_Base16
                    miSalida = Me.ValorHashCalculadoHexadecimal
                Case HashFormatoSalidaE.Binario
                    miSalida = Me.ValorHashCalculadoBinario
                Case HashFormatoSalidaE.Base64
                    miSalida = Me.ValorHashCalculadoBase64
                Case Else
                    Throw New ArgumentOutOfRangeException("FormatoDeSalida", Me.FormatoDeSalida, _
                             "Problemas de valores de la enumeración. modificada sin actualizar este código")
            End Select
            'Devuelvo el valor calculado'
            Return miSalida

        End Get
    End Property

#End Region

#Region "Construtores"

    ''' <summary>
    ''' Sets the defaults every other constructor builds on: 4 KB blocks, placeholder hash,
    ''' algorithm None, hexadecimal output. Use CreateNew from outside the class.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
		Me.NombreFicheroFI = Nothing
        Me.BlockSize = VALOR_BLOK_SIZE
        Me.ValorHashCalculadoHexadecimal = "0x0000"
        Me.ValorHashCalculadoBinario = String.Empty
        Me.ValorHashCalculadoBase64 = String.Empty
		Me.AlgortimoCalculoHash = HashMetodosE.None
		Me.FormatoDeSalida = HashFormatoSalidaE.Hexadecimal_Base16

		Me.Progress = Nothing
		Me.TokenCancelacion = Nothing


		' The base is reset only after every field has its default.
		MyBase.Reset()

	End Sub

	''' <summary>
	''' Creador de instancias de esta clase
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function CreateNew() As HashDeUnFicheroCqsTask2021
		Return New HashDeUnFicheroCqsTask2021
	End Function

    Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, _
                   ByVal paramAlgortimoCalculoHash As HashMetodosE)
        'No tenemos token, ni progreso'
        Me.New(paramNombreFicheroFileInfo, paramAlgortimoCalculoHash, VALOR_BLOK_SIZE, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, _
                   ByVal paramAlgortimoCalculoHash As HashMetodosE, _
                   ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), _
                   ByVal paramTokenCancelacion As CancellationToken)
        'No tenemos el tamaño del bloque'
        Me.New(paramNombreFicheroFileInfo, paramAlgortimoCalculoHash, VALOR_BLOK_SIZE, paramProgress, paramTokenCancelacion)
    End Sub

    Public Sub New(ByVal paramNombreFicheroFileInfo As System.IO.FileInfo, _
                   ByVal paramAlgortimoCalculoHash As HashMetodosE, _
                   ByVal paramBlockSize As Integer, _
                   ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), _
                   ByVal paramTokenCancelacion As CancellationToken)
        ' Runs the defaults first, so only the file, algorithm, block size, progress and token
        ' differ. A null FileInfo throws when FullName is read.
        MyClass.New()
        'No sera el mismo objeto pues tiene sus propiedades encapsuladas,
        'aun asi se genera copia para no incluir dos veces la misma comprobacion'
        Me.NombreFicheroFI = New System.IO.FileInfo(paramNombreFicheroFileInfo.FullName)
        Me.AlgortimoCalculoHash = paramAlgortimoCalculoHash
        Me.BlockSize = paramBlockSize
		'Resto de valores'
		Me.Progress = paramProgress
		Me.TokenCancelacion = paramTokenCancelacion

	End Sub

	Public Sub New(ByVal paramNombreCompletoFicheroString As String, _
				   ByVal paramAlgortimoCalculoHash As HashMetodosE)
		'No tenemos token, ni progreso'
		Me.New(paramNombreCompletoFicheroString, paramAlgortimoCalculoHash, VALOR_BLOK_SIZE, Nothing, Nothing)
	End Sub

	Public Sub New(ByVal paramNombreCompletoFicheroString As String, _
				   ByVal paramAlgortimoCalculoHash As HashMetodosE, _
				   ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), _
				   ByVal paramTokenCancelacion As CancellationToken)
		'No tenemos el tamaño del bloque'
		Me.New(paramNombreCompletoFicheroString, paramAlgortimoCalculoHash, VALOR_BLOK_SIZE, paramProgress, paramTokenCancelacion)
	End Sub

	Public Sub New(ByVal paramNombreCompletoFicheroString As String, _
				   ByVal paramAlgortimoCalculoHash As HashMetodosE, _
				   ByVal paramBlockSize As Integer, _
				   ByVal paramProgress As IProgress(Of PorcentajeRealizadoEventArgs), _
				   ByVal paramTokenCancelacion As CancellationToken)
		' Runs the defaults first. The FileInfo is built from the path string, so an empty or
		' malformed path throws here.
		MyClass.New()
		'No sera el mismo objeto pues tiene sus propiedades encapsuladas,
		'aun asi se genera copia para no incluir dos veces la misma comprobacion'
		Me.NombreFicheroFI = New System.IO.FileInfo(paramNombreCompletoFicheroString)
		Me.AlgortimoCalculoHash = paramAlgortimoCalculoHash
		Me.BlockSize = paramBlockSize
		'Resto de valores'
		Me.Progress = paramProgress
		Me.TokenCancelacion = paramTokenCancelacion

	End Sub


	''' <summary>
	''' Creador copia
	''' </summary>
	''' <param name="paramObjCopia"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal paramObjCopia As HashDeUnFicheroCqsTask2021)
		'Si usamos el new anterior me copia miembro a miembro de la clase original a la copia
		'pero nos deja en la copia inmembro del paretne.. sin inicializa aun su nada'
		MyBase.New()

		' The source must have a file and a validation result, or this copy throws. A new FileInfo
		' keeps the copy from sharing the source's instance.
		Me.NombreFicheroFI = New System.IO.FileInfo(paramObjCopia.NombreFicheroFI.FullName)
		Me.BlockSize = paramObjCopia.BlockSize
		Me.ValorHashCalculadoHexadecimal = paramObjCopia.ValorHashCalculadoHexadecimal
		Me.ValorHashCalculadoBinario = paramObjCopia.ValorHashCalculadoBinario
		Me.ValorHashCalculadoBase64 = paramObjCopia.ValorHashCalculadoBase64
		Me.AlgortimoCalculoHash = paramObjCopia.AlgortimoCalculoHash
		Me.FormatoDeSalida = paramObjCopia.FormatoDeSalida

		'Miembros del padre'
		Me.ResultadoValidacion = New ValidationResult(paramObjCopia.ResultadoValidacion.IsValid, paramObjCopia.ResultadoValidacion.ErrorContent)
		Me.Progress = paramObjCopia.Progress
		Me.TokenCancelacion = paramObjCopia.TokenCancelacion
		Me.IsBusy = paramObjCopia.IsBusy
		Me.TaskStatus = paramObjCopia.TaskStatus

		' The counters are copied by value, and a new progress event is built from them. Reports
		' made by the copy therefore do not alter the source's event object.
		Me.campoPorcentajeValor100x100Trabajo = paramObjCopia.campoPorcentajeValor100x100Trabajo
		Me.campoPorcentajeTareaRealizada = paramObjCopia.campoPorcentajeTareaRealizada
		Me.campoPorcentajeTextoInformacion = paramObjCopia.campoPorcentajeTextoInformacion

		'Estos serán nuevos'
		Me.ProcentajeEvent = New PorcentajeRealizadoEventArgs(Me.campoPorcentajeTareaRealizada, _
				Me.campoPorcentajeValor100x100Trabajo, Me.campoPorcentajeTextoInformacion)

	End Sub
#End Region

	''' <summary>
	''' Devuelve el resultado.. en formato informe
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Friend Function ToInforme() As String

		Using miSwriter As New StringWriter(CultureInfo.CurrentCulture)

			'Sobrecargamos el metodo .. y asi cada elemento crea su informe que sera llamado por el que formatea'
			Dim informe As String
			' UTC stamp with the year in full and the other fields padded to two digits. For
			' example, month 3, hour 7 and second 9 print as "03", "07" and "09".
			Dim ahoraUTC As DateTime = System.DateTime.UtcNow
			informe = String.Format("{0,2:00}/{1,2:00}/{2,2:00} {3,2:00}:{4,2:00}:{5,2:00} Z", ahoraUTC.Year, ahoraUTC.Month, ahoraUTC.Day, ahoraUTC.Hour, ahoraUTC.Minute, ahoraUTC.Second)

			miSwriter.WriteLine()
			miSwriter.WriteLine("------------------------------------------")
			miSwriter.WriteLine("Calculo del valor Hash de un fichero")

			' {0,-18} left-aligns the label in an 18-character column, so the bracketed values
			' line up.
			miSwriter.WriteLine(" {0,-18} [{1}]", "Fecha UTC.......:", informe)
			miSwriter.WriteLine(" {0,-18} [{1}]", "Fecha local.....:", System.DateTime.Now.ToString("F"))

			miSwriter.WriteLine("------------------------------------------")
			miSwriter.WriteLine()

			If Me.NombreFicheroFI Is Nothing Then
				miSwriter.WriteLine("Fichero con valor NULL")
				miSwriter.WriteLine("No se puede calcular su valor Hash")
				miSwriter.WriteLine(" {0,-18} [{1}]", "Hash algoritmo..:", Me.AlgortimoCalculoHash.ToString())
				miSwriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", "0x0000")
			Else

				miSwriter.WriteLine(" {0,-18} [{1}]", "Fichero - Ruta .:", Me.NombreFicheroFI.DirectoryName)
				miSwriter.WriteLine(" {0,-18} [{1}]", "Fichero - Nombre:", Me.NombreFicheroFI.Name)
				' FileInfo.Length throws if the file no longer exists when the report is written.
				miSwriter.WriteLine(" {0,-18} [{1}]", "Fichero - Bytes.:", Me.NombreFicheroFI.Length)

				Select Case Me.AlgortimoCalculoHash
					Case Is = HashMetodosE.None
						miSwriter.WriteLine("El algoritmo criptográfico no esta definido")
						miSwriter.WriteLine("No se puede calcular su valor Hash")
						miSwriter.WriteLine(" {0,-18} [{1}]", "Hash algoritmo..:", Me.AlgortimoCalculoHash.ToString())
						miSwriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", "0x0000")
					Case Else
						miSwriter.WriteLine(" {0,-18} [{1}]", "Hash Algoritmo..:", Me.AlgortimoCalculoHash.ToString())
						' The report always shows the hexadecimal form, whatever FormatoDeSalida
						' is set to.
						miSwriter.WriteLine(" {0,-18} [{1}]", "Hash Valor......:", Me.ValorHashCalculadoHexadecimal)
				End Select
			End If

			miSwriter.WriteLine(" {0,-18} ", " ' / Eof informe  ")
			miSwriter.WriteLine("------------------------------------------")
			miSwriter.Flush()


			Return miSwriter.ToString

		End Using


	End Function




#Region "Oculto del publico los detalles de implementación"

	''' <summary>
	''' Es el que realiza el trabajo.. replica el cuerpo actual de la función que te devuelve un valor hash
	''' </summary>
	Private Sub ExecuteCalculoHash()
		'Cuanto comienza inicializamos ese valor a NONE
		Me.ValorHashCalculadoHexadecimal = "0x0000"
		Me.ValorHashCalculadoBinario = String.Empty
		Me.ValorHashCalculadoBase64 = String.Empty


		' Status moves WaitingForActivation, then Running, then ends as RanToCompletion, Canceled
		' or Faulted.
		Me.TaskStatus = Tasks.TaskStatus.WaitingForActivation
        Me.IsBusy = True
        'Controlamos que el nombre del fichero sea distinto de nula'
        If Me.NombreFicheroFI Is Nothing Then
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False
            Throw New ArgumentNullException("Pues no, nombre fichero no puede ser null")
        End If

        'Que validen los datos'
        If Me.CanExecute() = False Then
            'No pasa validación'
            Me.ValorHashCalculadoHexadecimal = "0x0000"
            ' CanExecute refuses a missing file, a 0-byte file or algorithm None. The hash then
            ' stays as the placeholder.
            Me.ResultadoValidacion = New ValidationResult(False, "Fichero inexistente o vacío, o algoritmo no definido")
            Me.TaskStatus = Tasks.TaskStatus.Faulted
            Me.IsBusy = False
            Exit Sub
        End If


        'Lo mismo = SIGNIFICA QUE ES IGUAL AL DE TAMAÑO 4KB
        If Me.BlockSize = 0 Then
            Me.BlockSize = VALOR_BLOK_SIZE
        End If
        ' Any size under 1000, including 0 and negatives, becomes 4096. For example, 512 becomes
        ' 4096 while 1000 is kept.
        If Me.BlockSize < 1000 Then
            Me.BlockSize = VALOR_BLOK_SIZE
        End If
        'Por debajo al mejor no me mide bien, la mierda de la interfaz grafica gafa las alcurnuis'

        Dim myBuffer(Me.BlockSize - 1) As Byte
        Dim bytesTotales As Long
        Dim IndiceBloque As Integer


		Try
			Using miAlgoritmoCriptografia As HashAlgorithm = HashUtil2021.FabricaAlgortimoCriptografico(Me.AlgortimoCalculoHash)

                Me.TaskStatus = Tasks.TaskStatus.Running

                'Liberamos el flujo al salir.. pues sino dejamos el fichero bloqueado'
                Using myFicheroAbierto As New FileStream(Me.NombreFicheroFI.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)

                    ' Progress is measured in bytes. The file length is the 100% value.
                    Me.campoPorcentajeValor100x100Trabajo = myFicheroAbierto.Length
                    Me.campoPorcentajeTareaRealizada = 0
                    Me.campoPorcentajeTextoInformacion = "Creando el porcentaje"
                    Me.ProcentajeEvent = New PorcentajeRealizadoEventArgs(Me.campoPorcentajeTareaRealizada, _
                            Me.campoPorcentajeValor100x100Trabajo, Me.campoPorcentajeTextoInformacion)

                    bytesTotales = myFicheroAbierto.Length
                    IndiceBloque = 0

                    ' Runs only while more than one full buffer remains, so the last 1..BlockSize
                    ' bytes always go to TransformFinalBlock. With 10000 bytes and 4096-byte
                    ' blocks there are two passes, and 1808 bytes are left for the final block.
                    Do While bytesTotales - myFicheroAbierto.Position > myBuffer.Length

                        '--> El tamaño del bloque puede oscilar.. por eso lo pasamos como parametro al algoritmo'
                        myFicheroAbierto.Read(myBuffer, 0, Me.BlockSize)
                        miAlgoritmoCriptografia.TransformBlock(myBuffer, 0, Me.BlockSize, myBuffer, 0)

                        IndiceBloque += 1

                        'Control de cancelacion'
                        If Me.TokenCancelacion <> Nothing AndAlso Me.TokenCancelacion.IsCancellationRequested = True Then
                            ' Es un buen lugar para limpiar y descartar cualquier trabajo'
                            Me.TaskStatus = Tasks.TaskStatus.Canceled
                            If Progress IsNot Nothing Then
                                Me.ProcentajeEvent.Identificador = "Proceso cancelado por el usuario"
                                Progress.Report(Me.ProcentajeEvent)
                            End If

                            ' Devolvemos el control al manipulador forzado
                            Me.ValorHashCalculadoHexadecimal = "0x0000"
                            ' Cancellation is checked only after a full block, never during the
                            ' final one. Exit Sub inside the Try still runs the Finally, and the
                            ' status stays Canceled.
                            Exit Sub
                        End If

                        'Actualizamos el porcentaje'
                        If Progress IsNot Nothing Then
                            Me.campoPorcentajeTextoInformacion = String.Format(" Tratando bloque [{0,3:##0}] - Fichero [{1}]", IndiceBloque, Me.NombreFicheroFI.Name)
                            ' CLng makes the product Long. For example, 600000 blocks × 4096 =
                            ' 2,457,600,000, which is beyond Integer.
                            Me.campoPorcentajeTareaRealizada = CLng(IndiceBloque) * Me.BlockSize
                            Me.ProcentajeEvent.ValorParcial = Me.campoPorcentajeTareaRealizada
                            Me.ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
                            Progress.Report(Me.ProcentajeEvent)
                        End If
                    Loop

                    Dim bytesRestantes As Integer
                    'Final de la lectura del ficehro'
                    bytesRestantes = myFicheroAbierto.Read(myBuffer, 0, CInt(bytesTotales - myFicheroAbierto.Position))
                    miAlgoritmoCriptografia.TransformFinalBlock(myBuffer, 0, bytesRestantes)
                    'Final lectura'

                    'Una vez leido todo el fichero obtenemos su valor'
                    Dim miMatrizHashCalculada() As Byte
                    ' Hash is available only after TransformFinalBlock. The Base64 form uses
                    ' InsertLineBreaks, which wraps after 76 characters, so a 64-byte hash (88
                    ' characters) spans two lines.
                    miMatrizHashCalculada = miAlgoritmoCriptografia.Hash

                    'Convertimos a todos los formatos el caclculo realizado por si puede ser necesario en mas depuraciones'

                    'Unos formatos con "Using"
                    Using miMatrizBytesToStringHexadecimalConverter As MatrizBytesToStringHexadecimalConverter = _
                            New MatrizBytesToStringHexadecimalConverter()
                        Me.ValorHashCalculadoHexadecimal = miMatrizBytesToStringHexadecimalConverter.Convert(miMatrizHashCalculada)
                    End Using
                    Using miMatrizBytesToStringBinarioConverter As MatrizBytesToStringBinarioConverter = _
                            New MatrizBytesToStringBinarioConverter
                        Me.ValorHashCalculadoBinario = miMatrizBytesToStringBinarioConverter.Convert(miMatrizHashCalculada)
                    End Using

                    'Otros directamente'
                    Me.ValorHashCalculadoBase64 = Convert.ToBase64String(miMatrizHashCalculada, Base64FormattingOptions.InsertLineBreaks)

                    'Actualizamos el porcentaje'
                    If Progress IsNot Nothing Then
                        Me.campoPorcentajeTextoInformacion = "Terminado"
                        ' Setting the partial value to the total makes the last report read 100%
                        ' even though block counts overshoot the length.
                        Me.ProcentajeEvent.ValorParcial = Me.ProcentajeEvent.Valor100Por100
                        Me.ProcentajeEvent.Identificador = Me.campoPorcentajeTextoInformacion
                        'Refrescamos valores'
                        Progress.Report(Me.ProcentajeEvent)
                    End If

                End Using

            End Using

            Me.TaskStatus = Tasks.TaskStatus.RanToCompletion

		Catch ex As Exception
			' Every failure inside the Try is absorbed here and nothing is rethrown. Callers must
			' read TaskStatus to tell Faulted from success.
			Me.TaskStatus = Tasks.TaskStatus.Faulted
			'Taskstatus handle errors on run method, but isBusy has to be reset'
            Me.ValorHashCalculadoHexadecimal = "0x0000"
        Finally
            ' Runs on completion, on cancellation and on failure inside the Try.
            Me.IsBusy = False
        End Try

	End Sub

#End Region

#Region "Metodos miembros de la interface de commandos Sencillos"

	'Obsoleta = Not supported (but used by wpf)
	Public Event CanExecuteChanged As System.EventHandler

	''' <summary>
	''' Starts True, so the first check that finds the task not executable raises CanExecuteChanged.
	''' The event fires only when the result changes.
	''' </summary>
	Protected campoCanExecuteAnterior As Boolean = True
	''' <summary>
	''' A 0-byte file is refused, so an empty file never reaches the hashing step.
	''' </summary>
	Public Overloads Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute
		Dim existeFichero As Boolean = True
		'Validaciones de campos'
		If Me.NombreFicheroFI Is Nothing Then
			existeFichero = False
		ElseIf Me.NombreFicheroFI.Exists = False Then
			existeFichero = False
		ElseIf Me.NombreFicheroFI.Length = 0 Then
			existeFichero = False
		End If

		If Me.AlgortimoCalculoHash = HashMetodosE.None Then
			existeFichero = False
		End If


		'El 'CanExecute' puede tener como respuesta un valor que cambia sobre la marcha.
		'El evento 'CanExecuteChanged' se ofrece para informar a las fuentes de orden si las condiciones para ejecutar 
		'la orden han cambiado.
		'Indicamos en el evento es que ha actuaddo unos cambios que pueden afectar al estado del boton'
		If Object.Equals(Me.campoCanExecuteAnterior, existeFichero) = False Then
			'Situamos el valor anterior pues cambiado'
			Me.campoCanExecuteAnterior = existeFichero
			'Asi los controles que esten ligado a los commandos activaran sus botones'
			RaiseEvent CanExecuteChanged(Me, New System.EventArgs)
		End If

		Return existeFichero


    End Function

    Public Overloads Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
        ' Runs synchronously on the calling thread.
        Me.ExecuteCalculoHash()
    End Sub

#End Region

#Region "Metodos miembros de la clase padre"

    ''' <summary>
    ''' Liberamos posibles recuersos aqui.
    ''' Si teniamos procesos pendientes, los trataremos aqui
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        'Control liberacionn Multiples
        'https://msdn.microsoft.com/en-us/library/b1yfkh5e(v=vs.110).aspx
        If Not Me.IsDisposed Then
            If paramQuienMeLLama Then
                'Libero recursos que estén demoeniados acá'
                LiberarRecursosNoAdministrados()

                'Liberamos objetos administrados. objetos bien construidos para que se liberen solos'
                If Me.NombreFicheroFI IsNot Nothing Then
                    'Objeto FileInfo no tiene que liberar recursosnaitvos, lo hace NET solo'
                    Me.NombreFicheroFI = Nothing
                End If
                ' Assigning Nothing to an Integer stores 0.
                Me.BlockSize = Nothing
                Me.ValorHashCalculadoHexadecimal = Nothing
                Me.ValorHashCalculadoBinario = Nothing
                Me.ValorHashCalculadoBase64 = Nothing
                Me.AlgortimoCalculoHash = HashMetodosE.None
                ' Resetting the format to None makes ValorHash return the placeholder after
                ' disposal.
                Me.FormatoDeSalida = HashFormatoSalidaE.None

                'Llamamos al padre'
                MyBase.Dispose(True)

            Else
                'Nos liberaron sin nosotros saberlo..
                ' Recursos no administrados
                Me.LiberarRecursosNoAdministrados()

                'Los objetos que se liberan solos , no administramos nuestra memoria (liberacion automatica)
                'Los que no se liberan solos, si(inseguro)
            End If
        End If

    End Sub
#End Region

#Region "Uso de cancelacion"

    'Paralizar procesos
    '------------------

    '   Una de las cosas mas interesantes es la posibilidad de cancelar un proceso, parando su ejecucion
    'y que finalice para ello usaremos los siuguientes objecto, metodos propiedades y modos de uso


#End Region

#Region "-- Metodos y llamadas internas --"

    'Crear
    '-----

    '   se puede usar como correspondiente sbre recursoso liberable gestionado que implementa a la 
    'interface IDisposable. 

    '   Para usar IDisposable, puede usar una -instruccion using-  (en Visual Basic 2005) para 
    'simplificar el codigo para eliminar un objeto. En Visual Basic 2005. usar una instruccion USing
    'lima automaticamente los recursos de bajo nivel

    '   Basandose en el patron de dos fases, el runtime se encarga de liberar los recursos de los 
    'objetos que creo , lo cual nos facilita mucho a la hora de diseñar cuando vamos tomando
    'unos patrones de diseño en nuestras clases

    '   El metodo Dispose() contiene el codigo para liberar recursos, solo que en este estamos aqui
    'forzando su nesecidad de control, y la de liberacion sincronizada por nosotros

    Private Sub LiberarRecursosNoAdministrados()
    End Sub

#End Region

End Class
End Namespace
