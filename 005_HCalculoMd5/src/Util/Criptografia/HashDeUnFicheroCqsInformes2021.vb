' Sends the result of a completed hash-calculation task to up to three optional outputs: the
' clipboard, a text report file, and a file holding only the hash value. Each public HacerLaTarea
' method passes one Boolean flag and the held task object to a shared helper. The helper acts only
' when the flag is True, the object exists and its TaskStatus is RanToCompletion. The task's
' FormatoDeSalida picks which hash string is copied or saved, while the report always shows the
' hex value. File outputs propose a name through a save dialog and write only if the user
' confirms, and callers must set the flags before calling the methods, since Dispose resets them
' to False.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO
Imports System.Text
Imports System.Threading.Tasks

Namespace Util.Criptografia

    ''' <summary>Genera salidas con informes sobre el cálculo del algoritmo Hash</summary>
    Public Class HashDeUnFicheroCqsInformes2021
        Implements IDisposable

#Region "Propiedades de control de los campos"

        ''' <summary>Será True si quiero copiar el HashCalculado en porta papeles</summary>
        ''' <remarks>Es preferible que se haga fuera disparando un evento</remarks>
        Public Property SeCopiaElValorHashEnElPortapapeles As Boolean

        ''' <summary>Si TRUE, se pide el nombre para escribir las estadísticas de la operación</summary>
        Public Property SeGrabaUnInformeEnUnFichero As Boolean

        ''' <summary>Si TRUE, se pide el nombre para escribir un fichero con el valor del Hash</summary>
        Public Property SeGrabaElvalorHashEnUnFichero As Boolean


        '''<summary>Tiene la variable que me ha pasado la interfaz de usuario</summary>''
        Private ReadOnly Property ObjetoContenido As HashDeUnFicheroCqsTask2021

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Reachable only through Me.New in the public constructor or from a derived class, so
        ''' every instance starts with all three outputs switched off.
        ''' </summary>
        Protected Sub New()

            SeCopiaElValorHashEnElPortapapeles = False
            SeGrabaUnInformeEnUnFichero = False
            SeGrabaElvalorHashEnUnFichero = False


            SeCopiaElValorHashEnElPortapapeles = False
            SeGrabaElvalorHashEnUnFichero = False
            SeGrabaUnInformeEnUnFichero = False

            ' Writes the backing field directly because ObjetoContenido is ReadOnly.
            _ObjetoContenido = Nothing

        End Sub

        ''' <summary>
        ''' Keeps a new HashDeUnFicheroCqsTask2021 built from the argument rather than the argument
        ''' itself, and that new instance is the one Dispose later disposes.
        ''' </summary>
        Public Sub New(ByVal paramObjetoContenido As HashDeUnFicheroCqsTask2021)
            Me.New()
            _ObjetoContenido = New HashDeUnFicheroCqsTask2021(paramObjetoContenido)
        End Sub

#End Region

#Region "Métodos para hacer el trabajo"

