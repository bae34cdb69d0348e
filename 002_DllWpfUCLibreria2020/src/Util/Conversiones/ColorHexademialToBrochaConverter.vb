Imports System.Globalization
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Util.Conversiones

''' <summary>
''' Se usa para convertir un COLOR con formato Hexadecimal #FFFFFFFF a un [Brush]
''' <para>                                                   A  R  G  B  </para>
''' En formato Hexadecimal los colores se puede indicar en el siguiente formato:
''' <para>#FFFFFFFF    </para>
''' <para>#FFC0C0C0    </para>
''' </summary>
<ValueConversion(GetType(System.String), GetType(System.Windows.Media.Brush))>
Public Class ColorHexademialToBrochaConverter
    Implements IValueConverter, IDisposable

    ''' <summary>
    ''' <para>Texto que por defecto se usa para establecer este color si se tiene un problema</para>
    ''' </summary>
    Const COLOR_BLANCO As String = "#FFFFFFFF"

    ''' <summary>
    ''' XAML needs a public parameterless constructor to create the converter as a resource.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' <para>Convierto un COLOR con formato Hexadecimal #FFFFFFFF a un [Brush]</para>
    ''' </summary>
    ''' <param name="paramCadenaConUnColorArgbHexadecimal">Texto con el color en formato Hexadecimal #FFFFFFFF</param>
    ''' <returns>Devuelve un Brush en función de con el Hexadecimal pasado como parámtro</returns>
    Public Function Convert(ByVal paramCadenaConUnColorArgbHexadecimal As String) As Brush
        ' Gives the same brush as the binding Convert, but takes a typed string.
        Dim lResult As Brush = ConvertirColorHexadecimaEnBrocha(paramCadenaConUnColorArgbHexadecimal)
        Return lResult
    End Function

    ''' <summary>
    ''' <para>Convierto un [Brush] a [String] con formato Hexadecimal #FFFFFFFF</para>
    ''' </summary>
    ''' <param name="paramBrocha">[Brush] que se convertirá a un [String] con color en formato Hexadecimal #FFFFFFFF</param>
    ''' <returns>Devuelve un color Hexadecimal en función del formato </returns>
    Public Function ConvertBack(ByVal paramBrocha As Brush) As String
        Dim lResult As String = ConvertirBrochaEnCadenaConColorHexadecimal(paramBrocha)
        Return lResult
    End Function

    ''' <summary>
    ''' <para>Convierte una [cadena de texto] que contiene un COLOR con formato Hexadecimal en un [Brush].</para>
    ''' </summary>
    ''' <param name="paramCadenaConUnColorArgbHexadecimal">Cadena de texto que contiene COLOR con formato Hexadecimal.</param>
    ''' <returns>Devuelve un [Brush] con el color que tiene el texto que contiene COLOR con formato Hexadecimal</returns>
    Friend Function ConvertirColorHexadecimaEnBrocha(paramCadenaConUnColorArgbHexadecimal As String) As Brush

        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        ' 1. Inicia la lista de variables
        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        Dim lCadenaDeRetorno As String

        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        ' 2. Verifica que el contenido sea válido, e intenta poder realizar la conversión.
        '    Si falla alguna verificación, se sale,ya que no se puede realizar.
        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        If String.IsNullOrWhiteSpace(paramCadenaConUnColorArgbHexadecimal) Then
            ' Blank text gives opaque white, the same colour as COLOR_BLANCO, instead of an error.
            Dim lNull1 As New SolidColorBrush()
            lNull1.Color = Colors.White
            Return lNull1
        End If

        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        ' 3. Prepara la unidad ARGB, como estructura (COLORARGB)
        '    Verifica que tenga el formato adecuado o en caso contrario lo corrige.
        ' ###################################################################################################
        ' ###################################################################################################
        ' ###################################################################################################
        lCadenaDeRetorno = paramCadenaConUnColorArgbHexadecimal

        ' ###################################################################################################
        ' Verifica que contenga el primer carácter = [#]
        ' ###################################################################################################
        ' Pasar a Mayúsculas
        lCadenaDeRetorno = lCadenaDeRetorno.ToUpper
        ' Verifica que inicia por []#]
        If Not lCadenaDeRetorno.StartsWith("#") Then
            ' After ToUpper, "c0c0c0" becomes "#C0C0C0", so the leading "#" is optional in the
            ' input.
            lCadenaDeRetorno = "#" & lCadenaDeRetorno
        End If

        ' Only #RRGGBB (7) and #AARRGGBB (9) are accepted. Short forms such as "#FFF" (4), or text
        ' with extra characters, fall back to white.
        If lCadenaDeRetorno.Length <> 7 AndAlso lCadenaDeRetorno.Length <> 9 Then
            ' Verifica que el color no traiga datos adicionales o que no tenga Tono(Tn)
            Dim lNull1 As New SolidColorBrush()
            lNull1.Color = Colors.White
            Return lNull1
        End If

        ' Verifica que se contenga el Tono(Tn)
        If lCadenaDeRetorno.Length = 7 Then
            ' Le inserta el Tono(Tn) para poder mapearlo.
            lCadenaDeRetorno = lCadenaDeRetorno.Insert(1, "FF")
        End If

        ' ###################################################################################################
        '  OBTENCIÓN DEL COLOR EN FORMATO DECIMAL (ARGB)
        ' ###################################################################################################
        Dim lRojoHexa As New ColorHexadecimalDecimalEstructura(lCadenaDeRetorno.Substring(1, 2))
        Dim lVerdeHexa As New ColorHexadecimalDecimalEstructura(lCadenaDeRetorno.Substring(3, 2))
        Dim lAzulHexa As New ColorHexadecimalDecimalEstructura(lCadenaDeRetorno.Substring(5, 2))
        Dim lTonoHexa As New ColorHexadecimalDecimalEstructura(lCadenaDeRetorno.Substring(7, 2))

        Dim lSCB As New SolidColorBrush()
        ' The pairs at positions 1, 3, 5 and 7 go in string order to FromArgb(a, r, g, b), so the
        ' text is read as #AARRGGBB. For example, "#C0C0C0" becomes "#FFC0C0C0": alpha 255, red,
        ' green and blue 192. The structure clamps each pair to 0..255, or sets it to 0 if its
        ' conversion throws, so ToByte cannot overflow.
        lSCB.Color = System.Windows.Media.Color.FromArgb(System.Convert.ToByte(lRojoHexa.ZValueNumeroDouble),
                                                         System.Convert.ToByte(lVerdeHexa.ZValueNumeroDouble),
                                                         System.Convert.ToByte(lAzulHexa.ZValueNumeroDouble),
                                                         System.Convert.ToByte(lTonoHexa.ZValueNumeroDouble))

        Return lSCB

    End Function

    ''' <summary>
    ''' <para>Convert a <see cref="Brush"/> to a <see cref="String"/> with a string with color in hexadecimal</para>
    ''' </summary>
    ''' <param name="paramBrocha"><see cref="Brush"/> que se convertirá a un <see cref="String"/> con un color en formato Hexadecimal</param>
    ''' <returns>Cadena con el color en formato Hexadecimal.</returns>
    Friend Function ConvertirBrochaEnCadenaConColorHexadecimal(paramBrocha As Brush) As String

        If paramBrocha Is Nothing Then
            ' Nothing gives COLOR_BLANCO (opaque white), matching the fallback of Convert.
            Return COLOR_BLANCO
        End If

        ' For a SolidColorBrush this text is its colour as #AARRGGBB. Text from other brush types
        ' is kept only if its final length is 9.
        Dim lResultado As String = paramBrocha.ToString()

        ' Verifica que inicia por []#]
        If Not lResultado.StartsWith("#") Then
            lResultado = "#" & lResultado
        End If

        ' Verifica que se contenga el Tono(Tn)
        If lResultado.Length = 7 Then
            ' Le inserta el Tono(Tn) para poder mapearlo.
            lResultado = lResultado.Insert(1, "FF")
        End If

        ' Anything that is not 9 characters long after the steps above becomes COLOR_BLANCO.
        If lResultado.Length <> 9 Then
            ' Verifica que el color no traiga datos adicionales. No Incluye Tono(Tn)
            lResultado = COLOR_BLANCO
        End If
        Return lResultado

    End Function

    ''' <summary>
    ''' <para>Convierte una [cadena de texto] que contiene un COLOR con formato Hexadecimal en un [Brush].</para>
    ''' </summary>
    ''' <param name="value">Cadena de texto que contiene COLOR con formato Hexadecimal. <see cref="String"/></param>
    ''' <param name="targetType">Tipo interno que hay que devolver - No se usa</param>
    ''' <param name="parameter">Parámetro opcional que se decida enviar</param>
    ''' <param name="culture">Cultura que se debe formatear</param>
    ''' <returns>Devuelve un [<see cref="Brush"/>] con el color que tiene el texto que contiene COLOR con formato Hexadecimal</returns>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert

        Try
            ' A value that CStr cannot convert throws and returns UnsetValue, which makes the
            ' binding use its FallbackValue. Blank or wrongly sized text returns a white brush
            ' instead.
            Return ConvertirColorHexadecimaEnBrocha(CStr(value))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try

    End Function

    ''' <summary>
    ''' <para>Convierte un [Brush]  que contiene un COLOR en un [cadena de texto] que contiene un COLOR con formato Hexadecimal.</para>
    ''' </summary>
    ''' <param name="value">Brush, se espera que sea un <see cref="SolidColorBrush"/></param>
    ''' <param name="targetType">Tipo interno que hay que devolver - No se usa</param>
    ''' <param name="parameter">Parámetro opcional que se decida enviar</param>
    ''' <param name="culture">Cultura que se debe formatear</param>
    ''' <returns>Devuelve un [<see cref="String"/>] que contiene un COLOR con formato Hexadecimal.</returns>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' A non-Brush value fails the cast and returns UnsetValue. Nothing casts without error
            ' and gives COLOR_BLANCO.
            Return ConvertirBrochaEnCadenaConColorHexadecimal(CType(value, Brush))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function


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
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' Nothing is held, so disposing only sets IsDisposed; the conversion methods do not check
        ' it.
        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then

            End If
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

End Class

End Namespace
