Imports System.Windows.Media

''' <summary>
''' Any use raises a compiler warning naming the replacement control.
''' </summary>
<Obsolete("Usar el control [Uc_Wpf_TextBoxMultilineaMensajesInformativosTask]")>
Public Class Uc_Wpf_InformaProcesoTask

#Region "Properties"

    ''' <summary>
    ''' Valor en porcentaje que representa la barra de valor
    ''' </summary>
    ''' <returns></returns>
    Public Property ZProgressBarValueString As String
        Get
            ' The Double value comes back as text; the setter uses CDbl, so non-numeric text
            ' throws InvalidCastException and parsing follows the current culture.
            Return Me.ProgressBarBarra.Value
        End Get
        Set(value As String)

            Me.ProgressBarBarra.Value = CDbl(value)

        End Set
    End Property

    ''' <summary>
    ''' Valor de la barra Progreso Linea Cero :Linea Cero:= ProgressBarValue
    ''' </summary>
    ''' <returns>Me.ProgressBar.Value</returns>
    Public Property ZLineaCeroProgressBarValue As Double
        Get
            Return Me.ProgressBarBarra.Value
        End Get
        Set(value As Double)

            ' ProgressBar keeps Value inside the 0–100 range set in the XAML, e.g. 150 shows as
            ' 100.
            Me.ProgressBarBarra.Value = value

        End Set
    End Property

    ''' <summary>
    ''' Borra el texto de la caja de texto Información General
    ''' </summary>
    Public Sub ZTextBoxInformacionTextClear()

        Me.TextBlockNombreFicheroTratado.ZClear()

    End Sub

    ''' <summary>
    ''' Propiedad que gestiona la escritura/limpiado del control texto linea0
    ''' </summary>
    ''' <returns>TextBlockNombreFicheroTratado.ZText</returns>
    Public Property ZAccesoTextBoxInformacionText As String
        Get

            ' Returns empty while the inner text box has not been created yet.
            If (Me.TextBlockNombreFicheroTratado Is Nothing) Then

                Return String.Empty

            Else
                Return Me.TextBlockNombreFicheroTratado.ZText

            End If

        End Get
        Set(value As String)

            ' The setter appends, never replaces: a line break is added only when text already
            ' exists, so setting "a" then "b" gives "a", newline, "b". A blank value still adds an
            ' empty line after existing text.
            If Not String.IsNullOrWhiteSpace(value:=Me.TextBlockNombreFicheroTratado.ZText) Then

                Me.TextBlockNombreFicheroTratado.ZText = Me.TextBlockNombreFicheroTratado.ZText & Environment.NewLine
            End If

            Me.TextBlockNombreFicheroTratado.ZText = Me.TextBlockNombreFicheroTratado.ZText & value

            Me.TextBlockNombreFicheroTratado.ZMenuEdicionPonerCursorAlFinalDelTexto()

        End Set
    End Property


    ''' <summary>
    ''' Propiedad que gestiona el color de fondo del textBix asociado a la información
    ''' de Nombre del fichero de la linea 0
    ''' </summary>
    ''' <returns> TextBlockNombreFicheroTratado.ZBackground</returns>
    Public Property ZLineaUnoNombreFicheroTratadoBackground As Brush
        Get
            Return TextBlockNombreFicheroTratado.ZBackground

        End Get
        Set(value As Brush)

            TextBlockNombreFicheroTratado.ZBackground = value

        End Set

    End Property

    ''' <summary>
    ''' Acceso a la Linea 1 ElementosRestantes : Contando el actual
    ''' </summary>
    ''' <returns></returns>
    Public Property ZLineaDosElementosRestantes As String
        Get
            Return Me.TextBlockElementosRestantes.Text

        End Get
        Set(value As String)

            Me.TextBlockElementosRestantes.Text = value

        End Set
    End Property

    ''' <summary>
    ''' Acceso a la Linea 2 Tiempo restante
    ''' </summary>
    ''' <returns>Me.TextBlockTiempoRestante.Text</returns>
    Public Property ZLineaTresTiempoRestante As String
        Get

            Return Me.TextBlockTiempoRestante.Text

        End Get
        Set(value As String)
            Me.TextBlockTiempoRestante.Text = value

        End Set
    End Property


#End Region 'Properties

#Region "Metodos para datos"

    ''' <summary>
    ''' Limia los componentes del control
    ''' </summary>
    Public Sub ZClear()

        Me.ProgressBarBarra.Value = 0

        Me.TextBlockNombreFicheroTratado.ZClear()
        Me.TextBlockElementosRestantes.Text = String.Empty
        Me.TextBlockTiempoRestante.Text = String.Empty

        ' Resets the backgrounds, removing the orange error colour.
        Me.TextBlockNombreFicheroTratado.ZBackground = Brushes.White
        Me.TextBlockElementosRestantes.Background = Brushes.White
        Me.TextBlockTiempoRestante.Background = Brushes.White


    End Sub

    ''' <summary>
    ''' Se va actualizando para cada iteracion del procedimiento
    ''' </summary>
    ''' <param name="paramDatos">porcentaje calculado para añadir a la barra de progreso</param>
    ''' <remarks></remarks>
    Public Sub ZActualizaDatos(paramDatos As Util.Numeros.PorcentajeRealizadoEventArgs)

        Me.ZLineaCeroProgressBarValue = paramDatos.ProcentajeRealizado

        Me.ZAccesoTextBoxInformacionText = String.Format("{0}", paramDatos.Identificador)

        ' The label is left-aligned in 20 characters and the count right-aligned in 3, e.g. 7
        ' gives "Elementos restantes  : [  7] "; the Consolas font keeps the columns aligned.
        Me.ZLineaDosElementosRestantes = String.Format("{0,-20} : [{1,3}] ", "Elementos restantes", paramDatos.ValorParcialNoRealizado)

        Me.TextBlockTiempoRestante.Text = paramDatos.TiempoRestanteParaAcabarToString()

    End Sub

    ''' <summary>
    ''' Rutinas que crean la línea/mensaje final
    ''' </summary>
    ''' <param name="paramMensajeFinal">Mensaje final</param>
    ''' <remarks>Si no me llega nada, crea un estandar personalizado</remarks>
    Public Sub ZActualizaDatosFinProceso(paramMensajeFinal As String)

        Me.ZLineaCeroProgressBarValue = 100

        If (String.IsNullOrWhiteSpace(value:=paramMensajeFinal)) Then

            Me.ZAccesoTextBoxInformacionText = String.Format("{0}", "Proceso terminado")

            ' "Ninguno" is wider than 3 characters, so it is not padded: "[Ninguno]".
            Me.ZLineaDosElementosRestantes = String.Format("{0,-20} : [{1,3}] ", "Elementos restantes", "Ninguno")
            Me.ZLineaTresTiempoRestante = String.Format("{0,-20} : [{1}] ", "Tiempo restante :", "...")


        Else

            Me.ZAccesoTextBoxInformacionText = paramMensajeFinal
            Me.ZLineaDosElementosRestantes = String.Empty
            Me.ZLineaTresTiempoRestante = String.Empty

        End If


    End Sub

