Option Explicit On
Option Strict On
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Util.Numeros


''' <summary>
''' Clase para mostrar los cálculos de porcentaje realizados.
''' </summary>
<Serializable()>
Public Class PorcentajeRealizado2021
    Implements IDisposable
    Implements IPorcentajeRealizado

    Implements IPorcentajeRealizadoTiemposTimeSpan, IPorcentajeRealizadoTiemposString

#Region "Campos Privados"


    'Campos constantes
    Private Const NUM_CERO As Integer = 0
    Private Const NUM_UNO As Integer = 1


    Private Const STR_TIEMPO_INVERTIDO As String = "Tiempo invertido "
    Private Const STR_TIEMPO_RESTANTE As String = "Tiempo restante  "
    Private Const STR_DURACION_ESTIMADA As String = "Duración estimada"


#End Region

#Region "Propiedades Identificativas"
    Public ReadOnly Property CompanyName As String
        Get

            Return "Estudio Ejemplo - Autor Ficticio"
        End Get
    End Property

    Private productNameCampo As String = String.Empty

    Public ReadOnly Property ProductName As String
        Get

            If productNameCampo.Length = 0 Then
                ' Computed once on first read and cached. GetCurrentMethod here names
                ' PorcentajeRealizado2021 even on a subclass instance.
                productNameCampo = MethodBase.GetCurrentMethod.DeclaringType.Name
            End If
            Return productNameCampo
        End Get
    End Property

    Public ReadOnly Property ProductVersion As String
        Get
            Return "20.12.26.1444"
        End Get
    End Property

#End Region

#Region "Propiedades Identificador "

    Private ReadOnly CERO_LONG As Int64 = 0

    Private _identificacionObjetoLanzador As String = String.Empty

    Public Property Identificador As String Implements IPorcentajeRealizado.Identificador
        Get
            Return _identificacionObjetoLanzador
        End Get
        Set(paramValor As String)
            _identificacionObjetoLanzador = paramValor
        End Set
    End Property


    Public ReadOnly Property IdentificadorMasPorcentaje As String
        Get
            Dim auxCadena As String

            ' Needs an identifier that isn't Nothing: the setter accepts Nothing and Dispose sets
            ' it so, and Length would then throw. "#0.##" gives up to two decimals, so 12.5 with
            ' identifier "Carga" prints "Carga .: 12.5%".
            If _identificacionObjetoLanzador.Length > 0 Then
                auxCadena = String.Format(CultureInfo.CurrentCulture, "{0} .: {1:#0.##}%", _identificacionObjetoLanzador, ProcentajeRealizado)
            Else
                auxCadena = String.Format(CultureInfo.CurrentCulture, "{0:#0.##}%", ProcentajeRealizado)
            End If

            Return auxCadena

        End Get
    End Property
#End Region

#Region "Propiedades de Números"
    Private _valor100Por100 As Int64 = CERO_LONG
    Private _valorParcialNumero As Int64 = CERO_LONG

    ''' <summary>
    ''' Número padre, el que me da el 100%
    ''' </summary>
    Public Property Valor100Por100 As Long Implements IPorcentajeRealizado.Valor100Por100
        Get
            Return _valor100Por100
        End Get
        Set(paramValor As Long)
            'Comprobamos que el número sea entero.
            If paramValor < CERO_LONG Then paramValor = CERO_LONG
            _valor100Por100 = paramValor
        End Set
    End Property

    ''' <summary>
    ''' Valor que va tomando, incrementalmente (o decrementado), hasta alcanzar el 100% o
    ''' llegar a cero de nuevo.
    ''' </summary>
    Public Property ValorParcial As Long Implements IPorcentajeRealizado.ValorParcial
        Get
            Return _valorParcialNumero
        End Get
        Set(ByVal paramValor As Long)
            'Los controles, numéricos, no - negativos, etc...
            If paramValor < CERO_LONG Then paramValor = CERO_LONG
            ' Clamping only applies when a positive total is already set. Lowering Valor100Por100
            ' later does not re-clamp ValorParcial.
            If paramValor > Valor100Por100 AndAlso Valor100Por100 > 0 Then paramValor = Valor100Por100


            'Asignamos el valor a la propiedad de valor
            _valorParcialNumero = paramValor

        End Set
    End Property

    ''' <summary>
    ''' Diferencia entre Valor  y valor parcial, cuanto queda para el 100% y hacer la tarea
    ''' </summary>
    Public ReadOnly Property ValorParcialNoRealizado As Long Implements IPorcentajeRealizado.ValorParcialNoRealizado
        Get
            ' Can be negative when ValorParcial exceeds Valor100Por100.
            Return Valor100Por100 - ValorParcial
        End Get
    End Property

    ''' <summary>
    ''' Realiza el calculo y devuelve el valor procentual realizado
    ''' </summary>
    Public ReadOnly Property ProcentajeRealizado As Decimal Implements IPorcentajeRealizado.ProcentajeRealizado
        Get
            ' Reading the percentage drives the stopwatch. It starts on the first read while
            ' ValorParcial is below Valor100Por100 and stops once it reaches it. Timing therefore
            ' begins at the first read, not at construction, and IdentificadorMasPorcentaje and
            ' ProcentajeTareaNoRealizada have the same effect.
            If ValorParcial < Valor100Por100 Then
                StopWatchStart()
            Else
                StopWatchStop()
            End If

            Return CalculoPorcentaje(ValorParcial, Valor100Por100)

        End Get
    End Property

    Public ReadOnly Property ProcentajeRealizadoValorInt32 As Integer Implements IPorcentajeRealizado.ProcentajeRealizadoValorInt32
        Get
            ' Floor means 100 appears only on completion: 99.99 becomes 99.
            Return CInt(Math.Floor(ProcentajeRealizado))
        End Get
    End Property


    ''' <summary>
    ''' Realiza el calculo y devuelve el porcentaje no realizado.
    ''' </summary>
    Public ReadOnly Property ProcentajeTareaNoRealizada As Decimal Implements IPorcentajeRealizado.ProcentajeTareaNoRealizada
        Get
            Return 100D - ProcentajeRealizado
        End Get
    End Property


#End Region

#Region "Constructores y métodos de creación"

    Public Shared Function CreateNew() As PorcentajeRealizado2021
        Return New PorcentajeRealizado2021()
    End Function


    Public Shared Function Create(pValorParcial As Int64, pValorCienPorCien As Int64, pIdentificacionObjetoLanzador As String) As PorcentajeRealizado2021
        Return New PorcentajeRealizado2021() With
        {
            .Valor100Por100 = pValorCienPorCien,
            .ValorParcial = pValorParcial,
            ._identificacionObjetoLanzador = pIdentificacionObjetoLanzador
        }
    End Function

    ''' <summary>
    ''' Primer constructor Vacio que carga los valores por defecto.
    ''' </summary>
    Protected Sub New()
        ' Defaults are 0, 0 and "PorcentajeRealizado". IsEmpty expects 0, 100 and an empty
        ' identifier, so an instance from CreateNew is not IsEmpty until Reset is called. Empty calls Reset.
        Me.New(0, 0, "PorcentajeRealizado")
    End Sub

    ''' <summary>
    ''' Crear una instancia de la clase
    ''' </summary>
    Public Sub New(ByVal valorParcial As Long, ByVal valorCienPorCien As Long)
        'No queremos identificadores, por ahora, pero...
        Me.New(valorParcial, valorCienPorCien, String.Empty)
    End Sub

    ''' <summary>
    ''' Constructor a partir de otra clase ya existente y si queremos ponerle
    ''' un identificador personalizado
    ''' </summary>
    Public Sub New(ByVal porcentajeRealizado As PorcentajeRealizado2021, ByVal identificacionObjetoLanzador As String)
        ' Only the values and identifier are copied. The new instance starts with no stopwatch, so
        ' timing starts again. A Nothing argument throws NullReferenceException.
        Me.New(porcentajeRealizado.ValorParcial, porcentajeRealizado.Valor100Por100, identificacionObjetoLanzador)

    End Sub

    ''' <summary>
    ''' Constructor a partir de otra clase ya existente y pasamos el identificar 
    ''' que nos han pasado
    ''' </summary>
    Public Sub New(ByVal porcentajeRealizado As PorcentajeRealizado2021)
        Me.New(porcentajeRealizado.ValorParcial, porcentajeRealizado.Valor100Por100, porcentajeRealizado.Identificador)

    End Sub

    ''' <summary>
    ''' Constructor principal
    ''' </summary>
    Public Sub New(ByVal paramValorParcial As Long, ByVal paranValorCienPorCien As Long, ByVal paramIdentificacionObjetoLanzador As String)
        ' Valor100Por100 is set first, so ValorParcial is clamped against the new total. With 150
        ' and 100, ValorParcial becomes 100. Create behaves the same because its initializer sets
        ' Valor100Por100 first.
        Me.Valor100Por100 = paranValorCienPorCien
        Me.ValorParcial = paramValorParcial

        Me._identificacionObjetoLanzador = paramIdentificacionObjetoLanzador
    End Sub

