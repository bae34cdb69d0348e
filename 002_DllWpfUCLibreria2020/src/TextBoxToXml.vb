''' --------------------------------------------------------------------
''' <summary>
''' Clases con datos esenciales de un control para guardar y/o restaurar.
''' Versión para wpf .NET Windows
''' </summary>
''' <remarks>
''' Añade los elementos de esta clase con las propiedades públicas que 
''' acabes usando incrustándolo - directamente - en el fichero que use esta clase :
''' <code>
'''    <Serializable()>
'''    Class TextBoxToXml : Inherits BaseDeDatosParaApp_0001
'''         <System.Xml.Serialization.XmlElement("FontFamily")> _
'''         Public Property FontFamily As String = ""
'''      End Class
''' </code>
''' <para>
''' FUENTE:
''' </para>
''' <para>[http://vbportal.com/SerializeToXML.aspx]</para>
''' </remarks>
''' --------------------------------------------------------------------  
<Serializable()> _
Public Class TextBoxToXml : Implements System.IDisposable

#Region "Campos"

    ''' <summary>
    ''' Every setting is kept as text, so the XML writer and reader handle plain strings and the
    ''' public Z properties convert to and from the WPF types when they are read or written. These
    ''' seven initial values must stay equal to the ones Reset assigns, because XMLFromCadena calls
    ''' Reset and relies on it to restore these same defaults for elements the XML does not contain.
    ''' </summary>
    Private campoCadenaFontFamily As String = "Courier New"
    ''' <summary>
    ''' The default is stored as the text of the WPF Normal style, which is the same text the
    ''' ZFontStyle getter compares against, so the default always maps back to FontStyles.Normal.
    ''' </summary>
    Private campoCadenaFontStyle As String = System.Windows.FontStyles.Normal.ToString
    Private campoCadenaFontWeight As String = System.Windows.FontWeights.Normal.ToString
    Private campoCadenaFontStretch As String = System.Windows.FontStretches.Normal.ToString
    ''' <summary>
    ''' The size is kept as text and is only parsed when ZFontSize is read; "10" matches the 10.0
    ''' that the getter returns when parsing fails.
    ''' </summary>
    Private campoCadenaFontSize As String = "10"
    ''' <summary>
    ''' Colours are kept as hexadecimal text with alpha first, in the form the brush converter used
    ''' by ZBackground and ZForeground reads and writes.
    ''' </summary>
    Private campoCadenaColorHexadecimalBackground As String = "#FFFFFFFF"
    Private campoCadenaColorHexadecimalForeground As String = "#FF000000"
#End Region


#Region "Propiedades públicas convertidas a propiedades públicas"

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' FontFamily :  Familia de la fuente. Nombre de la fuente. Tipo de letra que usas
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZFontFamily As System.Windows.Media.FontFamily
        Get
            ' A new FontFamily is built from the stored name on every read, so callers never share
            ' an instance with this object.
            Return New System.Windows.Media.FontFamily(campoCadenaFontFamily)
        End Get
        Set(value As System.Windows.Media.FontFamily)
            ' The family's text form is stored, and the getter later passes it back to the
            ' FontFamily constructor.
            campoCadenaFontFamily = value.ToString
        End Set
    End Property


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' FontStyle :  Estilo Para la fuente  Normal,  Italia, Oblicua
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZFontStyle As System.Windows.FontStyle
        Get
            ' The stored text is compared upper-cased against the upper-cased names of the three
            ' WPF styles, so "italic" and "Italic" both give FontStyles.Italic.
            Dim resultado As System.Windows.FontStyle
            Select Case campoCadenaFontStyle.ToUpper
                Case System.Windows.FontStyles.Normal.ToString.ToUpper
                    resultado = System.Windows.FontStyles.Normal
                Case System.Windows.FontStyles.Italic.ToString.ToUpper
                    resultado = System.Windows.FontStyles.Italic
                Case System.Windows.FontStyles.Oblique.ToString.ToUpper
                    resultado = System.Windows.FontStyles.Oblique
                ' Unknown text, such as a value edited by hand in the XML file, falls back to
                ' Normal instead of throwing.
                Case Else
                    resultado = System.Windows.FontStyles.Normal
            End Select
            Return resultado
        End Get
        Set(value As System.Windows.FontStyle)
            ' Each known style is stored under the name of its WPF constant, so a value written
            ' here is always text the getter recognises.
            Dim cadena As System.Windows.FontStyle = value
            Select Case cadena
                Case System.Windows.FontStyles.Normal
                    campoCadenaFontStyle = System.Windows.FontStyles.Normal.ToString
                Case System.Windows.FontStyles.Italic
                    campoCadenaFontStyle = System.Windows.FontStyles.Italic.ToString
                Case System.Windows.FontStyles.Oblique
                    campoCadenaFontStyle = System.Windows.FontStyles.Oblique.ToString
                ' Any style that is not one of the three predefined values is saved as Normal, so
                ' it is not kept across a save and load.
                Case Else
                    campoCadenaFontStyle = System.Windows.FontStyles.Normal.ToString
            End Select
        End Set
    End Property


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' FontWeight :  Grosor de la fuente  Fina, Normal, Negrita, ...
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZFontWeight As System.Windows.FontWeight
        Get
            ' resultado starts as Normal, so text that matches no case below, including an empty
            ' string, gives a Normal weight.
            Dim resultado As System.Windows.FontWeight = System.Windows.FontWeights.Normal
            Select Case campoCadenaFontWeight.ToUpper
                Case System.Windows.FontWeights.Thin.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Thin
                Case System.Windows.FontWeights.ExtraLight.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraLight
                ' Select Case takes the first matching case, so this alias case is reached only
                ' when its name text differs from the cases above it. Aliases are folded onto one
                ' canonical weight, for example UltraLight to ExtraLight.
                Case System.Windows.FontWeights.UltraLight.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraLight
                    '
                Case System.Windows.FontWeights.Light.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Light
                    '
                Case System.Windows.FontWeights.Normal.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Normal
                ' Regular, SemiBold, UltraBold, Heavy and UltraBlack are handled in the same way:
                ' each is folded onto Normal, DemiBold, ExtraBold, Black and ExtraBlack
                ' respectively.
                Case System.Windows.FontWeights.Regular.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Normal
                    '
                Case System.Windows.FontWeights.Medium.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Medium
                    '
                Case System.Windows.FontWeights.DemiBold.ToString.ToUpper
                    resultado = System.Windows.FontWeights.DemiBold
                Case System.Windows.FontWeights.SemiBold.ToString.ToUpper
                    resultado = System.Windows.FontWeights.DemiBold
                    '
                Case System.Windows.FontWeights.Bold.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Bold
                    '
                Case System.Windows.FontWeights.ExtraBold.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraBold
                Case System.Windows.FontWeights.UltraBold.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraBold
                    '
                Case System.Windows.FontWeights.Black.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Black
                Case System.Windows.FontWeights.Heavy.ToString.ToUpper
                    resultado = System.Windows.FontWeights.Black
                    '
                Case System.Windows.FontWeights.ExtraBlack.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraBlack
                Case System.Windows.FontWeights.UltraBlack.ToString.ToUpper
                    resultado = System.Windows.FontWeights.ExtraBlack

            End Select
            Return resultado
        End Get
        Set(value As System.Windows.FontWeight)
            ' The setter stores the canonical name for each weight, so an alias such as SemiBold
            ' is written as the DemiBold text. Reading that text back gives DemiBold, so the round
            ' trip stays stable.
            Dim cadena As System.Windows.FontWeight = value
            Select Case cadena
                Case System.Windows.FontWeights.Thin
                    campoCadenaFontWeight = System.Windows.FontWeights.Thin.ToString
                Case System.Windows.FontWeights.ExtraLight
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraLight.ToString
                Case System.Windows.FontWeights.UltraLight
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraLight.ToString
                    '
                Case System.Windows.FontWeights.Light
                    campoCadenaFontWeight = System.Windows.FontWeights.Light.ToString
                    '
                Case System.Windows.FontWeights.Normal
                    campoCadenaFontWeight = System.Windows.FontWeights.Normal.ToString
                Case System.Windows.FontWeights.Regular
                    campoCadenaFontWeight = System.Windows.FontWeights.Normal.ToString
                    '
                Case System.Windows.FontWeights.Medium
                    campoCadenaFontWeight = System.Windows.FontWeights.Medium.ToString
                    '
                Case System.Windows.FontWeights.DemiBold
                    campoCadenaFontWeight = System.Windows.FontWeights.DemiBold.ToString
                Case System.Windows.FontWeights.SemiBold
                    campoCadenaFontWeight = System.Windows.FontWeights.DemiBold.ToString
                    '
                Case System.Windows.FontWeights.Bold
                    campoCadenaFontWeight = System.Windows.FontWeights.Bold.ToString
                    '
                Case System.Windows.FontWeights.ExtraBold
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraBold.ToString
                Case System.Windows.FontWeights.UltraBold
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraBold.ToString
                    '
                Case System.Windows.FontWeights.Black
                    campoCadenaFontWeight = System.Windows.FontWeights.Black.ToString
                Case System.Windows.FontWeights.Heavy
                    campoCadenaFontWeight = System.Windows.FontWeights.Black.ToString
                    '
                Case System.Windows.FontWeights.ExtraBlack
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraBlack.ToString
                Case System.Windows.FontWeights.UltraBlack
                    campoCadenaFontWeight = System.Windows.FontWeights.ExtraBlack.ToString
                ' Any weight outside the named constants, such as a numeric weight from an
                ' OpenType value, is saved as Normal.
                Case Else
                    campoCadenaFontWeight = System.Windows.FontWeights.Normal.ToString
            End Select
        End Set
    End Property


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' FontStretch :  Grado de estrechamiento o ensanchamiento de la fuente
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZFontStretch As System.Windows.FontStretch
        Get
            ' Unlike the weight setter, the stretch code has no Case Else. The getter still gives
            ' Normal for unknown text because of this initial value.
            Dim resultado As System.Windows.FontStretch = System.Windows.FontStretches.Normal
            Select Case campoCadenaFontStretch.ToUpper
                Case System.Windows.FontStretches.UltraCondensed.ToString.ToUpper
                    resultado = System.Windows.FontStretches.UltraCondensed
                Case System.Windows.FontStretches.ExtraCondensed.ToString.ToUpper
                    resultado = System.Windows.FontStretches.ExtraCondensed
                Case System.Windows.FontStretches.Condensed.ToString.ToUpper
                    resultado = System.Windows.FontStretches.Condensed
                    '
                Case System.Windows.FontStretches.SemiCondensed.ToString.ToUpper
                    resultado = System.Windows.FontStretches.SemiCondensed
                    '
                Case System.Windows.FontStretches.Normal.ToString.ToUpper
                    resultado = System.Windows.FontStretches.Normal
                    '
                Case System.Windows.FontStretches.Medium.ToString.ToUpper
                    resultado = System.Windows.FontStretches.Medium
                    '
                Case System.Windows.FontStretches.SemiExpanded.ToString.ToUpper
                    resultado = System.Windows.FontStretches.SemiExpanded
                    '
                Case System.Windows.FontStretches.Expanded.ToString.ToUpper
                    resultado = System.Windows.FontStretches.Expanded
                    '
                Case System.Windows.FontStretches.ExtraExpanded.ToString.ToUpper
                    resultado = System.Windows.FontStretches.ExtraExpanded
                    '
                Case System.Windows.FontStretches.UltraExpanded.ToString.ToUpper
                    '
                    resultado = System.Windows.FontStretches.UltraExpanded

            End Select
            Return resultado
        End Get
        Set(value As System.Windows.FontStretch)
            Dim cadena As System.Windows.FontStretch = value
            ' No Case Else follows the last case, so a stretch that matches none of the nine named
            ' values leaves campoCadenaFontStretch unchanged and keeps the previous setting.
            Select Case cadena

                Case System.Windows.FontStretches.UltraCondensed
                    campoCadenaFontStretch = System.Windows.FontStretches.UltraCondensed.ToString
                Case System.Windows.FontStretches.ExtraCondensed
                    campoCadenaFontStretch = System.Windows.FontStretches.ExtraCondensed.ToString
                Case System.Windows.FontStretches.Condensed
                    campoCadenaFontStretch = System.Windows.FontStretches.Condensed.ToString
                    '
                Case System.Windows.FontStretches.SemiCondensed
                    campoCadenaFontStretch = System.Windows.FontStretches.SemiCondensed.ToString
                    '
                Case System.Windows.FontStretches.Normal
                    campoCadenaFontStretch = System.Windows.FontStretches.Normal.ToString
                    '
                Case System.Windows.FontStretches.Medium
                    campoCadenaFontStretch = System.Windows.FontStretches.Medium.ToString
                    '
                Case System.Windows.FontStretches.SemiExpanded
                    campoCadenaFontStretch = System.Windows.FontStretches.SemiExpanded.ToString
                    '
                Case System.Windows.FontStretches.Expanded
                    campoCadenaFontStretch = System.Windows.FontStretches.Expanded.ToString
                    '
                Case System.Windows.FontStretches.ExtraExpanded
                    campoCadenaFontStretch = System.Windows.FontStretches.ExtraExpanded.ToString
                    '
                Case System.Windows.FontStretches.UltraExpanded
                    '
                    campoCadenaFontStretch = System.Windows.FontStretches.UltraExpanded.ToString

            End Select
        End Set
    End Property



    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' FontSize :  Tamaño de la fuente
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZFontSize As Double
        Get
            Try
                ' The text is read with the invariant culture first and then with the current
                ' culture, in both cases without group separators. Text
                ' that cannot be converted gives 10.0, the same as the default size.
                Dim resultado As Double
                ' Example: in a culture whose decimal separator is a comma, the setter stores 12.5
                ' as "12,5". The invariant parse rejects it because Float allows no group
                ' separators, so the current-culture parse returns 12.5. A file written as "12.5"
                ' is read by the invariant parse first.
                If Double.TryParse(campoCadenaFontSize, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, resultado) OrElse
                   Double.TryParse(campoCadenaFontSize, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, resultado) Then
                    Return resultado
                End If
                ' This is reached when neither culture can parse the text. After Dispose the text
                ' is Nothing, so TryParse fails and this value is returned as well.
                Return 10.0
            Catch ex As Exception
                Return 10.0
            End Try
        End Get
        Set(value As Double)
            ' ToString without a culture writes the number in the current culture's format, which
            ' is why the getter also tries CurrentCulture.
            campoCadenaFontSize = value.ToString
        End Set
    End Property


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Color de Fondo
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZBackground As System.Windows.Media.Brush
        Get
            ' The converter is created and disposed on each access, so every read gives a new
            ' brush made from the stored hexadecimal text.
            Using misConversiones As New Dll_Wpf_UC_Libreria_2020.Util.Conversiones.ColorHexademialToBrochaConverter
                Return misConversiones.Convert(campoCadenaColorHexadecimalBackground)
            End Using
        End Get
        Set(value As System.Windows.Media.Brush)
            Using Conv As New Dll_Wpf_UC_Libreria_2020.Util.Conversiones.ColorHexademialToBrochaConverter
                ' Whatever text ConvertBack returns for the brush is stored as is, and the getter
                ' passes that same text to Convert.
                campoCadenaColorHexadecimalBackground = Conv.ConvertBack(value)
            End Using
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Frente
    ''' </summary>
    ''' --------------------------------------------------------------------       
    Public Property ZForeground As System.Windows.Media.Brush
        Get
            Using misConversiones As New Dll_Wpf_UC_Libreria_2020.Util.Conversiones.ColorHexademialToBrochaConverter
                Return misConversiones.Convert(campoCadenaColorHexadecimalForeground)
            End Using
        End Get
        Set(value As System.Windows.Media.Brush)
            Using Conv As New Dll_Wpf_UC_Libreria_2020.Util.Conversiones.ColorHexademialToBrochaConverter
                campoCadenaColorHexadecimalForeground = Conv.ConvertBack(value)
            End Using
        End Set
    End Property

#End Region 'Propiedades públicas convertidas a propiedades públicas

#Region "Métodos NO XML"


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Constructor protegido.
    '''   El diseñador ha de usar un método [estático] para crear este objeto.
    ''' </summary>
    ''' --------------------------------------------------------------------    
    Protected Sub New()

    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Crea un objeto del tipo de esta clase.
    ''' El objeto creado tiene los datos con los valores que he decidido 
    ''' y no se copia de otro de tipo TextBox.
    ''' </summary>
    ''' <remarks>
    ''' Creo que esto no se puede heredar ni se puede sobrecargar
    ''' </remarks>
    ''' --------------------------------------------------------------------    
    Public Shared Function CreateNew() As TextBoxToXml
        ' The Protected constructor can only be called from this class or from subclasses, so
        ' outside code gets instances through CreateNew, Empty or Create. Such an instance holds
        ' the field defaults.
        Dim yo As New TextBoxToXml
        Return yo
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Crea un objeto del tipo de esta clase.
    ''' Copia los datos del objeto pasado como parámetro que ha de ser 
    ''' del tipo del control a serilizar [System.Windows.Controls.TextBox].
    ''' </summary>
    ''' <remarks>
    ''' Creo que esto no se puede heredar ni se puede sobrecargar
    ''' </remarks>
    ''' <param name="unControl">Control [TextBox] del que se copiarán los datos</param>
    ''' --------------------------------------------------------------------    
    Public Shared Function Create(ByVal unControl As System.Windows.Controls.Control) As TextBoxToXml
        ' The parameter is typed as Control, so the font and colour properties of any WPF control
        ' are copied, not only those of a TextBox.
        Dim yo As New TextBoxToXml
        With yo
            ' Each assignment goes through a Z setter, so the values are normalised on the way in:
            ' weight and style aliases become canonical names, and the size becomes
            ' current-culture text.
            .ZFontFamily = unControl.FontFamily
            .ZFontStyle = unControl.FontStyle
            .ZFontWeight = unControl.FontWeight
            .ZFontStretch = unControl.FontStretch
            .ZFontSize = unControl.FontSize
            ' The brushes are turned into hexadecimal text by the converter, so only their colour
            ' text is kept.
            .ZBackground = unControl.Background
            .ZForeground = unControl.Foreground
        End With
        Return yo
    End Function


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Vuelve a las propiedades por defecto
    ''' </summary>
    ''' --------------------------------------------------------------------            
    Public Sub Reset()
        ' These values must stay the same as the field initialisers. XMLFromCadena calls this
        ' method before parsing, so any element that is missing from the XML keeps these values.
        campoCadenaFontFamily = "Courier New"
        campoCadenaFontStyle = System.Windows.FontStyles.Normal.ToString
        campoCadenaFontWeight = System.Windows.FontWeights.Normal.ToString
        campoCadenaFontStretch = System.Windows.FontStretches.Normal.ToString
        campoCadenaFontSize = "10"
        campoCadenaColorHexadecimalBackground = "#FFFFFFFF"
        campoCadenaColorHexadecimalForeground = "#FF000000"
    End Sub


    ''' <summary>
    ''' Devuelve un objeto nuevo de esta clase. <see cref="CreateNew"/>
    ''' </summary>
    ''' 
    Public Shared Function Empty() As TextBoxToXml
        ' This returns a fresh default instance on every call, not a shared object, so changing
        ' the result never affects a later call.
        Return CreateNew()
    End Function

    ''' <summary>
    ''' This is a short summary for display or debugging: the stretch and the two colours are left
    ''' out. The raw stored text is shown without conversion.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The raw field text is formatted directly, so an unrecognised style or weight appears
        ' exactly as stored and not in its normalised form.
        Dim cadena As String = String.Format("Fuente [{0}] Estilo [{1}] Negrita [{2}] Tamaño [{3}]",
                                             campoCadenaFontFamily,
                                             campoCadenaFontStyle,
                                             campoCadenaFontWeight,
                                             campoCadenaFontSize)

        Return cadena
    End Function

    '''
    ''' ------------------------------------------------------------------------
    ''' <summary>
    ''' Devuelve una cadena de texto con el informe de si 
    ''' o no es válido este objeto
    ''' </summary>
    ''' 
    ''' -------------------------------------------------------------------------
    Friend Function ToInforme() As String
        ' The report is built in memory, one labelled line per stored field, with each label
        ' left-aligned in 17 columns by the {0,-17} format.
        Using sw As New System.IO.StringWriter(Globalization.CultureInfo.CurrentCulture)
            sw.WriteLine(" ' ----")
            ' GetCurrentMethod gives the method declared in this class, so the name shown is this
            ' class's name even when called on a subclass instance.
            sw.WriteLine(" ' {0,-17} [{1}]", "Clase", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
            ' The local time is written with the "F" full date and time pattern of the current
            ' culture, so the report text changes on every call.
            sw.WriteLine(" ' {0,-17} [{1}]", "Fecha local ", System.DateTime.Now.ToString("F"))
            sw.WriteLine(" ' Datos de esta clase")
            sw.WriteLine(" ' ------------------------------------")
            sw.WriteLine(" ' {0,-17}: [{1}]", " - FontFamily  ", campoCadenaFontFamily)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - FontStyle   ", campoCadenaFontStyle)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - FontWeight  ", campoCadenaFontWeight)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - FontStretch ", campoCadenaFontStretch)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - FontSize    ", campoCadenaFontSize)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - Background  ", campoCadenaColorHexadecimalBackground)
            sw.WriteLine(" ' {0,-17}: [{1}]", " - Foreground  ", campoCadenaColorHexadecimalForeground)
            sw.WriteLine(" ' ----")
            sw.WriteLine(" ' / Eof")
            sw.Flush()
            Return sw.ToString
        End Using
    End Function