#End Region 'Metodos para datos

#Region "Errores"

    ''' <summary>
    ''' PropertySET-> anyade el error al principio del control
    ''' mostrando en color rojo claro similar a warning "Orange"
    ''' PropertyGET
    ''' </summary>
    ''' <returns>Devuelve el error o mensaje con inicio de error
    ''' si lo hay , si no devuelve el mensaje mostrado</returns>
    Public Property ZSetErrror As String

        Get
            If (Me.TextBlockNombreFicheroTratado Is Nothing) Then

                Return String.Empty

            Else
                Return Me.TextBlockNombreFicheroTratado.ZText

            End If

        End Get
        Set(value As String)

            ' A blank error changes neither text nor colour.
            If (String.IsNullOrWhiteSpace(value:=value)) Then Return

            Dim _solidColorBrush As SolidColorBrush = New SolidColorBrush(Colors.Orange)
            ' The orange background covers the whole box and stays for later messages until
            ' ZClearErrror or ZClear resets it; the error text is appended after existing text
            ' like any other message.
            Me.ZLineaUnoNombreFicheroTratadoBackground = _solidColorBrush

            Me.ZAccesoTextBoxInformacionText = value

        End Set
    End Property

    ''' <summary>
    ''' Limpia el error y su fondo
    ''' </summary>
    Public Sub ZClearErrror()

        Dim _solidColorBrush As SolidColorBrush = New SolidColorBrush(Colors.White)
        Me.ZLineaUnoNombreFicheroTratadoBackground = _solidColorBrush

        ' Clears all text in the box, not only error lines.
        Me.TextBlockNombreFicheroTratado.ZClear()

    End Sub

#End Region 'Errores


End Class
