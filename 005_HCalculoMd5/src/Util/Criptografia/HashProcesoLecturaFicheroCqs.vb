Option Explicit On
Option Strict Off
Option Infer On

Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020

Imports H_CalculoMd5.Util

Namespace Util.Criptografia

    ''' <summary>Trata de leer un fichero que genera un objeto de la clase HashProcesoCalculoFicheroCqsSha1
    ''' <para>Comprueba si se ha modificado, y devuelve el mismo valor hash si el calculo es confiable</para></summary>
    Public Class HashProcesoLecturaFicheroCqs
        Implements IDisposable
        Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla

#Region "Propiedades"

        Private campoTextoHashRecuperado As String
        ''' <summary>
        ''' Every failed read leaves "0x0000" here alongside an invalid result. Callers must decide
        ''' by ResultadoValidacion or the returned value, never by this text alone.
        ''' </summary>
        Public ReadOnly Property TextoHashRecuperado As String
            Get
                Return campoTextoHashRecuperado
            End Get
        End Property

        ''' <summary>donde está el campo de entrada del nombre de fichero</summary>
        Public Property NombreFicheroHashFI As FileInfo


        Private campoResultadoValidacion As ValidationResult
        Public ReadOnly Property ResultadoValidacion As ValidationResult
            Get
                Return campoResultadoValidacion
            End Get
        End Property

#End Region

#Region "Constructor"


        ''' <summary>Sólo para usar en el modo WPF/XAML</summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' The instance has no file, so CanExecute stays False until NombreFicheroHashFI is set.
        ''' </summary>
        Public Shared Function CreateNew() As HashProcesoLecturaFicheroCqs
            Return New HashProcesoLecturaFicheroCqs()
        End Function

        ''' <summary>
        ''' Same effect as New(FileInfo). The file is not checked until CanExecute or the read runs.
        ''' </summary>
        Public Shared Function Create(ByVal paramNombreFicheroHashFI As FileInfo) As HashProcesoLecturaFicheroCqs
            Return New HashProcesoLecturaFicheroCqs() With {
                .NombreFicheroHashFI = paramNombreFicheroHashFI
            }
        End Function

        Public Sub New(ByVal paramNombreFicheroHashFI As FileInfo)

            Me.New()
            Me.NombreFicheroHashFI = paramNombreFicheroHashFI

        End Sub

#End Region