#End Region

#Region "Métodos Funciones adicionales"
    ''' <summary>
    ''' Devuelve el calculo del porcentaje, entre los dos números que tenemos.
    ''' </summary>
    ''' <param name="valorParcial">Valor parcial conseguido</param>
    ''' <param name="valorCienPorCien">Valor correspondiente al 100% - cento por ciento</param>
    ''' <returns>Resultado Porcentual entre 0,00 .. 100,00</returns>
    Private Shared Function CalculoPorcentaje(ByVal valorParcial As Int64, ByVal valorCienPorCien As Int64) As Decimal

        '1.0 Vamos a filtersr
        If valorParcial < 1 Then valorParcial = 0
        ' A total below 1 forces the partial to 0, so the result is 0% whatever the partial.
        If valorCienPorCien < 1 Then valorParcial = 0
        'Un control mas preciso. Evitar que obtengamos valores irrealistas, solo comprueba que el
        'Valor de trabajo (valor parcial), sea inferior al 100% que ha indicado. Si es mayor, no puede estar al 110%
        If valorParcial > valorCienPorCien AndAlso valorCienPorCien > 0 Then valorParcial = valorCienPorCien

        '2.1 Calculo directo
        Dim auxPorcentajeRealizado As Decimal

        If valorParcial <= 0 Or valorCienPorCien <= 0 Then
            auxPorcentajeRealizado = 0D
        Else
            ' The product is computed in Int64 before the division, so a ValorParcial above
            ' Int64.MaxValue / 100 overflows. 1 of 3 gives 33.333..., rounded below to 33.33.
            ' Decimal rounding goes half to even: 1 of 800 is 0.125 and becomes 0.12.
            auxPorcentajeRealizado = CDec(valorParcial * 100 / valorCienPorCien)

            If auxPorcentajeRealizado < 0D Then auxPorcentajeRealizado = 0D
            If auxPorcentajeRealizado > 100D Then auxPorcentajeRealizado = 100D
        End If

        '2.2 Calculo redondeo
        auxPorcentajeRealizado = Math.Round(auxPorcentajeRealizado, 2)


        Return auxPorcentajeRealizado
    End Function