#Region "Métodos relaciones con Portapapeles"

        Public Sub HacerLaTareaCopiarElValorHashEnPortapapeles()
            ' Does nothing unless SeCopiaElValorHashEnElPortapapeles was set to True beforehand.
            AuxiliarTaskCopiarPortapapeles(SeCopiaElValorHashEnElPortapapeles, ObjetoContenido)
        End Sub

        ''' <summary>
        ''' Shared, so it depends only on its two parameters and not on the instance state.
        ''' </summary>
        Private Shared Sub AuxiliarTaskCopiarPortapapeles(ByVal paramCopiarEnPortapepeles As Boolean, ByVal paramObjDatosParaTask As HashDeUnFicheroCqsTask2021)

            ' --- Todo mal
            If paramCopiarEnPortapepeles = False Then
                Exit Sub
            End If
            If paramObjDatosParaTask Is Nothing Then
                Exit Sub
            End If
            ' A task that faulted, was cancelled or is still running has no usable hash, so
            ' nothing is copied.
            If paramObjDatosParaTask.TaskStatus <> TaskStatus.RanToCompletion Then
                Exit Sub
            End If


            ' --- Todo perfecto.  

            If paramCopiarEnPortapepeles Then

                ' System.Windows.Clipboard must be used from an STA thread such as the WPF UI
                ' thread, so this method is expected to be called from there.
                Try
                    Select Case paramObjDatosParaTask.FormatoDeSalida
                        ' None falls back to the hexadecimal text, the same as Hexadecimal_Base16.
                        Case HashFormatoSalidaE.None
                            System.Windows.Clipboard.Clear()
                            System.Windows.Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoHexadecimal)

                        Case HashFormatoSalidaE.Hexadecimal_Base16
                            System.Windows.Clipboard.Clear()
                            System.Windows.Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoHexadecimal)

                        Case HashFormatoSalidaE.Binario
                            System.Windows.Clipboard.Clear()
                            System.Windows.Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoBinario)

                        Case HashFormatoSalidaE.Base64
                            System.Windows.Clipboard.Clear()
                            System.Windows.Clipboard.SetText(paramObjDatosParaTask.ValorHashCalculadoBase64)

                        ' Reached only if HashFormatoSalidaE gains a value that this Select does
                        ' not handle; the exception reaches the caller.
                        Case Else
                            Throw New ArgumentOutOfRangeException("auxFormatoSalida", paramObjDatosParaTask.FormatoDeSalida, "Problemas de valores de la enumeración. Ha sido modificada sin actualizar este código")
                    End Select

                Catch ex As Exception
                    ' Any exception, including clipboard errors and the range error above, reaches
                    ' the caller unchanged.
                    Throw
                End Try
            End If

        End Sub

#End Region

#Region "Métodos relacionados con Crear un informe del calculo del Hash"

        Public Sub HacerLaTareaSaveInformeEnFichero()

            ' Does nothing unless SeGrabaUnInformeEnUnFichero was set to True beforehand.
            AuxiliarTaskEscribirInforme(SeGrabaUnInformeEnUnFichero, ObjetoContenido)

        End Sub

        Private Shared Sub AuxiliarTaskEscribirInforme(ByVal paramGrabarUnInformeDeLosValoresCalculados As Boolean, ByVal paramObjDatosParaTask As HashDeUnFicheroCqsTask2021)

            ' Permito esta inversión de condición porque es más claro tal como está escrito, y más fácil de verificar:

            ' --- Todo mal
            If paramGrabarUnInformeDeLosValoresCalculados = False Then
                Exit Sub
            End If
            If paramObjDatosParaTask Is Nothing Then
                Exit Sub
            End If
            ' Without a completed task the report would have no file size or hash to show, so it
            ' is not built.
            If paramObjDatosParaTask.TaskStatus <> TaskStatus.RanToCompletion Then
                Exit Sub
            End If

            ' --- Todo perfecto.  
            If paramGrabarUnInformeDeLosValoresCalculados Then

                Try
                    Dim auxSeparador As String = ""
                    ' Fixed label width; each label is padded with dots up to 26 characters, so
                    ' the values line up in one column.
                    Dim auxPadding As Integer = 26 ' el más largo
                    Dim auxPaddingCharacter As Char = "."c
                    ' Builds the format "' {0,-26}: [{1}]" so every data line looks like "'
                    ' Label......: [value]".
                    Dim auxStr As String = "' {0,-" & auxPadding.ToString & "}: [{1}]"
                    Dim auxCadenaInformeSalida As String = String.Empty

                    Using auxSW As StringWriter = New StringWriter
                        auxSW.WriteLine("'")
                        auxSW.WriteLine("' -----------------------------------------------")
                        auxSW.WriteLine("' HerramientaHash (2022) ")
                        auxSW.WriteLine("'")
                        auxSW.WriteLine("URL para descarga de la herramienta:")
                        auxSW.WriteLine("' [{0}]", "http://herramientas.example/Md5/HuellaDigitalMd5Hash.html")
                        auxSW.WriteLine("'")
                        auxSW.WriteLine("' Cálculo de la huella digital de un fichero")

                        Dim auxIso8601FechasMasHorasCompleta As New Dll_Wpf_UC_Libreria_2020.Util.Fechas.Iso8601FechasMasHorasCompleta
                        auxSW.WriteLine("' Fecha del calculo: ")
                        ' Worked example: "Fecha UTC" has 9 characters, so PadRight adds 17 dots
                        ' to reach 26, and the {0,-26} alignment then adds no spaces.
                        auxSW.WriteLine(auxStr, "Fecha UTC".PadRight(auxPadding, auxPaddingCharacter), auxIso8601FechasMasHorasCompleta.FechaCompletaUtcFormatoExtendido(Date.UtcNow))
                        auxSW.WriteLine(auxStr, "Fecha local".PadRight(auxPadding, auxPaddingCharacter), Date.Now.ToLongDateString + " " + Date.Now.ToShortTimeString)
                        auxSW.WriteLine("'")
                        ' el auxPaddingCharacter se puede cambiar por un caracter de tabulación (o una cadena)
                        auxSW.WriteLine(auxStr, "Nombre fichero".PadRight(auxPadding, auxPaddingCharacter), paramObjDatosParaTask.NombreFicheroFI.Name)
                        ' FileInfo.Length reads the hashed file's size from disk at report time,
                        ' and it throws if that file no longer exists, which the Catch below
                        ' passes on.
                        auxSW.WriteLine(auxStr, "Tamaño en bytes".PadRight(auxPadding, auxPaddingCharacter), paramObjDatosParaTask.NombreFicheroFI.Length)
                        auxSW.WriteLine(auxStr, "Algoritmo criptográfico".PadRight(auxPadding, auxPaddingCharacter), paramObjDatosParaTask.AlgortimoCalculoHash)
                        ' The report always records the hex value, whatever FormatoDeSalida says.
                        auxSW.WriteLine(auxStr, "Huella digital (Hex)".PadRight(auxPadding, auxPaddingCharacter), paramObjDatosParaTask.ValorHashCalculadoHexadecimal)
                        auxSW.Flush()

                        ' Snapshot of everything written so far, including the line break after
                        ' the Huella line, which is what the control value measures.
                        Dim auxTexto As String = auxSW.ToString
                        ' The control number is the character count of the report up to this
                        ' point. HashProcesoLecturaFicheroCqs recomputes it by adding each line's
                        ' length plus 2 up to its "Huella " line, so both agree when every line
                        ' break is two characters.
                        Dim auxControlDecimal As Integer = auxTexto.Length

                        Dim auxControlBinario As String
                        Using objBinarioConverter As New Util.Conversiones.DecimalToStringBinarioConverter
                            auxControlBinario = objBinarioConverter.Convert(auxControlDecimal)
                        End Using
                        ' Written after the measurement, so this line and the closing lines are
                        ' not counted in the control value.
                        auxSW.WriteLine(auxStr, "Control Paranoico".PadRight(auxPadding, auxPaddingCharacter), auxControlBinario)
                        auxSW.WriteLine("' /Eof informe ")

                        auxSW.WriteLine("' -----------------------------------------------")
                        auxSW.WriteLine("'")
                        auxSW.Flush()

                        auxCadenaInformeSalida = auxSW.ToString
                    End Using

                    Dim auxStrExt As String = ".HashInformeLog"
                    ' Proposes the hashed file's path with its extension replaced, e.g.
                    ' C:\datos\disco.iso becomes C:\datos\disco.HashInformeLog.
                    Dim auxInformeLog As New FileInfo(System.IO.Path.ChangeExtension(paramObjDatosParaTask.NombreFicheroFI.FullName, auxStrExt))
                    Using dialog As New Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFicheroSaveFileDialog2021
                        dialog.DefaultTituloVentanaFileDialog = "Nombre de un fichero para grabar un informe del calculo de los valores Hash."
                        dialog.DefaultExtension = (auxStrExt)
                        dialog.NombreFicheroFileInfo = auxInformeLog

                        ' ShowDialog returns a nullable Boolean, so Cancel or closing the window
                        ' (False or Nothing) writes no file and raises no error.
                        If dialog.ShowDialog = True Then

                            ' Se ha elegido un nombre de fichero
                            ' y se le da salida:

                            Using objFileSaveTxtCqs2021 As New Dll_Wpf_UC_Libreria_2020.Util.IO.FileSaveTxtCqs2021(dialog.NombreFicheroFileInfo)
                                objFileSaveTxtCqs2021.TextoQueSeGrabaEnDisco = auxCadenaInformeSalida
                                ' The report text is assigned before ExecuteTrabajo, because that
                                ' call writes the text already held in TextoQueSeGrabaEnDisco.
                                objFileSaveTxtCqs2021.ExecuteTrabajo()
                            End Using

                        End If


                    End Using


                Catch ex As Exception
                    Throw
                End Try
            End If

        End Sub

#End Region

#Region "Métodos para grabar en fichero"


        Public Sub HacerLaTareaSaveHashEnFichero()
            ' Does nothing unless SeGrabaElvalorHashEnUnFichero was set to True beforehand.
            AuxiliarGrabarValorHash(SeGrabaElvalorHashEnUnFichero, ObjetoContenido)
        End Sub

        Private Shared Sub AuxiliarGrabarValorHash(ByVal paramGrabarElvalorHashCalculados As Boolean, ByVal paramObjDatosParaTask As HashDeUnFicheroCqsTask2021)

            ' Permito esta inversión de condición porque es más claro tal como está escrito, y más fácil de verificar:

            ' --- Todo mal
            If paramGrabarElvalorHashCalculados = False Then
                Exit Sub
            End If
            If paramObjDatosParaTask Is Nothing Then
                Exit Sub
            End If
            If paramObjDatosParaTask.TaskStatus <> TaskStatus.RanToCompletion Then
                Exit Sub
            End If

            ' --- Todo perfecto.  
            If paramGrabarElvalorHashCalculados Then

                Try

                    ' The Select below chooses this text with the same format rules as the
                    ' clipboard copy, so both outputs hold the same string.
                    Dim auxTextoQueSeGrabaEnDisco As String = String.Empty

                    Select Case paramObjDatosParaTask.FormatoDeSalida
                        Case HashFormatoSalidaE.None
                            ' None saves the hex text, as Hexadecimal_Base16 does.
                            auxTextoQueSeGrabaEnDisco = paramObjDatosParaTask.ValorHashCalculadoHexadecimal

                        Case HashFormatoSalidaE.Hexadecimal_Base16
                            auxTextoQueSeGrabaEnDisco = paramObjDatosParaTask.ValorHashCalculadoHexadecimal

                        Case HashFormatoSalidaE.Binario
                            auxTextoQueSeGrabaEnDisco = paramObjDatosParaTask.ValorHashCalculadoBinario

                        Case HashFormatoSalidaE.Base64
                            auxTextoQueSeGrabaEnDisco = paramObjDatosParaTask.ValorHashCalculadoBase64

                        ' Thrown before any dialog opens, so an unknown format never prompts the
                        ' user for a file name.
                        Case Else
                            Throw New ArgumentOutOfRangeException("auxFormatoSalida", paramObjDatosParaTask.FormatoDeSalida, "Problemas de valores de la enumeración. Ha sido modificada sin actualizar este código")
                    End Select


                    Dim auxStrExt2 As String = ".Hash"
                    ' Same naming rule as the report, with ".Hash" as the new extension, e.g.
                    ' disco.iso becomes disco.Hash.
                    Dim auxInformeHash As New FileInfo(System.IO.Path.ChangeExtension(paramObjDatosParaTask.NombreFicheroFI.FullName, auxStrExt2))
                    Using dialog As New Dll_Wpf_UC_Libreria_2020.Util.NomFic.NombreDeFicheroSaveFileDialog2021
                        dialog.DefaultTituloVentanaFileDialog = "Nombre de un fichero para grabar el valor Hash"
                        dialog.DefaultExtension = auxStrExt2
                        dialog.NombreFicheroFileInfo = auxInformeHash

                        If dialog.ShowDialog = True Then
                            ' Se ha elegido un nombre de fichero
                            ' y se le da salida:
                            '

                            Using objFileSaveTxtCqs2021 As New Dll_Wpf_UC_Libreria_2020.Util.IO.FileSaveTxtCqs2021(dialog.NombreFicheroFileInfo)
                                ' Only the bare hash string is written, with no labels or control
                                ' line.
                                objFileSaveTxtCqs2021.TextoQueSeGrabaEnDisco = auxTextoQueSeGrabaEnDisco
                                objFileSaveTxtCqs2021.ExecuteTrabajo()
                            End Using

                        End If

                    End Using

                Catch ex As Exception
                    Throw
                End Try
            End If
        End Sub


#End Region

#End Region

#Region "Implementacion de IDisposable"

        ''' <summary>
        ''' Set once the first call of Dispose(True) gets past the guard, and exposed through
        ''' IsDisposed.
        ''' </summary>
        Private campoDisposedValue As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>El llamante inicial llama a esta rutina con valor parametro a true</summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Makes repeated Dispose calls do nothing after the first.
            If Not Me.campoDisposedValue Then

                If paramQuienMeLLama Then
                    '
                    ' Si llama quien se supone que debe llamar.
                    ' Libera recursos Administrados y NO Administrados
                    '  

                    ' Libera todos los recursos subordinados que poseen.
                    campoDisposedValue = True

                    ' Runs in both branches so that both ways of disposing reach the same
                    ' low-level cleanup point.
                    LiberarRecursosNoAdministrados()

                    ' The ReadOnly field can be Nothing when a derived class used only the
                    ' protected constructor.
                    If Me.ObjetoContenido IsNot Nothing Then
                        Me.ObjetoContenido.Dispose()
                    End If

                    ' With all flags False, any later call to a HacerLaTarea method returns at its
                    ' first check.
                    Me.SeCopiaElValorHashEnElPortapapeles = False
                    Me.SeGrabaElvalorHashEnUnFichero = False
                    Me.SeGrabaUnInformeEnUnFichero = False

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
            ' Cleanup has already run, so the garbage collector is told not to run a finalizer for
            ' this object.
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class


End Namespace