#Region "Metodos para hacer el trabajo"

        ''' <summary>
        ''' Reads the whole file as UTF-8 and returns an invalid result with a message for a bad
        ''' file name, a malformed line, a control mismatch, or an exception raised inside the Try.
        ''' </summary>
        Private Function HacerElTrabajoLeerHashDeFicheroDeDisco() As ValidationResult
            Dim result As ValidationResult = ValidationResult.ValidResult

            ' Estructura:
            ' [Nostromo.hash]
            ' Huella 0 [268173278658CB2BF3E6CFAAF7227BCE91F73806]h
            ' Control 0 [1100000101]

            ' Estructura:
            ' [Alien.MD5Hash]
            ' Huella 0 [DC45FA4A96EC3ED3C4013E26113CF25EC48EE156]h
            ' Control 0 [1100000101]

            ' leer el fichero
            ' analizarlo
            ' comprobar que el control paranoico es correcto
            ' con la lista de modificados

            If Not Me.CanExecute Then
                ' con poner esto en el Set del la propiedad ya debería ser suficiente
                result = New ValidationResult(False, "Problemas con el nombre (FI) del fichero" & Environment.NewLine & "O bien, es NULL, o bien no existe, o bien esta vacío")
                campoTextoHashRecuperado = "0x0000"
                campoResultadoValidacion = result
                Return result
            End If

            Try
                Dim auxCadenaEntrada As String

                ' FileShare.Read fails if another process holds the file open for writing; that
                ' failure ends in the Catch below.
                Using fileStream As New FileStream(Me.NombreFicheroHashFI.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using sr As New StreamReader(fileStream, Encoding.UTF8)
                        auxCadenaEntrada = sr.ReadToEnd()
                    End Using
                End Using

                Using strEnumerable As Dll_Wpf_UC_Libreria_2020.Util.Enumerable.CadenaToLineasEnumerable = New Dll_Wpf_UC_Libreria_2020.Util.Enumerable.CadenaToLineasEnumerable(auxCadenaEntrada)

                    Dim auxTieneHuella As Boolean = False
                    Dim auxControlParanoicoRecuperado As String = String.Empty
                    Dim auxControlParanoicoCalculado As String = String.Empty


                    Dim myIEnumString As IEnumerator(Of String) = strEnumerable.GetEnumeratorOfString


                    ' In a one-line file there is no Control line, so no control comparison runs
                    ' in this branch. A trailing "h" is dropped and the rest is taken as the hash,
                    ' e.g. "ABCh" gives "ABC".
                    If strEnumerable.Count = 1 Then
                        '
                        ' Si sólo hay una línea con el contenido de un hash
                        ' el control paranoico es la longitud de este hash
                        '
                        myIEnumString.MoveNext()
                        campoTextoHashRecuperado = myIEnumString.Current
                        If campoTextoHashRecuperado.EndsWith("h") Then
                            campoTextoHashRecuperado = TextoHashRecuperado.Remove(TextoHashRecuperado.Length - 1, 1)
                        End If
                        result = New ValidationResult(True, TextoHashRecuperado)
                        auxTieneHuella = True

                    Else
                        '
                        ' Si hay varias líneas, debo buscar que línea contine el valor HASH
                        ' y como control, el Control Paranoico
                        '
                        Dim auxIndex As Integer = 0
                        Dim auxCadenaHash As String = String.Empty
                        ' Lines are scanned until the first one holding "Huella ". IndexOf is
                        ' case-sensitive, so a line with lowercase "huella" is passed over. Every
                        ' line read, including the fingerprint line, adds to auxIndex.
                        While myIEnumString.MoveNext
                            auxCadenaHash = myIEnumString.Current
                            auxIndex += auxCadenaHash.Length
                            ' The 2 counts a two-character line break (CR LF) per line. This
                            ' matches the writer's StringWriter text, where each WriteLine ends in
                            ' Environment.NewLine. Example: lines of 15 and 52 characters give 17
                            ' + 54 = 71.
                            auxIndex += 2

                            Dim auxPosicion As Integer = auxCadenaHash.IndexOf("Huella ")

                            If auxPosicion >= 0 Then
                                ' The first "[" on the line is taken, so the text before the value
                                ' must not contain one.
                                auxPosicion = auxCadenaHash.IndexOf("[")
                                If auxPosicion < 0 Then
                                    ' <--Problemas
                                    result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "La cadena con la huella digital carece del corchete de apertura")
                                    campoTextoHashRecuperado = "0x0000"
                                    Exit While
                                Else
                                    campoTextoHashRecuperado = auxCadenaHash.Substring(auxPosicion + 1)
                                    If Not campoTextoHashRecuperado.EndsWith("]") Then
                                        ' <--Problemas
                                        result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "La cadena con la huella digital carece del corchete de cierre")
                                        campoTextoHashRecuperado = "0x0000"
                                        Exit While

                                    Else
                                        campoTextoHashRecuperado = TextoHashRecuperado.Remove(TextoHashRecuperado.Length - 1, 1)
                                        auxTieneHuella = True
                                    End If
                                End If

                                ' The Control line must come directly after the fingerprint line.
                                ' It is not added to auxIndex, so the count covers the text up to
                                ' and including the fingerprint line only.
                                myIEnumString.MoveNext()
                                auxCadenaHash = myIEnumString.Current
                                auxPosicion = auxCadenaHash.IndexOf("Control ")
                                If auxPosicion < 0 Then
                                    ' <--Problemas
                                    result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "No puedo leer la cadena (Control Paranoico)")
                                    campoTextoHashRecuperado = "0x0000"
                                    Exit While
                                End If
                                auxPosicion = auxCadenaHash.IndexOf("[")
                                If auxPosicion < 0 Then
                                    ' <--Problemas
                                    result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "La cadena Control Paranoico carece del corchete de apertura")
                                    campoTextoHashRecuperado = "0x0000"
                                    Exit While
                                Else
                                    auxControlParanoicoRecuperado = auxCadenaHash.Substring(auxPosicion + 1)
                                    If Not auxControlParanoicoRecuperado.EndsWith("]") Then
                                        ' <--Problemas
                                        result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "La cadena Control Paranoico carece del corchete de cierre")
                                        campoTextoHashRecuperado = "0x0000"
                                        Exit While
                                    Else
                                        auxControlParanoicoRecuperado = auxControlParanoicoRecuperado.Remove(auxControlParanoicoRecuperado.Length - 1, 1)
                                        result = New ValidationResult(True, TextoHashRecuperado)
                                    End If
                                End If
                                ' Only the first fingerprint line is used, and lines after its
                                ' Control line are never read.
                                Exit While
                            End If
                        End While

                        '
                        ' Si ha encontrado la huella digit, debo comprobar el control paranoico
                        '
                        If auxTieneHuella Then

                            Dim auxIndexRecuperado As Decimal


                            ' The check compares the two binary texts exactly. The decimal value
                            ' from ConvertBack only appears in the mismatch message.
                            Using objBinarioConverter As New Util.Conversiones.DecimalToStringBinarioConverter
                                '
                                auxControlParanoicoCalculado = objBinarioConverter.Convert(auxIndex)
                                auxIndexRecuperado = objBinarioConverter.ConvertBack(auxControlParanoicoRecuperado)

                            End Using


                            ' Comprobar el valo umérico, 
                            ' el string binario
                            ' con el recuperador del fichero

                            If Not String.Equals(auxControlParanoicoCalculado, auxControlParanoicoRecuperado) Then
                                Dim auxStr As String
                                Using sw As New StringWriter
                                    sw.WriteLine(" Fichero....- [{0,10}] - [{1,5}]", auxControlParanoicoRecuperado, auxIndexRecuperado)
                                    sw.WriteLine(" Contados...- [{0,10}] - [{1,5}]", auxControlParanoicoCalculado, auxIndex)
                                    ' A positive difference means the stored control is larger
                                    ' than the count, so fewer characters now lead up to the
                                    ' fingerprint than when the file was written. A negative
                                    ' difference means characters were added.
                                    sw.WriteLine(" Diferencia - [{0,10}] - [{1,5}]", "", auxIndexRecuperado - auxIndex)
                                    sw.WriteLine(" El Fichero ha sido modificado")
                                    sw.WriteLine(" El fichero no ofrece confianza, ha sido modificado")

                                    sw.Flush()
                                    auxStr = sw.ToString
                                End Using

                                result = New ValidationResult(False, auxStr)
                                campoTextoHashRecuperado = "0x0000"
                            End If
                        ElseIf result.IsValid Then
                            ' Sin línea "Huella ", el texto entero sin sus saltos de línea es el
                            ' hash: el Base64 de un SHA-512 (88 caracteres) se graba en dos líneas.
                            campoTextoHashRecuperado = auxCadenaEntrada.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)
                            result = New ValidationResult(True, TextoHashRecuperado)
                        Else
                            ' No hay huella digital
                            result = New ValidationResult(False, "Formato del fichero incorrecto " & Environment.NewLine & "La cadena con la huella digital no existe")
                            campoTextoHashRecuperado = "0x0000"
                        End If

                    End If

                End Using

            Catch ex As Exception
                ' Any I/O, format or conversion exception becomes an invalid result carrying only
                ' ex.Message, and the stack trace is not kept.
                result = New ValidationResult(False, ex.Message)
                campoTextoHashRecuperado = "0x0000"
            End Try

            campoResultadoValidacion = result


            Return result
        End Function