#End Region

#Region "Medidora de tiempo - StopWatch"

#Region "Variables"
    Private objStopWatch As System.Diagnostics.Stopwatch
    Private auxContadorMinutos As Int32

    Private ReadOnly auxMatrizChar() As Char = {"+"c, "─"c, "\"c, "|"c, "/"c, "+"c}

#End Region


    ''' <summary>
    ''' Iniciar el cronometro
    ''' </summary>
    Private Sub StopWatchStart()
        If objStopWatch Is Nothing Then objStopWatch = New Stopwatch

        ' Start on a stopped Stopwatch resumes without resetting, so Elapsed adds up all running
        ' intervals, including those before a stop at 100%.
        If objStopWatch.IsRunning = False Then objStopWatch.Start()

    End Sub

    ''' <summary>
    ''' Detiene el cronometro
    ''' </summary>
    Private Sub StopWatchStop()
        If objStopWatch Is Nothing Then Return

        objStopWatch.Stop()

    End Sub

    Public Function TiempoInvertidoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoInvertidoToTimeSpan
        ' Timing methods start the stopwatch if nothing has yet, so a first call returns about
        ' zero.
        If objStopWatch Is Nothing Then StopWatchStart()
        Return objStopWatch.Elapsed
    End Function


    Public Function TiempoInvertidoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoInvertidoToString

        'Iniciamos el cronometro
        If objStopWatch Is Nothing Then StopWatchStart()

        'ElapsedTime
        Dim auxTiempoInvertidoElapsedTime As TimeSpan = objStopWatch.Elapsed

        'Creamos la salida a partir de el tiempo invertido
        Dim auxSalida As String = String.Format("{0,-18}: {1}", STR_TIEMPO_INVERTIDO, FormatoTiempo(auxTiempoInvertidoElapsedTime))

        Return auxSalida

    End Function

    Public Function TiempoRestanteParaAcabarToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoRestanteParaAcabarToTimeSpan

        If (objStopWatch Is Nothing) Then StopWatchStart()

        Dim auxMediaTranscurrida As Int64

        If ValorParcial < NUM_UNO Then
            ' With nothing done, the whole elapsed time stands in for one unit's time.
            auxMediaTranscurrida = objStopWatch.Elapsed.Ticks
        Else
            Try
                ' Average ticks per finished unit. Example: 60 s elapsed (600,000,000 ticks) with
                ' 4 of 10 done gives 150,000,000 ticks per unit. The 6 remaining units then give
                ' 900,000,000 ticks, which is 90 s.
                auxMediaTranscurrida = Convert.ToInt64(Math.Floor(CDbl(objStopWatch.Elapsed.Ticks) / CDbl(ValorParcial)))
            Catch ex As OverflowException
                ' If the average can't convert to Int64, the whole elapsed time is used instead.
                auxMediaTranscurrida = objStopWatch.Elapsed.Ticks
            Catch ex As Exception
                Throw
            End Try

        End If

        ' Negative when ValorParcial exceeds Valor100Por100, giving a negative TimeSpan.
        Dim auxTiempoRestante As Int64 = Convert.ToInt64(Math.Floor(auxMediaTranscurrida * (Valor100Por100 - ValorParcial)))

        Return New TimeSpan(auxTiempoRestante)

    End Function

    Public Function TiempoRestanteParaAcabarToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoRestanteParaAcabarToString

        Dim auxTiempoInvertido As TimeSpan = TiempoRestanteParaAcabarToTimeSpan()

        'Creamos la salida
        Dim auxSalida As String = String.Format("{0,-18}: {1}", STR_TIEMPO_RESTANTE, FormatoTiempo(auxTiempoInvertido))

        'Devolvemos el tiempoi restante
        Return auxSalida

    End Function

    Public Function TiempoEstimadoDuracionProcesoToTimeSpan() As TimeSpan Implements IPorcentajeRealizadoTiemposTimeSpan.TiempoEstimadoDuracionProcesoToTimeSpan
        If (objStopWatch Is Nothing) Then StopWatchStart()

        Dim tiempoEstimadoToProceso As TimeSpan

        Dim auxMediaTranscurrida As Int64
        If ValorParcial < NUM_UNO Then
            auxMediaTranscurrida = objStopWatch.Elapsed.Ticks
        Else
            ' Here the division is Double and Convert.ToInt64 rounds to nearest, while the
            ' remaining-time method floors. The two estimates can therefore differ by a tick.
            auxMediaTranscurrida = Convert.ToInt64(objStopWatch.Elapsed.Ticks / ValorParcial)
        End If
        ' Example: 150,000,000 ticks per unit times 10 units is 1,500,000,000 ticks, or 150 s.
        Dim auxTiempoDuracionProceso As Int64 = auxMediaTranscurrida * Valor100Por100

        tiempoEstimadoToProceso = New TimeSpan(auxTiempoDuracionProceso)

        Return tiempoEstimadoToProceso

    End Function

    Public Function TiempoEstimadoDuracionProcesoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoEstimadoDuracionProcesoToString


        Dim tiempoEstimadoToProceso As TimeSpan = TiempoEstimadoDuracionProcesoToTimeSpan()

        'Creamos la salida
        Dim auxSalida As String = String.Format("{0,-18}: {1}", STR_DURACION_ESTIMADA, FormatoTiempo(tiempoEstimadoToProceso))

        Return auxSalida

    End Function


#Region "Métodos private"

    ''' <summary>
    ''' Shows only the coarsest nonzero unit. 1 day 3 h prints days and hours, while 2 h 40 min
    ''' prints only the 2 hours. Each call in the minutes range also advances auxContadorMinutos, so
    ''' the method changes state.
    ''' </summary>
    Private Function FormatoTiempo(ByVal paramElapsedTime As TimeSpan) As String
        Dim auxElapsedEstimatedTiempoRestante As String

        If paramElapsedTime.Days > NUM_CERO Then
            auxElapsedEstimatedTiempoRestante = String.Format("Quedan aproximadamente unos {0,2:#0} días y {1,2:#0} Horas", paramElapsedTime.Days, paramElapsedTime.Hours)

        Else 'No queda ningún día, así que seguimos por otros niveles

            If paramElapsedTime.Hours > NUM_CERO Then
                If paramElapsedTime.Hours < 2 Then
                    auxElapsedEstimatedTiempoRestante = String.Format("Queda aproximadamente una hora", paramElapsedTime.Hours)
                Else
                    auxElapsedEstimatedTiempoRestante = String.Format("Quedan aproximadamente unas {0,2:#0} Horas", paramElapsedTime.Hours)
                End If

            Else 'No queda ninguna Hora
                ' Minutes 6 to 59 land here; 1 to 5 take the next branch with seconds. The counter
                ' cycles 0 to 4, so only the first five characters of auxMatrizChar are shown.
                If paramElapsedTime.Minutes > 5 Then
                    auxContadorMinutos += 1
                    If auxContadorMinutos >= 5 Then auxContadorMinutos = NUM_CERO
                    auxElapsedEstimatedTiempoRestante = String.Format("Quedan alrededor de {0,2:#0} Minutos - [{1}]", paramElapsedTime.Minutes, auxMatrizChar(auxContadorMinutos))

                Else 'No queda ningún minuto

                    If paramElapsedTime.Minutes > NUM_CERO Then
                        'Siempre es menor a 5
                        If paramElapsedTime.Minutes = 1 Then
                            auxElapsedEstimatedTiempoRestante = String.Format("Queda alrededor de {0,2:#0} Minuto  ({1,2:#0} segundos)", paramElapsedTime.Minutes, paramElapsedTime.Seconds)
                        Else
                            auxElapsedEstimatedTiempoRestante = String.Format("Quedan alrededor de {0,2:#0} Minutos ({1,2:#0} segundos)", paramElapsedTime.Minutes, paramElapsedTime.Seconds)
                        End If

                    Else 'No queda ningún segundo

                        ' Under a minute, 11 to 59 seconds are shown whole. Up to 10 seconds add
                        ' hundredths from Milliseconds \ 10, truncated and zero-padded:
                        ' 7 s 340 ms prints " 7.34", and 7 s 40 ms prints " 7.04".
                        If paramElapsedTime.Seconds > 10 Then
                            auxElapsedEstimatedTiempoRestante = String.Format("Quedan menos de {0,2:#0} segundos", paramElapsedTime.Seconds)
                        Else
                            auxElapsedEstimatedTiempoRestante = String.Format("{0,2:#0}.{1:00} segundos", paramElapsedTime.Seconds, (paramElapsedTime.Milliseconds \ 10))
                        End If

                    End If

                End If

            End If

        End If

        Return auxElapsedEstimatedTiempoRestante
    End Function
#End Region

#End Region

#Region "Metodos de reinicio y de stado"
    ''' <summary>
    ''' Reiniciamos la clase a sus parametros por defecto, con la restriccion 
    ''' de que no puede haber un identificador distinto al que se le asigna
    ''' por defecto en la creacion de la clase. Esta rutina de reset se deberia
    ''' hacer antes de salir de los bucles de estados.
    ''' </summary>
    Public Sub Reset()
        'Seguimos en el cero
        Me.ValorParcial = 0
        'Seguimos teniendo en cuenta la base del 100% y no la modificamos, salvo que entremos un parametro
        'a modo de prueba
        Me.Valor100Por100 = 100
        'Ponemos el identificador del objeto lanzador. En modelos de aplicacion, que previamente debemos hacer una copia 
        'del objeto y despues reiniciar 
        Me._identificacionObjetoLanzador = String.Empty
    End Sub

    ''' <summary>
    ''' Devuelve un objeto vacio de tipoPorcentajeRealizado.
    ''' </summary>
    Public Shared Function Empty() As PorcentajeRealizado2021
        Dim auxVacio As PorcentajeRealizado2021 = CreateNew()
        auxVacio.Reset()
        Return auxVacio
    End Function

    ''' <summary>
    ''' Indica si el objeto actual tiene valores de Porcentaje
    ''' Realizaod vacios
    ''' </summary>
    Public Function IsEmpty() As Boolean
        ' True only for the exact state Reset leaves. Reset does not touch the stopwatch, so
        ' elapsed time and estimates continue across it.
        If (Me.ValorParcial = 0) AndAlso
           (Me.Valor100Por100 = 100) AndAlso
           Me._identificacionObjetoLanzador = String.Empty Then

            Return True

        Else

            Return False
        End If

    End Function

#End Region

#Region "Método para informe"

    Friend Function ToInforme() As String
        Using auxSW = New StringWriter(CultureInfo.CurrentCulture)
            auxSW.WriteLine("------------------------------------")
            auxSW.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)

            auxSW.WriteLine("Datos de esta clase")
            auxSW.WriteLine("----")
            auxSW.WriteLine(" - {0,-25}: [{1}]", " - ValorParcial ".PadRight(25, "."c), Me.ValorParcial)
            auxSW.WriteLine(" - {0,-25}: [{1}]", " - Valor100Por100 ".PadRight(25, "."c), Me.Valor100Por100)

            ' Whitespace-only identifiers are also reported as "Valor NULL".
            If String.IsNullOrWhiteSpace(Me._identificacionObjetoLanzador) Then
                auxSW.WriteLine("- -{0,-25}: [{1}]", " - Identificador ".PadRight(25, "."c), "Valor NULL")
            Else
                auxSW.WriteLine("- -{0,-25}: [{1}]", " - Identificador ".PadRight(25, "."c), Me.Identificador)
            End If

            auxSW.WriteLine("----")

            auxSW.WriteLine("/Eof  Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)

            auxSW.Flush()
            Return auxSW.ToString
        End Using

    End Function
#End Region

#Region "IDisposable Support"

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    Private _disposedValue As Boolean ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Runs once. Afterwards the identifier is Nothing and both values are 0. A timing method
        ' called later creates a new stopwatch.
        If Not _disposedValue Then
            _disposedValue = True

            If paramQuienMeLLama Then

                'Parar el cronometro
                If objStopWatch IsNot Nothing Then
                    objStopWatch.Stop()

                    'Quitarle el puntero
                    objStopWatch = Nothing
                End If

            End If

            _identificacionObjetoLanzador = Nothing
            _valor100Por100 = 0
            _valorParcialNumero = 0
        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Wraps a PorcentajeRealizado2021 and forwards every member to it. After Dispose the inner object
''' is Nothing, and only Identificador still works: its getter returns an empty string, and its
''' setter recreates the inner object with 0 and 100. Other members throw.
''' </summary>
<Serializable()>
Public Class PorcentajeRealizadoEventArgs
    Inherits EventArgs
    Implements IDisposable
    Implements IPorcentajeRealizado
    Implements IPorcentajeRealizadoTiemposString

#Region "Campos"
    Private CampoObjCalculosPorcentajeRealizado As PorcentajeRealizado2021
#End Region

#Region "constructores"

    Public Sub New(ByVal valorParcial As Long, ByVal valorCienPorCien As Long)
        CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(valorParcial, valorCienPorCien, String.Empty)
    End Sub

    Public Sub New(ByVal e As PorcentajeRealizadoEventArgs)
        ' Copies values and identifier only, so the new inner object times from zero. A Nothing
        ' argument throws.
        CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(e.ValorParcial, e.Valor100Por100, e.Identificador)
    End Sub

    Public Sub New(ByVal e As PorcentajeRealizadoEventArgs, ByVal identificacionObjetoLanzador As String)
        CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(e.ValorParcial, e.Valor100Por100, identificacionObjetoLanzador)
    End Sub

    Public Sub New(ByVal valorParcial As Long, ByVal valorCienPorCien As Long, ByVal identificacionObjetoLanzador As String)
        CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(valorParcial, valorCienPorCien, identificacionObjetoLanzador)
    End Sub

#End Region

#Region "Propiedades"
    Public Property Identificador As String Implements IPorcentajeRealizado.Identificador
        Get
            If CampoObjCalculosPorcentajeRealizado Is Nothing Then Return String.Empty Else Return CampoObjCalculosPorcentajeRealizado.Identificador
        End Get
        Set(ByVal value As String)
            If CampoObjCalculosPorcentajeRealizado Is Nothing Then CampoObjCalculosPorcentajeRealizado = New PorcentajeRealizado2021(0, 100, String.Empty)
            CampoObjCalculosPorcentajeRealizado.Identificador = value
        End Set
    End Property

    Public Property Valor100Por100 As Long Implements IPorcentajeRealizado.Valor100Por100
        Get
            Return CampoObjCalculosPorcentajeRealizado.Valor100Por100
        End Get
        Set(ByVal value As Long)
            CampoObjCalculosPorcentajeRealizado.Valor100Por100 = value
        End Set
    End Property

    Public Property ValorParcial As Long Implements IPorcentajeRealizado.ValorParcial
        Get
            Return CampoObjCalculosPorcentajeRealizado.ValorParcial
        End Get
        Set(ByVal value As Long)
            CampoObjCalculosPorcentajeRealizado.ValorParcial = value
        End Set
    End Property

    Public ReadOnly Property ValorParcialNoRealizado As Long Implements IPorcentajeRealizado.ValorParcialNoRealizado
        Get
            Return CampoObjCalculosPorcentajeRealizado.ValorParcialNoRealizado
        End Get
    End Property

    Public ReadOnly Property ProcentajeRealizado As Decimal Implements IPorcentajeRealizado.ProcentajeRealizado
        Get
            Return CampoObjCalculosPorcentajeRealizado.ProcentajeRealizado
        End Get
    End Property

    Public ReadOnly Property ProcentajeRealizadoValorInt32 As Integer Implements IPorcentajeRealizado.ProcentajeRealizadoValorInt32
        Get
            Return CampoObjCalculosPorcentajeRealizado.ProcentajeRealizadoValorInt32
        End Get
    End Property


    Public ReadOnly Property ProcentajeTareaNoRealizada As Decimal Implements IPorcentajeRealizado.ProcentajeTareaNoRealizada
        Get
            Return CampoObjCalculosPorcentajeRealizado.ProcentajeTareaNoRealizada
        End Get
    End Property

#End Region

#Region "Métodos"

    Public Function TiempoInvertidoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoInvertidoToString
        Return CampoObjCalculosPorcentajeRealizado.TiempoInvertidoToString()
    End Function

    Public Function TiempoRestanteParaAcabarToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoRestanteParaAcabarToString
        Return CampoObjCalculosPorcentajeRealizado.TiempoRestanteParaAcabarToString()
    End Function

    Public Function TiempoEstimadoDuracionProcesoToString() As String Implements IPorcentajeRealizadoTiemposString.TiempoEstimadoDuracionProcesoToString
        Return CampoObjCalculosPorcentajeRealizado.TiempoEstimadoDuracionProcesoToString()
    End Function

#End Region

    Friend Function ToInforme() As String
        Return CampoObjCalculosPorcentajeRealizado.ToInforme()
    End Function

#Region "IDisposable Support"
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    Private _disposedValue As Boolean
    ' Para detectar llamadas redundantes

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not _disposedValue Then

            If disposing Then

                If CampoObjCalculosPorcentajeRealizado IsNot Nothing Then

                    CampoObjCalculosPorcentajeRealizado.Dispose()
                    CampoObjCalculosPorcentajeRealizado = Nothing

                End If

            End If

        End If

        _disposedValue = True

    End Sub

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose (eliminar) (desechar) (disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub
#End Region

End Class

End Namespace
