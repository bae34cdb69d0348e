Imports System.Text

Namespace Util.Conversiones
''' <summary>
''' <para>Convierte un número que viene en Hexadecimal a su valor decimal</para>
''' <para>Solo lo hace para números de 2 caracteres HEXADECIMALES.</para>
''' <para>En el proceso de conversión, compruebe si se ha hecho correctamente (característica de las estructuras).</para>
''' </summary>
Friend Structure ColorHexadecimalDecimalEstructura
    Implements IDisposable


    ''' <summary>
    ''' Cero en formato Hexadecimal.
    ''' </summary>
    Private Const CERO_HEXADECIMAL As Char = "0"c

    ''' <summary>
    ''' Valor de color Hexadecimal verificado.
    ''' </summary>
    Public ReadOnly Property ZValueHexadecimal() As String

    ''' <summary>
    ''' Valor de color Hexadecimal verificado y con dos caracteres. se incluye 0.
    ''' </summary>
    Public ReadOnly Property ZValueHexadecimalDosCaracteres As String
        Get
            ' Pads to two characters: "A" gives "0A", and a blank value (also after Dispose) gives
            ' "00".
            Dim lResultado As String = Me.ZValueHexadecimal
            If String.IsNullOrWhiteSpace(lResultado) Then
                lResultado = CERO_HEXADECIMAL
            End If
            If lResultado.Length = 1 Then
                lResultado = CERO_HEXADECIMAL & lResultado
            End If
            Return lResultado
        End Get
    End Property


    ''' <summary>
    ''' Valor de color converido a Decimal.
    ''' </summary>
    Public ReadOnly Property ZValueNumeroDouble() As Decimal

    ''' <summary>
    ''' Texto informativo de la conversión realizada.
    ''' </summary>
    Public ReadOnly Property ZMensajeToolTip() As String


    ''' <summary>
    ''' Indica SI ha habido algún problema y ha existido algun error.
    ''' </summary>
    Public ReadOnly Property ZHaHabidoAlgunError() As Boolean

    ''' <summary>
    ''' Convesor Constructor con parámetro
    ''' </summary>
    Public Sub New(paramNumeroHexadecimal As String)
        ' All the work happens here. A default instance (Nothing, or New without arguments) leaves
        ' ZValueHexadecimal Nothing, ZValueNumeroDouble 0 and ZHaHabidoAlgunError False.
        Tarea(paramNumeroHexadecimal)
    End Sub

    Private Sub Tarea(paramNumeroHexadecimal As String)

        ' Verifica que el parámetro de entrada no sea nulo
        If String.IsNullOrWhiteSpace(paramNumeroHexadecimal) Then
            ' Blank input is flagged as an error but still gives a usable 0, which
            ' ZValueHexadecimalDosCaracteres shows as "00".
            _ZValueHexadecimal = String.Empty
            _ZValueNumeroDouble = 0D
            _ZHaHabidoAlgunError = True
            ' Prepara el texto que informará sobre la validación.
            Using lstrWriter2 As New System.IO.StringWriter
                lstrWriter2.WriteLine("Error (permitido). El valor hexadecimal ")
                lstrWriter2.WriteLine("es, Null, Empty, o WhiteSpace")
                lstrWriter2.Flush()
                _ZMensajeToolTip = lstrWriter2.ToString
            End Using
            Exit Sub
        End If

        Dim lResultadoHexadecimal As String
        Dim lResultadoDecimal As Decimal

        lResultadoHexadecimal = paramNumeroHexadecimal.ToUpper()
        lResultadoDecimal = 0D
        Dim lMensajeInformativoParaLaConversión As String = String.Empty
        Dim lHaHabidoAlgunError As Boolean = False
        Try

            ' Verifica si se ha incluído más de dos caracteres.
            If paramNumeroHexadecimal.Length > 2 Then
                ' Extra length is flagged, but conversion still runs. If a range check below also
                ' fails, its message replaces this one, because only the last message is kept.
                lHaHabidoAlgunError = True ' Hubo error de sobrepasar el límite
                ' Prepara el texto que informará
                Using lstrWriter2 As New System.IO.StringWriter
                    lstrWriter2.WriteLine("Error por fuera de rango")
                    lstrWriter2.WriteLine("Exceso de caracteres")
                    lstrWriter2.WriteLine("Valor hexadecimal inicial..... [{0}] ", paramNumeroHexadecimal)
                    lstrWriter2.Flush()
                    lMensajeInformativoParaLaConversión = lstrWriter2.ToString
                End Using
            End If

            ' Inicia el bloque de conversión entre tipos
            Using lDecimalToHexadecimalConverter1 As New DecimalToHexadecimalConverter()

                ' Convierte el valor [Hexadecimal] a [Decimal]
                lResultadoDecimal = lDecimalToHexadecimalConverter1.ConvertBack(paramNumeroHexadecimal)

                ' Verifica que no tenga un valor de menor que CERO
                If lResultadoDecimal < 0 Then
                    ' The value is clamped to 0..255 here and below, so it always fits a Byte for
                    ' Color.FromArgb.
                    lResultadoDecimal = 0D
                    lHaHabidoAlgunError = True
                    Using lstrWriter2 As New System.IO.StringWriter
                        lstrWriter2.WriteLine("Error por fuera de rango")
                        lstrWriter2.WriteLine("Valor hexadecimal inicial..... [{0}] ", paramNumeroHexadecimal)
                        lstrWriter2.WriteLine("Valor hexadecimal corregido .. [00]")
                        lstrWriter2.Flush()
                        lMensajeInformativoParaLaConversión = lstrWriter2.ToString
                    End Using
                End If
                If lResultadoDecimal > 255D Then
                    lResultadoDecimal = 255D
                    ' On any error, the hex text is rebuilt from the clamped decimal after these
                    ' checks, so both properties describe the same number.
                    lHaHabidoAlgunError = True
                    Using lstrWriter2 As New System.IO.StringWriter
                        lstrWriter2.WriteLine("Error por fuera de rango")
                        lstrWriter2.WriteLine("Valor hexadecimal inicial..... [{0}] ", paramNumeroHexadecimal)
                        lstrWriter2.WriteLine("Valor hexadecimal corregido .. [FF]")
                        lstrWriter2.Flush()
                        lMensajeInformativoParaLaConversión = lstrWriter2.ToString
                    End Using
                End If

                ' Verifica si se disdpone de un valor corregido para el color hexadecimal
                If lHaHabidoAlgunError Then
                    ' Recupera el valor hexadecimal
                    lResultadoHexadecimal = lDecimalToHexadecimalConverter1.Convert(lResultadoDecimal)
                End If

            End Using

            ' Prepara el texto que informará sobre la validación.
            If Not lHaHabidoAlgunError Then
                Using lstrWriter2 As New System.IO.StringWriter
                    lstrWriter2.WriteLine("Valor hexadecimal...... [{0}] ", lResultadoHexadecimal)
                    lstrWriter2.WriteLine("Corresponde al decimal. [{0}] ", lResultadoDecimal)
                    lstrWriter2.Flush()
                    lMensajeInformativoParaLaConversión = lstrWriter2.ToString
                End Using
            End If

        Catch ex As Exception
            ' Any failure yields "0" and 0 with the error flag set, and no exception reaches the
            ' caller.
            lResultadoHexadecimal = "0"
            lResultadoDecimal = 0D
            lHaHabidoAlgunError = True
            ' Muestra la información del problema encontrado.
            Using lstrWriter2 As New System.IO.StringWriter
                lstrWriter2.WriteLine("Problemas en la conversión")
                lstrWriter2.WriteLine("Valor hexadecimal inicial [{0}] ", paramNumeroHexadecimal)
                lstrWriter2.WriteLine(ex.Message)
                lstrWriter2.Flush()
                lMensajeInformativoParaLaConversión = lstrWriter2.ToString
            End Using
        Finally
            ' The properties are assigned only here, once, on every path past the blank check, so
            ' they always hold either the converted values or the fallback values together.
            _ZValueHexadecimal = lResultadoHexadecimal.ToUpper()
            _ZValueNumeroDouble = lResultadoDecimal
            _ZMensajeToolTip = lMensajeInformativoParaLaConversión
            _ZHaHabidoAlgunError = lHaHabidoAlgunError
        End Try

    End Sub

