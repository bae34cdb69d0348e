Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports H_CalculoMd5.Util.Conversiones

Namespace Util.Criptografia
''' <summary>
''' Representa la INFORMACION que nos permite trabajar con su VALOR HASH y definición del mismo. <br/>
''' Su metodo de trabajo lo convierte en un elemento no-thread-safe <br/>
''' </summary>
Public Class HashDeUnaCadenaCqs2021
    Implements IDisposable


    ''' <summary>
    ''' Base16 formato legible por humano que representa el Valor HASH calculado [0x0000] -- [0xFFFF].<br/>
    ''' Ver: ValorHashCalculadoHexadecimal que esta codificado en Base16 Hexadecimal.
    ''' </summary>
    Public Property ValorHashCalculadoHexadecimal As String

    ''' <summary>
    ''' Base2 formato legible por humano que representa el Valor HASH <br/>
    ''' calculado [0x0000] -- [0xFFFF] oculpa menos espacio de almacemaniento que hexadecimal para la información que apunta.
    ''' </summary>
    Public Property ValorHashCalculadoBinario As String

    ''' <summary>
    ''' Base64 formato legible por humano que representa el Valor HASH calculado [1000] -- [A,c,/,X,=] -- [A,c,/,X,=]
    ''' </summary>
    Public Property ValorHashCalculadoBase64 As String

    ''' <summary>
    ''' Valor original de la Cadeda de la que calculamos su Valor 'HASH'
    ''' </summary>
    Public Property CadenaOriginalDeLaQueCalculaSuValorHash As String

    ''' <summary>
    ''' Identifica el algoritmo con el que se calcula el valor Hash de una Cadena.
    ''' </summary>
    Public Property AlgortimoCalculoHash As HashMetodosE

    ''' <summary>
    ''' Almacena el identificador del formato de salida del algoritmo con el que se calcula el valor Hash de una Cadena.
    ''' </summary>
    Public Property FormatoDeSalida As HashFormatoSalidaE


    ''' <summary>
    ''' Creador de nueva instancia de HashDeUnaCadenaCqs2021 que facilita la creación en una línea IL.
    ''' </summary>
    ''' <returns>HashDeUnaCadenaCqs2021</returns>
    Public Shared Function CreateNew() As HashDeUnaCadenaCqs2021
        ' The parameterless constructor is Protected, so outside callers get a default instance
        ' only through this method: blank text, algorithm None.
        Return New HashDeUnaCadenaCqs2021
    End Function


    ''' <summary>
    ''' Constructor vacío para cumplir con DI3 ( base64FormattingOptions y el false ya no es necesario )
    ''' </summary>
    Protected Sub New()
        '/ Establece un valor por defecto.
        '/ Muy util cuando tenemos valores por defecto que dejamos sin cambiar. 
        Me.ValorHashCalculadoHexadecimal = "0x0000"
        ' The "0x0000" text marks "not calculated" in all three formats, not an encoded value.
        ' ExecuteCalculoHash and ToInforme repeat the same literal, so all places must change
        ' together.
        Me.ValorHashCalculadoBinario = "0x0000"
        Me.ValorHashCalculadoBase64 = "0x0000"
        Me.CadenaOriginalDeLaQueCalculaSuValorHash = String.Empty
        Me.AlgortimoCalculoHash = HashMetodosE.None
        Me.FormatoDeSalida = HashFormatoSalidaE.Hexadecimal_Base16
    End Sub


    ''' <summary>
    ''' Constructor "llave" que permite establecer el Valor de la Cadeda de la que calculamos su Valor 'HASH', 
    ''' así como el <see cref="AlgortimoCalculoHash"/> que se desea utilizar.
    ''' </summary>
    ''' <param name="paramCadenaDeLaQueCalculaSuValorHash">Valor de la cadena de la que se desea obtener su Valor HASH.</param>
    ''' <param name="paramAlgortimoCalculoHash"> Valor del <see cref="AlgortimoCalculoHash"/> que nos insdica el algoritmo de cripgrafia que se desea utilizar.</param>
    Public Sub New(ByVal paramCadenaDeLaQueCalculaSuValorHash As String, ByVal paramAlgortimoCalculoHash As HashMetodosE)
        ' The defaults run first, so this constructor leaves the output format as
        ' Hexadecimal_Base16 and every hash field as "0x0000".
        MyClass.New()
        Me.CadenaOriginalDeLaQueCalculaSuValorHash = paramCadenaDeLaQueCalculaSuValorHash
        Me.AlgortimoCalculoHash = paramAlgortimoCalculoHash
    End Sub


    ''' <summary>
    ''' Procedimiento que calcula el valor Hash de la Cadena. «No thread Safe»<br/>
    ''' Usando su propiedad <see cref="CadenaOriginalDeLaQueCalculaSuValorHash"/>
    ''' </summary>
    Private Sub ExecuteCalculoHash()
        '/ Validación de parámetros de entrada.
        '/
        If (String.IsNullOrWhiteSpace(Me.CadenaOriginalDeLaQueCalculaSuValorHash)) Then
            ' Null, empty or whitespace-only text resets all three outputs to the "0x0000"
            ' placeholder. This overwrites any earlier hash instead of hashing blanks.
            Me.ValorHashCalculadoHexadecimal = "0x0000"
            Me.ValorHashCalculadoBinario = "0x0000"
            Me.ValorHashCalculadoBase64 = "0x0000"
            Exit Sub
        End If

        '/ Actúa
        '/ Crea y encapsula en el objeto que debe liberar todos los recursos no administrados.
        '/ Garantizando su liberación independientemente de cualquier excepción.
        '/
        '/ Select-Case de Inicialización del objeto según la elección del usuario.
        '/ Doc: https://msdn.microsoft.com/en-us/library/6z0ttwya.aspx
        '/ Api: https://msdn.microsoft.com/en-us/library/aa352544(v=vs.110).aspx
        '/ Buena práctica: Uso de Using para Liberar Objetos. https://msdn.microsoft.com/en-us/library/yh598w02.aspx
        Using mObjetoHashGeneradorDeValores As HashAlgorithm = HashUtil2021.FabricaAlgortimoCriptografico(Me.AlgortimoCalculoHash)

            '/ Enumera los caracteres de la cadena para ponerlos como 
            '/ entrada al objeto que calcula el valor hash
            '/
            Dim carArray As Char() = Me.CadenaOriginalDeLaQueCalculaSuValorHash.ToCharArray()

            '/ Codifica y serializa la cadena para poder ser ponderada
            '/ (pesada) su información como varios elelmento de la matriz.
            '/
            Dim mCodecSerializadorCadena As Byte() = System.Text.Encoding.UTF8.GetBytes(carArray)

            '/  Calcula las propiedades Hash del objeto que calcula el valor hash
            '/  Recogemos el parámetro Hash que se nos solicita y lo 
            '/  codificamos para poder entregarlo a quien lo necesitara.
            '/
            Dim myHash As Byte() = mObjetoHashGeneradorDeValores.ComputeHash(mCodecSerializadorCadena)

            ' The hash covers the UTF-8 bytes, so "abc" hashes 3 bytes while "ñ" hashes 2. The
            ' same text in another encoding gives a different hash. Each converter is disposed as
            ' soon as its string is produced.
            Using mMatrezBytesToStringHexaConverter As New MatrizBytesToStringHexadecimalConverter()
                Me.ValorHashCalculadoHexadecimal = mMatrezBytesToStringHexaConverter.Convert(myHash)
            End Using
            Using mMatrezBytesToStringBinarioConverter As New MatrizBytesToStringBinarioConverter()
                Me.ValorHashCalculadoBinario = mMatrezBytesToStringBinarioConverter.Convert(myHash)
            End Using
            ' InsertLineBreaks splits the Base64 text every 76 characters. A 16-byte hash gives 24
            ' characters on one line, but a 64-byte hash gives 88 characters and gets a line
            ' break.
            Me.ValorHashCalculadoBase64 = System.Convert.ToBase64String(myHash, Base64FormattingOptions.InsertLineBreaks)

        End Using
    End Sub


    ''' <summary>
    ''' Método creador de informes que liquida la información del TRABAJO realizado + AYUDA 
    ''' </summary>
    ''' <returns>Informe final que recoge los datos obtenidos.</returns>
    Protected Friend Function ToInforme() As String
        Using mStringWriter As New StringWriter(CultureInfo.CurrentCulture)
            ' The parts are year/month/day, each padded to two digits, so 5 prints as "05" and the
            ' year keeps four digits. DateTime.UtcNow is read once and used for every part.
            Dim ahoraUTC As DateTime = DateTime.UtcNow
            Dim fechaUTC As String = String.Format("{0,2:00}/{1,2:00}/{2,2:00} {3,2:00}:{4,2:00}:{5,2:00} Z",
                                                   ahoraUTC.Year,
                                                   ahoraUTC.Month,
                                                   ahoraUTC.Day,
                                                   ahoraUTC.Hour,
                                                   ahoraUTC.Minute,
                                                   ahoraUTC.Second
            )

            '/ Escribe cabecera
            mStringWriter.WriteLine()
            mStringWriter.WriteLine("------------------------------------------")
            mStringWriter.WriteLine("Calculo del valor Hash de una Cadena ")
            mStringWriter.WriteLine(" {0,-18} [{1}]", "Fecha UTC.......:", fechaUTC)
            mStringWriter.WriteLine(" {0,-18} [{1}]", "Fecha local.....:", DateTime.Now.ToString("F"))
            mStringWriter.WriteLine("------------------------------------------")
            mStringWriter.WriteLine()

            '/ Escribe la información del algoritmo y del valor Hash calculado.
            '/
            Select Case Me.AlgortimoCalculoHash
                ' The algorithm is checked before the text. With None the report says the
                ' algorithm is undefined even when the text is also blank.
                Case HashMetodosE.None
                    mStringWriter.WriteLine("El algoritmo criptográfico no esta definido")
                    mStringWriter.WriteLine("No se puede calcular su valor Hash")
                    mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash algoritmo..:", Me.AlgortimoCalculoHash.ToString())
                    mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", "0x0000")

                Case Else
                    If (String.IsNullOrWhiteSpace(Me.CadenaOriginalDeLaQueCalculaSuValorHash)) Then
                        mStringWriter.WriteLine("Cadena con valor NULL, Empty, O WhiteSpace")
                        mStringWriter.WriteLine("No se puede calcular su valor Hash")
                        mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash algoritmo..:", Me.AlgortimoCalculoHash.ToString())
                        mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", "0x0000")
                    Else
                        ' Length counts UTF-16 characters, not hashed bytes. "ñ" counts 1 here but
                        ' contributes 2 UTF-8 bytes to the hash.
                        mStringWriter.WriteLine(" {0,-18} [{1}] caracteres.", "Cadena tamaño ..:", Me.CadenaOriginalDeLaQueCalculaSuValorHash.Length)
                        mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash algoritmo.......:", Me.AlgortimoCalculoHash.ToString())
                        mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash formato salida..:", Me.FormatoDeSalida.ToString())
                        Select Case Me.FormatoDeSalida
                            Case HashFormatoSalidaE.None
                                ' A None output format falls back to the hexadecimal value.
                                mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", Me.ValorHashCalculadoHexadecimal)
                            Case HashFormatoSalidaE.Hexadecimal_Base16
                                mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", Me.ValorHashCalculadoHexadecimal)
                            Case HashFormatoSalidaE.Binario
                                mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", Me.ValorHashCalculadoBinario)
                            Case HashFormatoSalidaE.Base64
                                mStringWriter.WriteLine(" {0,-18} [{1}]", "Hash valor......:", Me.ValorHashCalculadoBase64)
                            Case Else
                                ' Any enum value not listed above stops the report. The writer is
                                ' still disposed by the Using block.
                                Throw New System.ArgumentOutOfRangeException("FormatoDeSalida", Me.FormatoDeSalida, "Problemas de valores de la enumeración. modificada sin actualizar este código")
                        End Select

                    End If
            End Select

            '/ Escribe pié.
            mStringWriter.WriteLine(" {0,-18} ", " ' / Eof informe  ")
            mStringWriter.WriteLine("------------------------------------------")
            mStringWriter.Flush()

            '/ Salida y Liberación de Recursos.
            Return mStringWriter.ToString()
        End Using
    End Function


#Region "Comprobación y ejecución del cálculo"


    ''' <summary>
    ''' Se produce cuando cambia el resultado de <see cref="CanExecute"/>.
    ''' </summary>
    Public Event CanExecuteChanged As EventHandler

    ''' <summary>
    ''' This starts as True, so the first CanExecute call with text raises nothing. The first call
    ''' with blank text raises CanExecuteChanged.
    ''' </summary>
    Protected campoCanExecuteAnterior As Boolean = True

    ''' <summary>
    ''' Indica si hay una cadena de la que calcular su valor Hash.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function CanExecute() As Boolean
        '/ OraculoTriCabeza
        Dim myResultado As Boolean = True

        '/
        '/ RULE OF SIMPLIFY
        '/ #101 : Si la cadena no tiene valor contenido nada que evaluar.
        '/
        If (String.IsNullOrWhiteSpace(Me.CadenaOriginalDeLaQueCalculaSuValorHash)) Then
            ' This uses the same blank test as ExecuteCalculoHash, so CanExecute is False exactly
            ' when execution would only produce placeholders.
            myResultado = False
        End If

        '/
        '/ Actualiza el estado sí y solo sí cambia, y lo notifica con su evento.
        '/
        If Not Equals(Me.campoCanExecuteAnterior, myResultado) Then
            ' The stored state changes before the event is raised. A handler that calls CanExecute
            ' again sees no change and does not raise it a second time.
            Me.campoCanExecuteAnterior = myResultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return myResultado
    End Function

    ''' <summary>
    ''' This does not check CanExecute first. Blank text yields placeholders, not an exception.
    ''' </summary>
    Public Sub ExecuteTrabajo()

        '/ Actua
        '/ Documentación APIS:
        '/ Pueden permitir metodos tipados y sobrecarga para obtener el TRABAJO SOLICITADO 
        '/
        Call Me.ExecuteCalculoHash()

    End Sub

#End Region

#Region "Implementeción de la Interface IDisposable y del Borrador de Carbon o Patrón Disposable"


    ''' <summary>
    ''' Referencia de estado para saber que ya se ha llamado a Dispose desde el punto-de-partida "desde-el-host" <br/>
    ''' o desde el lateral "desde-un-Finalizador"
    ''' </summary>
    ''' <remarks>
    ''' El diseño original insistían es que se creará <c>Private</c> y se le llamará <c>Disposed</c>
    ''' </remarks>
    Private campoDisposedValue As Boolean

    ''' <summary>
    ''' Devuelve el estado de liberación de recursos de la instancia 
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return Me.campoDisposedValue
        End Get
    End Property


    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If (Not Me.campoDisposedValue) Then
            If (paramQuienMeLLama) Then
                ' The flag is set before any release work, so a later or re-entrant Dispose call
                ' does nothing.
                Me.campoDisposedValue = True

                Call LiberarRecursosNoAdministrados()

                '/ Liberor Los Recursos Administrados
                Me.ValorHashCalculadoHexadecimal = Nothing
                Me.ValorHashCalculadoBinario = Nothing
                Me.ValorHashCalculadoBase64 = Nothing
                Me.CadenaOriginalDeLaQueCalculaSuValorHash = Nothing
                Me.AlgortimoCalculoHash = HashMetodosE.None
                ' After disposal the algorithm is None, so ToInforme reports an undefined
                ' algorithm and CanExecute returns False.
                Me.FormatoDeSalida = HashFormatoSalidaE.None

            Else    ' llamado por el recolector de basura (Finalizador) para liberor sólo recursos "NO AMNEJADOS".
                ' The False path, documented as the finalizer call, touches only unmanaged
                ' resources and leaves the properties as they are.
                Call LiberarRecursosNoAdministrados()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is empty, yet both Dispose paths call it.
    ''' </summary>
    Private Sub LiberarRecursosNoAdministrados()
    End Sub

    ' Visual Basic adicionó este código para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        '/ No cambie este código. Ponga el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Call Dispose(True)
        ' The managed cleanup has already run through Dispose(True), so finalization is suppressed
        ' for this instance.
        System.GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
End Namespace