#End Region

#Region "Miembros de ICommando y del Interface y de PropertyChanged"

        ''' <summary>Se lanza cuando cambia el valor que devuelve CanExecute</summary>
        Public Event CanExecuteChanged As EventHandler

        '''<summary>OJO al: Microsoft: La intención de los eventos es permitir que varios objetos z escuchen un evento enumerando sus delegados y controladores de eventos..
        ''' Por tanto no debo llamar a EventoExterno omás de una vez</summary>
        Protected Friend Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CanExecuteChanged(sender, e)
        End Sub

        Protected Friend Sub OnCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, New EventArgs)
        End Sub

        Private campoCanExecuteAnterior As Boolean = True
        ''' <summary>
        ''' Returns False when no file is set, the file does not exist, or it has zero bytes.
        ''' FileInfo caches Exists and Length after the first query, so later changes on disk go
        ''' unseen until Refresh is called. Calling this also raises CanExecuteChanged whenever the
        ''' value differs from the last call. The stored value starts True, so the first call on a
        ''' missing file raises the event.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.CanExecute
            Dim auxCanExecute As Boolean = True

            ' <-- COmprubeas las condiciones para que se pueda lanzar el evento

            If Me.NombreFicheroHashFI Is Nothing OrElse Not Me.NombreFicheroHashFI.Exists OrElse Me.NombreFicheroHashFI.Length = 0 Then
                auxCanExecute = False
            End If

            If Not Object.Equals(campoCanExecuteAnterior, auxCanExecute) Then
                campoCanExecuteAnterior = auxCanExecute
                Me.OnCanExecuteChanged()
            End If
            Return auxCanExecute
        End Function

        ''' <summary>
        ''' The result is discarded; read ResultadoValidacion and TextoHashRecuperado afterwards.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla.ExecuteTrabajo
            Me.HacerElTrabajoLeerHashDeFicheroDeDisco()
        End Sub

#End Region

#Region "Implementacion de IDisposable"

        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property
        ''' <summary>El llamante inicial llama a esta rutina con valor parametro a true</summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The flag makes repeated Dispose calls do nothing.
            If Not Me.campoDisposedValue Then

                If paramQuienMeLLama Then
                    '
                    ' Si llama quien se supone que debe llamar.
                    ' Libera recursos Administrados y NO Administrados
                    '

                    ' Libera todos los recursos subordinados que poseen.
                    campoDisposedValue = True

                    LiberarRecursosNoAdministrados()

                    If Me.NombreFicheroHashFI IsNot Nothing Then
                        ' After this CanExecute returns False, so a read on a disposed object
                        ' returns the invalid "0x0000" result.
                        Me.NombreFicheroHashFI = Nothing
                    End If

                    campoTextoHashRecuperado = Nothing
                    campoResultadoValidacion = Nothing

                Else
                    '
                    ' Si llama GC/Destructor
                    ' GC ha llamado al destructor por tanto soló liberará recursos de bajo nivel
                    ' libera recursos de bajo nivel, por no tanto solo llamo al código de bajo nivel
                    LiberarRecursosNoAdministrados()

                End If
            End If
        End Sub

        Private Sub LiberarRecursosNoAdministrados()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            '' NO cambie este código.  Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

    End Class

End Namespace