#Region "Métodos Básicos para IDisposable"

    ''' <summary>
    ''' Obtine o establece un valor  (Boolean) que indica
    ''' si <c>TRUE</c> el objeto ha sido eliminado. Este campo es de sólo lectura.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' Libera los recursos utilizados por el objeto instanciado que implementa la interfaz IDisposable.
    ''' </summary>
    ''' <param name="paramQuienMeLLama">
    ''' Obtine o establece un valor  (Boolean) que indica
    ''' si <c>TRUE</c>, el objeto que invoca es el usuario, (Me.Dispose o objeto.Dispose) 
    ''' Si, la llamada proviene (Friend Sub Finalize) ocurre cuando se produce el Evento Terminate
    ''' o en la llamada en el método(GC.SuppressFinalize(Me)) que desactiva los eventos producidos por 
    ''' el Recolector de Basura de .NET
    ''' </param>
    Friend Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Clears the values of this copy only; because this is a structure, copies made earlier
        ' keep theirs.
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
            End If
            _ZValueHexadecimal = Nothing
            _ZValueNumeroDouble = 0D
            _ZMensajeToolTip = Nothing
            _ZHaHabidoAlgunError = False
        End If
    End Sub

    ''' <summary>
    ''' Proporciona el único método con acceso público
    ''' al usuario para la liberación de recursos que utiliza este objeto. 
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private campoDisposedValue As Boolean

#End Region
End Structure
End Namespace
