''' <summary>
''' Lógica de interacción para Uc_Wpf_EntraFecha2020.xaml
''' Éste UserControl amalgama un TextBox con tres Botones y un Formulario Window dentro, de tipo Window emergente
''' Siempre leo el Text de la Propiedad ZTxTBoxUnaLinea2019.ZText, nunca leo la Propiedad de la 
''' Perspectiva del Contrato completo, la Propiedad ZDateTime.
''' El Botón "Borrar" -buttonBorraDescripcion_Click- borra el Text, no la Propiedad ZDateTime ni la de Contrato.
''' El Botón ">" -buttonFechaAhora_Click- iguala, tanto el Text como la Propiedad ZDateTime a la Fecha Actual
''' La Propiedad ZDateTime de la Perspectiva Persona -Fecha Nacimiento- se debe alimentar
''' a la hora de tomar un dato de la matriz de bases de datos o de entrada de datos.
''' El usuario de este UserControl por tanto, lee normalmente la Propiedad ZDateTime de este
''' UserControl
''' </summary>
Partial Public Class Uc_Wpf_EntraFecha2020 : Inherits UserControl

  Public Sub New()
    ' Llamada necesaria al diseñador.
    InitializeComponent()
  End Sub
  Public Property Text As String
    Get
      If ControlTxtBoxUnaLinea2019 Is Nothing Then
        Return String.Empty
      Else
        Return ControlTxtBoxUnaLinea2019.ZText
      End If
    End Get
    Set(value As String)
      ControlTxtBoxUnaLinea2019.ZText = value
    End Set
  End Property
  ''' <summary>
  ''' Defino una Propiedad de tipo Fecha y Hora, que modificará siempre que lo hagan los eventos de cambio en el control o los comandos que
  ''' vienen por définicion, o la modificación de la Propiedad Text de éste UserControl
  ''' </summary>
  Public Property ZDateTime As Date
    Get
      ' Reading never reports "no date": a missing control or blank text both give the current
      ' moment.
      If ControlTxtBoxUnaLinea2019 Is Nothing Then
        Return Date.Now
      ElseIf String.IsNullOrWhiteSpace(ControlTxtBoxUnaLinea2019.ZText) Then
        Return Date.Now
      Else
        ' Parses with the current culture; text it cannot read throws FormatException here.
        Return Date.Parse(ControlTxtBoxUnaLinea2019.ZText)
      End If

    End Get

    Set(value As Date)
      ControlTxtBoxUnaLinea2019.ZText = ZEscribeFechaToString(value)
    End Set
  End Property
  ''' <summary>
  ''' Utilizo el Indicador de Formato de Fecha que viene por definición -en un Tipo de Dato como cadena de caracteres -String- de 8 caracteres
  ''' sin signos de separación-
  ''' de da fecha en el Sistema Operativo, y luego lo cambió por otra propia. Cualquier código que quirie cambiar el formato
  ''' puede leer y modirficar la Propiedad ZCadenaFormato, que por definición es: 
  ''' "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"
  ''' </summary>
  Protected Friend Property ZCadenaFormato As String = "{0,4:0000}-{1,2:00}-{2,2:00} T {3,2:00}:{4,2:00}:{5,2:00}"
  ''' <summary>
  ''' Formateo de Propiedad en Cadena
  ''' </summary>
  ''' <returns>String</returns>
  Public Function ZEscribeFechaToString(ByVal paramDateTime As Date) As String
    ' Nothing for a Date is Date.MinValue (0001-01-01 00:00:00), which is written as empty text.
    If paramDateTime = Nothing Then
      Return String.Empty
    Else
      ' With the default ZCadenaFormato, 2020-03-05 14:07:09 becomes "2020-03-05 T 14:07:09".
      Return String.Format(ZCadenaFormato, paramDateTime.Year, paramDateTime.Month, paramDateTime.Day, paramDateTime.Hour, paramDateTime.Minute, paramDateTime.Second)
    End If
  End Function
  Private Sub ButtonBorraDescripcion_Click(sender As Object, e As RoutedEventArgs)
    ControlTxtBoxUnaLinea2019.ZClear()
  End Sub
  Private Sub ButtonFechaAhora_Click(sender As Object, e As RoutedEventArgs)

    Dim ahora As Date = Date.Now
    ControlTxtBoxUnaLinea2019.ZText = String.Format(ZCadenaFormato, ahora.Year, ahora.Month, ahora.Day, ahora.Hour, ahora.Minute, ahora.Second)
  End Sub
  Private Sub ButtonAbreDialogo_Click(sender As Object, e As RoutedEventArgs)
    ' The dialog gets this control's format string, so its Text comes back in the same shape.
    Dim dialogoFecha As New Window_Wpf_EntraFechaDialog With
      {
        .WindowStartupLocation = WindowStartupLocation.Manual,
        .ZCadenaFormato = ZCadenaFormato
      }
    Dim fecha As Date
    Try
      ' Implicit String-to-Date conversion; empty or unreadable text throws and falls back to the
      ' current moment.
      fecha = ControlTxtBoxUnaLinea2019.ZText
    Catch ex As Exception
      fecha = Date.Now
    End Try
    ' Writing back rewrites the text in ZCadenaFormato, so the field and the dialog start from the
    ' same value.
    Me.ZDateTime = fecha
    dialogoFecha.ZDateTime = fecha
    Dim resultadoDialog As Boolean? = Nothing
    resultadoDialog = dialogoFecha.ShowDialog
    ' A cancelled or closed dialog gives False or Nothing; only True copies the dialog text,
    ' otherwise the field keeps the value written above.
    If resultadoDialog = True Then
      'Si coje el valor de la fecha de "dentro" del formulario, ya que borro o fecha actual ponia su Text
      ControlTxtBoxUnaLinea2019.ZText = dialogoFecha.Text
    Else
      'No hace nada, se cancela el formulario, se asume el Text, es decir no hace nada con setear '
      '.Text = ...... ó .ZDateTime = cualquier tipo Date']
      'Pero si devolvera otro tipo de cosa, Nothing, null....etc, si  '
    End If
    dialogoFecha.Close()
  End Sub


End Class
