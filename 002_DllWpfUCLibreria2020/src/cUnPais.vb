' Holds one country record as eleven strings: ISO 3166 codes, names in several languages, capital,
' top-level domain, phone prefix and notes, with a subclass that stands for an empty country.
' Outside code gets instances only through the shared factories or the copy constructor, because
' the parameterless constructor is protected. ToString gives a fixed-width row for list display:
' for ESP, ES, España it returns "| ESP | ES | España" with the name padded to 35 characters, so
' the columns line up in a monospaced font such as the Courier New the combo box sets.
' ToCsvCabeceras and ToCsvRegistro produce a header block and one quoted, comma-separated record
' with the same eleven columns in the same order. Dispose clears every field and sets the flag
' that IsDisposed reports.
Imports System.IO
<Serializable()> _
Public Class UnPaisVo
    Implements IDisposable


    ''' <summary>
    ''' All eleven values are free strings with no validation; Codigo_Numerico is text too, so the
    ''' value is kept exactly as given, leading zeros included.
    ''' </summary>
    Property Codigo_ISO_3166_ALPHA_2 As String
    Property Codigo_ISO_3166_ALPHA_3 As String
    Property Codigo_Numerico As String
    Property Nombre_ISO_oficial As String
    Property Nombre_Español As String
    Property Nombre_Ingles As String
    Property Nombre_Frances As String
    Property Capital_DelPais As String
    Property Dominio_Nivel_Superior As String
    Property Prefijo_Telefonico_Internacional As String
    Property Observaciones As String


    ''' <summary>
    ''' Protected so outside code must use CreateNew, Create or the copy constructor, while
    ''' UnPaisVoNothing can still chain to it; a new instance has every property set to Nothing.
    ''' </summary>
    Protected Sub New()

    End Sub
    ''' <summary>
    ''' Returns an instance whose properties are all Nothing; callers fill the properties
    ''' afterwards.
    ''' </summary>
    Public Shared Function CreateNew() As UnPaisVo
        Dim ret As New UnPaisVo()
        Return ret
    End Function

    ''' <summary>
    ''' Arguments map one to one onto properties in declaration order, and nothing is checked, so
    ''' Nothing or empty strings are stored as given.
    ''' </summary>
    Public Shared Function Create(ParamCodigo_ISO_3166_ALPHA_2 As String,
                           ParamCodigo_ISO_3166_ALPHA_3 As String,
                           paramCodigo_Numerico As String,
                           ParamNombre_ISO_oficial As String,
                           ParamNombre_Español As String,
                           ParamNombre_Ingles As String,
                           ParamNombre_Frances As String,
                           paramCapitalDelPais As String,
                           paramDominioDeNivelSuperior As String,
                           paramPrefijoTelefonicoInternacional As String,
                           paramObservaciones As String) As UnPaisVo
        Dim ret As New UnPaisVo With {
            .Codigo_ISO_3166_ALPHA_2 = ParamCodigo_ISO_3166_ALPHA_2,
            .Codigo_ISO_3166_ALPHA_3 = ParamCodigo_ISO_3166_ALPHA_3,
            .Codigo_Numerico = paramCodigo_Numerico,
            .Nombre_ISO_oficial = ParamNombre_ISO_oficial,
            .Nombre_Español = ParamNombre_Español,
            .Nombre_Ingles = ParamNombre_Ingles,
            .Nombre_Frances = ParamNombre_Frances,
            .Capital_DelPais = paramCapitalDelPais,
            .Dominio_Nivel_Superior = paramDominioDeNivelSuperior,
            .Prefijo_Telefonico_Internacional = paramPrefijoTelefonicoInternacional,
            .Observaciones = paramObservaciones}

        Return ret
    End Function



    ''' <summary>
    ''' Produces a separate instance with the same eleven values; a Nothing argument throws
    ''' NullReferenceException on the first property read. Strings are immutable, so sharing their
    ''' references is enough for the copy.
    ''' </summary>
    Public Shared Function Create(paramUnObjetoPaisVo As UnPaisVo) As UnPaisVo
        Dim ret As UnPaisVo = New UnPaisVo With {
            .Codigo_ISO_3166_ALPHA_2 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_2,
            .Codigo_ISO_3166_ALPHA_3 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_3,
            .Codigo_Numerico = paramUnObjetoPaisVo.Codigo_Numerico,
            .Nombre_ISO_oficial = paramUnObjetoPaisVo.Nombre_ISO_oficial,
            .Nombre_Español = paramUnObjetoPaisVo.Nombre_Español,
            .Nombre_Ingles = paramUnObjetoPaisVo.Nombre_Ingles,
            .Nombre_Frances = paramUnObjetoPaisVo.Nombre_Frances,
            .Capital_DelPais = paramUnObjetoPaisVo.Capital_DelPais,
            .Dominio_Nivel_Superior = paramUnObjetoPaisVo.Dominio_Nivel_Superior,
            .Prefijo_Telefonico_Internacional = paramUnObjetoPaisVo.Prefijo_Telefonico_Internacional,
            .Observaciones = paramUnObjetoPaisVo.Observaciones}

        Return ret
    End Function

    ''' <summary>
    ''' Public copy constructor doing the same field-by-field copy as Create(UnPaisVo); a new
    ''' property has to be added here, in both Create overloads and in both CSV methods.
    ''' </summary>
    Public Sub New(paramUnObjetoPaisVo As UnPaisVo)


        Codigo_ISO_3166_ALPHA_2 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_2
        Codigo_ISO_3166_ALPHA_3 = paramUnObjetoPaisVo.Codigo_ISO_3166_ALPHA_3
        Codigo_Numerico = paramUnObjetoPaisVo.Codigo_Numerico
        Nombre_ISO_oficial = paramUnObjetoPaisVo.Nombre_ISO_oficial
        Nombre_Español = paramUnObjetoPaisVo.Nombre_Español
        Nombre_Ingles = paramUnObjetoPaisVo.Nombre_Ingles
        Nombre_Frances = paramUnObjetoPaisVo.Nombre_Frances
        Capital_DelPais = paramUnObjetoPaisVo.Capital_DelPais
        Dominio_Nivel_Superior = paramUnObjetoPaisVo.Dominio_Nivel_Superior
        Prefijo_Telefonico_Internacional = paramUnObjetoPaisVo.Prefijo_Telefonico_Internacional
        Observaciones = paramUnObjetoPaisVo.Observaciones

    End Sub

    ''' <summary>
    ''' Sobrecarga del método ToString()
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        '' Eje en 3 columnas: | ESP | ES | Info adicional aquí...        |
        Return String.Format("| {0,3} | {1,2} | {2,-35}", Codigo_ISO_3166_ALPHA_3, Codigo_ISO_3166_ALPHA_2, Nombre_ISO_oficial)
    End Function

    ''' <summary>
    ''' Método estático que coge las 
    ''' cabeceras del archivo CSV 
    ''' </summary>
    ''' <returns>
    ''' Devuelve las líneas de comentario y la línea de cabeceras del CSV
    ''' </returns>
    Shared Function ToCsvCabeceras() As String
        ' Builds four comment lines, each ending in a newline, then the header line, which also
        ' starts with ';' and has no trailing newline, so the caller adds the line break before
        ' the first record.
        Dim resultado As String
        Using sw = New StringWriter()
            sw.WriteLine("; -----------------------------------")
            sw.WriteLine("; Países según el código ISO 3166    ")
            sw.WriteLine("; Fecha de creación [2020-01-03]     ")
            sw.WriteLine("; -----------------------------------")

            ' Most labels match the property names, but Capital_Del_Pais and Top_Level_Domain
            ' differ, so code that maps columns by header must use these labels; the order matches
            ' ToCsvRegistro. Chr(34) is the double quote around each label.
            sw.Write(";{0}{1}{0},", Chr(34), "Codigo_ISO_3166_ALPHA_2")
            sw.Write("{0}{1}{0},", Chr(34), "Codigo_ISO_3166_ALPHA_3")
            sw.Write("{0}{1}{0},", Chr(34), "Codigo_Numerico")
            sw.Write("{0}{1}{0},", Chr(34), "Nombre_ISO_oficial")
            sw.Write("{0}{1}{0},", Chr(34), "Nombre_Español")
            sw.Write("{0}{1}{0},", Chr(34), "Nombre_Ingles")
            sw.Write("{0}{1}{0},", Chr(34), "Nombre_Frances")
            sw.Write("{0}{1}{0},", Chr(34), "Capital_Del_Pais")
            sw.Write("{0}{1}{0},", Chr(34), "Top_Level_Domain")
            sw.Write("{0}{1}{0},", Chr(34), "Prefijo_Telefonico_Internacional")
            sw.Write("{0}{1}{0}", Chr(34), "Observaciones")
            sw.Flush()
            ' The text is read inside the Using block, before the writer is disposed.
            resultado = sw.ToString()
        End Using

        Return resultado
    End Function

    ''' <summary>
    ''' Método que convierte un objeto
    ''' PaisVo a un registro CSV
    ''' separado por comas
    ''' </summary>
    Function ToCsvRegistro() As String

        '' Montamos la cadena CSV usando como almohadilla " (comillas dobles)
        Dim resultado As String
        ' Each field is quoted and followed by a comma except the last, giving exactly eleven
        ' fields and no line break; with Codigo_ISO_3166_ALPHA_2 = ES the record starts with
        ' "ES",.
        Using sw = New StringWriter()

            ' EscaparComillas doubles embedded quotes, so a value Ab"c is written as "Ab""c"; a
            ' Nothing field formats as empty and is written as "".
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Codigo_ISO_3166_ALPHA_2))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Codigo_ISO_3166_ALPHA_3))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Codigo_Numerico))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Nombre_ISO_oficial))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Nombre_Español))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Nombre_Ingles))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Nombre_Frances))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Capital_DelPais))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Dominio_Nivel_Superior))
            sw.Write("{0}{1}{0},", Chr(34), EscaparComillas(Prefijo_Telefonico_Internacional))
            sw.Write("{0}{1}{0}", Chr(34), EscaparComillas(Observaciones))

            sw.Flush()
            resultado = sw.ToString()
        End Using
        Return resultado
    End Function


    ''' <summary>
    ''' Duplica las comillas dobles de un campo CSV. Nothing se devuelve tal cual.
    ''' </summary>
    Private Shared Function EscaparComillas(valor As String) As String
        ' Nothing passes through unchanged, so Replace is never called on it, and String.Format
        ' then writes it as an empty field.
        If valor Is Nothing Then Return Nothing
        Return valor.Replace("""", """""")
    End Function

#Region "IDisposable Support Ordenación y Búsqueda Binaria"
    ''' <summary>
    ''' Set once by Dispose(Boolean) and never reset; it is serialized along with the other fields.
    ''' </summary>
    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    ''' <summary>
    ''' The flag is set before the fields are cleared, so every call after the first does nothing.
    ''' Both branches reach the same clearing, so paramQuienMeLLama changes nothing here. Properties
    ''' stay writable afterwards, and reading them returns Nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            '' el usuario Dispose
            If paramQuienMeLLama Then
                '' libero recursos de campos administrados disponibles
                '==============================================================
            End If
            '' Libero recursos de campos obligatorios
            '==============================================================
            Codigo_ISO_3166_ALPHA_2 = Nothing
            Codigo_ISO_3166_ALPHA_3 = Nothing
            Codigo_Numerico = Nothing
            Nombre_ISO_oficial = Nothing
            Nombre_Español = Nothing
            Nombre_Ingles = Nothing
            Nombre_Frances = Nothing
            Capital_DelPais = Nothing
            Dominio_Nivel_Superior = Nothing
            Prefijo_Telefonico_Internacional = Nothing
            Observaciones = Nothing
        End If

    End Sub

    '' Este código añadido por Visual Basic se incluye así para implementar Disposable correctamente.
    Public Sub Dispose() Implements IDisposable.Dispose
        '' no cambie este código. Coloque el código de limpieza en Dispose(ByVal paramQuienMeLLama As Boolean).
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, as the standard dispose
        ' pattern does.
        GC.SuppressFinalize(Me)
    End Sub


#End Region


End Class


''' <summary>
''' Empty-country subtype, serializable like its base; its ToString returns an empty string, so a
''' list showing it displays a blank entry.
''' </summary>
<Serializable()>
Public Class UnPaisVoNothing
    Inherits UnPaisVo
    ''' <summary>
    ''' Chains to the protected base constructor, so every property starts as Nothing, and outside
    ''' code has to go through CreateNew.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Shadows hides the base CreateNew, so UnPaisVoNothing.CreateNew returns the derived type;
    ''' UnPaisVo.CreateNew still gives a plain UnPaisVo.
    ''' </summary>
    Public Shared Shadows Function CreateNew() As UnPaisVoNothing
        Dim ret As New UnPaisVoNothing()
        Return ret
    End Function
    ''' <summary>
    ''' Ignores every argument and returns an instance with all properties Nothing; being Private,
    ''' it can be called only inside this class.
    ''' </summary>
    Private Overloads Shared Function Create(ParamCodigo_ISO_3166_ALPHA_2 As String,
                           ParamCodigo_ISO_3166_ALPHA_3 As String,
                           paramCodigo_Numerico As String,
                           ParamNombre_ISO_oficial As String,
                           ParamNombre_Español As String,
                           ParamNombre_Ingles As String,
                           ParamNombre_Frances As String,
                           paramCapitalDelPais As String,
                           paramDominioDeNivelSuperior As String,
                           paramPrefijoTelefonicoInternacional As String,
                           paramObservaciones As String) As UnPaisVoNothing
        Dim ret As New UnPaisVoNothing()

        Return ret
    End Function

    '' 20180717- Añado que devuelva siempre el mismo objeto
    Shadows Shared Function Parse(paramcadenaEntrada As String) As UnPaisVoNothing
        ' Ignores the input string; each call builds a new empty instance through CreateNew.
        Return CreateNew()
    End Function

    ''' <summary>
    ''' Sobrecarga del método ToString()
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String

        ' Overrides the base method, so the text is empty even when the object is reached through
        ' a UnPaisVo reference.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Devuelve un registro CSV vacío
    ''' </summary>
    Overloads Function ToCsvRegistro() As String

        ' Declared Overloads rather than Overrides, so it applies only when the variable is typed
        ' UnPaisVoNothing; through a UnPaisVo reference the base method runs and returns eleven
        ' empty quoted fields, "","",... and so on.
        Return String.Empty

    End Function

   
End Class