#End Region 'Métodos NO XML


#Region "IDisposable"


    ''' -------------------------------------------------------------------- 
    ''' <summary>
    ''' Cuando los datos están liberados, no 
    ''' pueden modificarse los datos de este objeto
    ''' </summary>
    ''' --------------------------------------------------------------------         
    Public ReadOnly Property IsDisposed As Boolean
        Get
            ' This only reports the flag set by Dispose(Boolean). The class itself does not refuse
            ' property or XML calls after disposal.
            Return campoDisposedValue
        End Get
    End Property


    ''' <summary>
    ''' This flag is set once by Dispose(Boolean) and never cleared, so the clean-up code runs at
    ''' most once.
    ''' </summary>
    Private campoDisposedValue As Boolean 'Cuando es True indica qué ya se llamo a Dispose().

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Este código se añade para que Visual Basic pueda implementar 
    ''' correctamente el modelo Disposable. El Framework también contempla 
    ''' métodos para extender, desde fuera de esta clase, (en sub clases 
    ''' para implementar el modelo disposable en este tipo de clases)
    ''' </summary>
    ''' <param name="paramQuienMeLLama">Es TRUE si es una llamada del usuario de 
    ''' este objeto. Es FALSE si me ha llamado el framework</param>
    ''' <remarks>
    ''' cuando me llama el framework (el destructor = FALSE)no se tienen 
    ''' que disponer estas variables ya que lo irá haciendo el mismo 
    ''' framework. (y puede dar error) </remarks>
    ''' --------------------------------------------------------------------         
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag makes repeated Dispose calls harmless: only the first call clears the fields.
        If Not Me.campoDisposedValue Then 'Se asegura de que el recolector no haya llamado ya al método Dispose().
            ' The flag is set before the fields are cleared, so a second call that re-enters
            ' during clean-up does nothing.
            Me.campoDisposedValue = True

            If paramQuienMeLLama Then
                'Llega aquí cuando se le llama desde Dispose() de esta clase:
                'Me ha llamado el usuario. (NO:elFrameWork)
                'Se pueden disponer cosas, aunque sea un tipo referencia (una clase)
            End If

            'Nota: elimina las referencias compartidas
            'aunque no disponibles y libera memoria.

            campoCadenaFontFamily = Nothing
            ' After these assignments the text fields are Nothing. The ZFontStyle, ZFontWeight and
            ' ZFontStretch getters call ToUpper on them, so callers should not read those
            ' properties once IsDisposed is True.
            campoCadenaFontStyle = Nothing
            campoCadenaFontWeight = Nothing
            campoCadenaFontStretch = Nothing
            campoCadenaFontSize = Nothing
            campoCadenaColorHexadecimalBackground = Nothing
            campoCadenaColorHexadecimalForeground = Nothing

        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Libera la memoria de esta clase
    ''' </summary>
    ''' --------------------------------------------------------------------        
    Public Sub Dispose() Implements System.IDisposable.Dispose
        'No cambie este código. Coloque el código de limpieza en Dispose(ByVal disposing As Boolean).
        Dispose(True)
        ' Dispose(True) has already done the clean-up, so the garbage collector is told not to
        ' call a finaliser for this object.
        System.GC.SuppressFinalize(Me)
    End Sub


#End Region 'IDisposable




#Region "Generar XML"


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Codificación del XML
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property XMLCodificacion() As System.Text.Encoding
        Get
            ' The same encoding is used to read and write the file, by XMLToCadena's writer
            ' settings and by the in-memory writer in XMLFromCadena. The default is UTF-16
            ' (Encoding.Unicode). A file saved under one encoding should be opened with the same
            ' setting.
            Return campoCodificacionXML
        End Get
        Set(value As System.Text.Encoding)
            campoCodificacionXML = value
        End Set
    End Property
    '------------------------------------------------ PROPIEDAD XMLCodificacion

    Private campoCodificacionXML As System.Text.Encoding = System.Text.Encoding.Unicode

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Devuelve un nombre de nodo (Ojo: No puede llevar espacios)
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Esta cadena se usa cono el nodo raiz cuando se serializa a XML
    ''' </remarks>
    ''' --------------------------------------------------------------------
    Public Function XMLGetNombreNodoRaiz() As String
        ' The name is built from the declaring type, which is fixed to this class, so it is always
        ' "ControlTextBoxToXml" and has no spaces, as an XML element name needs. It is used both
        ' as the root element and as the default file name.
        Return String.Format("Control{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
    End Function
    '--------------------------------------------------- FUNCION XMLGetNombreNodoRaiz()


    Private Const XML_Nodo_campoCadenaFontFamily As String = "FontFamily"
    ''' <summary>
    ''' These element names are shared by XMLToCadena when writing and by XMLFromCadena when
    ''' reading. Renaming one makes files written earlier lose that value on load, and the loaded
    ''' value falls back to its default.
    ''' </summary>
    Private Const XML_Nodo_campoCadenaFontStyle As String = "FontStyle"
    Private Const XML_Nodo_campoCadenaFontWeight As String = "FontWeight"
    Private Const XML_Nodo_campoCadenaFontStretch As String = "FontStretch"
    Private Const XML_Nodo_campoCadenaFontSize As String = "FontSize"
    Private Const XML_Nodo_campoCadenaColorHexadecimalBackground As String = "Background"
    Private Const XML_Nodo_campoCadenaColorHexadecimalForeground As String = "Foreground"

    ''' <summary>
    ''' Devuelve un pequeño párrafo comentado
    ''' </summary>
    Friend Function XMLGetTextoComentarioFichero() As String

        ' This text goes into an XML comment through WriteComment, which rejects text containing
        ' "--" or ending in "-". The dotted rules and the trailing spaces keep the text valid.
        Using sw As New System.IO.StringWriter
            sw.WriteLine("")
            sw.WriteLine("     ............................................................ ")
            ' The generation time is converted to UTC, so the header does not depend on the
            ' machine's time zone. Because the time changes, two saves of the same settings never
            ' give identical files.
            sw.WriteLine("     Fecha (UTC) de generación del archivo  : {0}", Microsoft.VisualBasic.DateAndTime.Now.ToUniversalTime)
            sw.WriteLine("     Generado por la clase: {0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
            sw.WriteLine("     Contiene serializados los datos (que me interesan) de un control")
            sw.WriteLine("     Autor: mailto:contacto@autor.example")
            sw.WriteLine("     ............................................................ ")
            ' Without a final line break, these four spaces indent the closing "-->" under the
            ' comment text. They also keep the comment from ending in a hyphen.
            sw.Write("    ")
            sw.Flush()
            Return sw.ToString

        End Using

    End Function

    ''' <summary>
    ''' Devuelve el nombre completo del archivo XML y crea su carpeta si no existe
    ''' </summary>
    Public Function XMLGetNombreFichero(ByVal soloElNombreFicheroSinExtension As String) As String
        '
        If ((String.IsNullOrEmpty(soloElNombreFicheroSinExtension))) Then
            ' Both Nothing and "" are rejected before any path is built, because Path.Combine
            ' would otherwise yield a folder and file with no name.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("DESCRIPCION: ")
                sw.WriteLine("La cadena recibida como [solo] el nombre del fichero no es correcta ")
                sw.WriteLine("Cadena recibida = [{0} ]", soloElNombreFicheroSinExtension)
                sw.WriteLine("/Eof")
                ' The composed diagnostic text, naming the module, class and method, is given to
                ' the exception's single-string constructor.
                Throw New ArgumentNullException(sw.ToString)
            End Using
        End If
        Try
            ' Example: "ControlTextBoxToXml" becomes
            ' ApplicationData\evsatix\ControlTextBoxToXml\ControlTextBoxToXml.xml, a folder and a
            ' file that share the given name.
            Dim Carpeta As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            Carpeta = System.IO.Path.Combine(Carpeta, "evsatix")
            Carpeta = System.IO.Path.Combine(Carpeta, soloElNombreFicheroSinExtension)
            Dim NombreArchivo As String = System.IO.Path.Combine(Carpeta, String.Format("{0}.xml", soloElNombreFicheroSinExtension))
            ' The folder is created here, so a later XMLSaveFile on the returned path does not
            ' fail for a missing directory. CreateDirectory also creates "evsatix" if needed. Only
            ' the path is returned; the file itself is not created.
            If Not System.IO.Directory.Exists(Carpeta) Then
                System.IO.Directory.CreateDirectory(Carpeta)
            End If
            Return NombreArchivo
        Catch ex2 As Exception
            ' Failures such as an invalid path character or denied access are rethrown as a
            ' general Exception. The original exception is kept as InnerException.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex2.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex2)
            End Using
        End Try

    End Function


    ''' <summary>
    ''' Devuelve el nombre completo del archivo XML usando el nombre del nodo raíz
    ''' </summary>
    Public Function XMLGetNombreFichero() As String

        ' This is the usual per-user location for this class, based on the fixed root name.
        Return XMLGetNombreFichero(XMLGetNombreNodoRaiz())

    End Function


    ''' ------------------------------------------------------------------------
    ''' <summary>
    ''' Abre el archivo y densérializa los datos de los campos
    ''' </summary>
    ''' <param name="paramNombreFicheroXML"></param>
    ''' <see cref="XMLSaveFile"></see>
    ''' <returns>En el primer paso devuelve la cadena XML</returns>
    ''' -------------------------------------------------------------------------
    Public Function XMLOpenFile(ByVal paramNombreFicheroXML As String) As String
        Try
            Dim XMLCadena As String = String.Empty
            ' The file is read as a whole with XMLCodificacion as the fallback encoding. The whole
            ' text is then handed to XMLFromCadena, which resets and fills the fields.
            Using sr As New System.IO.StreamReader(paramNombreFicheroXML, Me.XMLCodificacion)
                XMLCadena = sr.ReadToEnd
            End Using
            '
            XMLFromCadena(XMLCadena)
            '
            Return XMLCadena

        Catch ex1 As System.IO.FileNotFoundException
            ' A missing file is rethrown as the same exception type, so callers can still catch
            ' FileNotFoundException. The method, class and module names are added to the message.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex1.Message)
                sw.WriteLine("/Eof")
                Throw New System.IO.FileNotFoundException(sw.ToString, ex1)
            End Using

        Catch ex2 As Exception
            ' Any other failure, including one already wrapped by XMLFromCadena, is wrapped again
            ' as a general Exception, so InnerException may be nested two levels deep.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex2.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex2)
            End Using
        End Try

    End Function
    '----------------------------------------------------- SUB XMLOpenFile()


    ' ------------------------------------------------------------------------
    ''' <summary>
    ''' Guarda todos los datos de un control serializados
    ''' </summary>
    ''' <param name="paramNombreFicheroXML">Nombre del archivo XML que contiene el 
    ''' documento a guardar</param>
    ''' <see cref="XMLOpenFile"/>
    ''' -------------------------------------------------------------------------
    Public Sub XMLSaveFile(ByVal paramNombreFicheroXML As String)
        ' The document is built before the file is opened, so if serialisation fails no existing
        ' file is truncated.
        Dim textoXML As String
        Try
            textoXML = Me.XMLToDocumento
            ' FileMode.Create overwrites an existing file or creates a new one. The folder must
            ' already exist; XMLGetNombreFichero creates it.
            Dim misalida As New System.IO.FileStream(paramNombreFicheroXML, System.IO.FileMode.Create)
            ' Disposing the StreamWriter also closes the FileStream it wraps, so the file is
            ' flushed and released when the Using block ends.
            Using sw As New System.IO.StreamWriter(misalida, Me.XMLCodificacion)
                sw.Write(textoXML)
            End Using

        Catch ex As Exception
            ' Any I/O or serialisation error is rethrown as a general Exception, with the original
            ' kept as InnerException.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try

    End Sub

    ''' <summary>
    ''' The user picks a target path in a dialog, and the XML document with its header comment is
    ''' written there. This must run on a thread that can show WPF dialogs.
    ''' </summary>
    Public Sub XMLSaveFileDialog()
        Dim NombreArchivo As String
        Try
            Dim miDialogo As New Microsoft.Win32.SaveFileDialog
            With miDialogo
                .DefaultExt = ".xml"
                .Filter = "xml documents (.xml)|*.xml"
                ' ShowDialog returns a nullable Boolean: only True saves. If the user cancels or
                ' the result is Nothing, nothing is written and no error is raised.
                If .ShowDialog Then
                    NombreArchivo = .FileName
                    Me.XMLSaveFile(NombreArchivo)
                End If
            End With

        Catch ex As Exception
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try

    End Sub

    ''' <summary>
    ''' This is the dialog counterpart of XMLOpenFile. The fields change only if the user confirms a
    ''' file, and the XML text read is discarded.
    ''' </summary>
    Public Sub XMLOpenFileDialog()
        Dim NombreArchivo As String

        Try
            Dim miDialogo As New Microsoft.Win32.OpenFileDialog
            With miDialogo
                .DefaultExt = ".xml"
                .Filter = "Xml documents (.xml)|*.xml"
                ' The same nullable result rule applies here: cancelling leaves the current
                ' settings untouched.
                If .ShowDialog Then
                    NombreArchivo = .FileName
                    XMLOpenFile(NombreArchivo)
                End If
            End With
        Catch ex As Exception
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try

    End Sub


    ''' -------------------------------------------------------------------------------
    ''' <summary>
    ''' Exporta los valores de una clase a un documento XML (con comentarios)
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Function XMLToDocumento() As String
        ' The commented form, with the XML declaration and header comment, is what XMLSaveFile
        ' writes to disk.
        Try
            '
            ' ---------------------------------- Comentarios a la clase
            XMLToDocumento = XMLToCadena(True)
            '
        Catch ex As Exception
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Function

    ''' -------------------------------------------------------------------------------
    ''' <summary>
    ''' Exporta los valores de una clase a un documento XML sin comentarios
    ''' </summary>
    ''' ------------------------------------------------------------------------------
    Public Function XMLToCadena() As String
        ' This is the compact form: no XML declaration and no header comment, though the output is
        ' still indented.
        Return XMLToCadena(False)
    End Function

    ''' ------------------------------------------------------------------------
    ''' <summary>
    ''' Devuelve el contenido del archivo XML con las cabeceras (comentarios)
    ''' </summary>
    ''' <param name="paramMostrarComentarios"></param>
    ''' -------------------------------------------------------------------------
    Public Function XMLToCadena(ByVal paramMostrarComentarios As Boolean) As String
        Dim cadenaXML As String = String.Empty
        Try
            ' The XML is written to a memory buffer first and read back as a string. 1024 is only
            ' the initial capacity; the stream grows as needed.
            Dim salidaXMLStream As New System.IO.MemoryStream(1024)
            'Convierte a XML
            Dim configurador As New System.Xml.XmlWriterSettings
            With configurador
                ' Indented output puts whitespace nodes between elements. XMLFromCadena reads them
                ' as non-elements and skips them.
                .Indent = True
                .IndentChars = "    "
                .ConformanceLevel = System.Xml.ConformanceLevel.Document
                .Encoding = Me.campoCodificacionXML
                ' The declaration is written only together with the comments, so the commented
                ' document carries an encoding declaration taken from XMLCodificacion.
                .OmitXmlDeclaration = True
                If paramMostrarComentarios Then .OmitXmlDeclaration = False
            End With
            '
            Using myXMLWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(salidaXMLStream, configurador)
                '
                myXMLWriter.WriteStartElement(XMLGetNombreNodoRaiz())
                ' The comment is placed inside the root element, before the seven value elements.
                ' The reader ignores it because IgnoreComments is set.
                If paramMostrarComentarios Then
                    myXMLWriter.WriteComment(XMLGetTextoComentarioFichero)
                End If
                ' The elements are written in a fixed order: FontFamily, FontStyle, FontWeight,
                ' FontStretch, FontSize, Background, Foreground. XMLFromCadena tests the names in
                ' this same order.
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaFontFamily, campoCadenaFontFamily)
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaFontStyle, campoCadenaFontStyle)
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaFontWeight, campoCadenaFontWeight)
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaFontStretch, campoCadenaFontStretch)
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaFontSize, campoCadenaFontSize)
                '
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaColorHexadecimalBackground, campoCadenaColorHexadecimalBackground)
                myXMLWriter.WriteElementString(XML_Nodo_campoCadenaColorHexadecimalForeground, campoCadenaColorHexadecimalForeground)
                '
                myXMLWriter.WriteEndElement()
                ' Flush pushes all buffered output into the memory stream before it is read back.
                ' Without it, the read could return a partial document.
                myXMLWriter.Flush()
                '-----------------------------------
                '
                Using miXMLStreamReader As New System.IO.StreamReader(salidaXMLStream)
                    ' Writing leaves the stream position at the end, so it is moved back to the
                    ' start; otherwise ReadToEnd would return an empty string.
                    salidaXMLStream.Seek(0, IO.SeekOrigin.Begin)
                    cadenaXML = miXMLStreamReader.ReadToEnd
                End Using
            End Using

        Catch
            Throw
        End Try
        Return cadenaXML
    End Function


    ''' ------------------------------------------------------------------------
    ''' <summary>
    ''' Lee datos desde una cadena XML (supuestamente) correcta y serializa 
    ''' los datos
    ''' </summary>
    ''' <param name="paramUnaCadenaXML">
    ''' Un XML válido (no tiene porqué comentarios)
    ''' </param>
    ''' <remarks>No puede recibir nothing. En ese caso se deduce un error 
    ''' grave en el programador</remarks>
    ''' -------------------------------------------------------------------------
    Public Sub XMLFromCadena(ByVal paramUnaCadenaXML As String)
        ' Nothing is treated as a programming error and throws at once, before Reset, so the
        ' current values are kept.
        If paramUnaCadenaXML Is Nothing Then
            Throw New ArgumentNullException("UnaCadenaXML", "La [cadena] con el documento XML no puede ser nothing")
        End If
        ' An empty string only restores the defaults. No parsing is attempted, so no exception is
        ' raised.
        If paramUnaCadenaXML.Length = 0 Then
            'Raro es que llegue aquí
            Me.Reset()
            Exit Sub
        Else
            ' Reset runs before parsing, so every element that is absent from the XML ends up with
            ' its default, not with the previous value.
            Me.Reset()
        End If
        '
        '
        Try
            '
            Using mistream As New System.IO.MemoryStream(2048)
                ' The text is encoded with XMLCodificacion into a memory stream because the
                ' XmlReader is created from a stream here. Flush and the rewind to the start are
                ' needed before reading.
                Using sw As New System.IO.StreamWriter(mistream, Me.XMLCodificacion)
                    sw.Write(paramUnaCadenaXML)
                    sw.Flush()
                    mistream.Seek(0, System.IO.SeekOrigin.Begin)
                    '
                    Dim readerSettings As New System.Xml.XmlReaderSettings With {
                    .Async = False,
                    .IgnoreComments = True
                                                                                }
                    '
                    'http://www.codeproject.com/Tips/888877/A-Serializable-Dictionary-with-Xml-Serialiazation
                    Using myXMLReader As System.Xml.XmlReader = Xml.XmlReader.Create(mistream, readerSettings)
                        ' MoveToContent skips the declaration and any leading whitespace or
                        ' comments, and stops on the root element. The loop then reads its child
                        ' elements; the root's own name matches none of the tests.
                        myXMLReader.MoveToContent()
                        While myXMLReader.Read
                            ' Each If below tests the reader's name again after the previous
                            ' ReadElementString has moved on. In compact XML the reader then sits
                            ' on the next element, so elements written in XMLToCadena's order are
                            ' all consumed in one pass. In indented XML it sits on whitespace, and
                            ' the next Read reaches the next element.
                            If (myXMLReader.NodeType = Xml.XmlNodeType.Element) Then
                                ' Busca control 1
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaFontFamily) Then
                                    ' ReadElementString returns the element's text and moves the
                                    ' reader past its end tag. An element with child elements
                                    ' throws an XmlException, which the handler below ignores.
                                    campoCadenaFontFamily = myXMLReader.ReadElementString
                                End If
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaFontStyle) Then
                                    campoCadenaFontStyle = myXMLReader.ReadElementString
                                End If
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaFontWeight) Then
                                    campoCadenaFontWeight = myXMLReader.ReadElementString
                                End If
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaFontStretch) Then
                                    campoCadenaFontStretch = myXMLReader.ReadElementString
                                End If
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaFontSize) Then
                                    campoCadenaFontSize = myXMLReader.ReadElementString
                                End If

                                ' Example: for "<Background>#FF00FF00</Background>" the stored
                                ' text becomes "#FF00FF00", and ZBackground converts it to a brush
                                ' only when read.
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaColorHexadecimalBackground) Then
                                    campoCadenaColorHexadecimalBackground = myXMLReader.ReadElementString
                                End If
                                If myXMLReader.Name.Equals(XML_Nodo_campoCadenaColorHexadecimalForeground) Then
                                    campoCadenaColorHexadecimalForeground = myXMLReader.ReadElementString
                                End If
                            End If
                        End While
                    End Using
                End Using
            End Using

        Catch error_desconocido As Xml.XmlException
            'Es posible que la cadena no contenga valores o que no cumpla con las 
            'exigencias del serializador
        Catch error_conversion As InvalidCastException
            'Dependiendo del tipo de excepción que pueda generar el serializador
        Catch ex As Exception
            ' XmlException and InvalidCastException are caught above without being rethrown. In
            ' those cases the fields keep the defaults from Reset plus any values read before the
            ' error. Any other failure is wrapped as a general Exception, with the original kept
            ' as InnerException.
            Using sw As New System.IO.StringWriter
                sw.Write("ERROR EN:")
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Module.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.Name)
                sw.Write(">{0}", System.Reflection.MethodInfo.GetCurrentMethod.Name)
                sw.WriteLine(".")
                sw.WriteLine("MENSAJE DEL SISTEMA: ")
                sw.WriteLine(ex.Message)
                sw.WriteLine("/Eof")
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try
    End Sub


#End Region 'Generar XML

End Class
