Namespace Util


    ''' <summary>
    ''' The report lines use the template "{0,-20} : [{1}]", so the label is left-aligned and padded
    ''' to 20 characters. For example, "Source" with "MyApp" becomes "Source" plus 14 spaces, then "
    ''' : [MyApp]".
    ''' </summary>
    <Serializable()>
    Public Class MyException
        Inherits System.Exception

        ''' <summary>
        ''' Datos referentes a esta clase, para poder identificarla y diferenciarla de las demás
        ''' </summary>
        Private Const DESCRIPCION_TRABAJO_CLASE As String = "Clase Base que debe heredarse"

        ''' <summary>
        ''' La propiedad Helplink es del Sistema se puede complementar 
        ''' No hay ningun patrón de contenido
        ''' Se supone que es solo información
        ''' </summary>
        Public Overrides Property HelpLink As String = "https://docs.microsoft.com/es-es/dotnet/api/system.exception"


        ''' <summary>
        ''' Para guardar infomación del texto del error
        ''' </summary>
        Public ReadOnly Property TextoDelError As String = String.Empty


        ''' <summary>
        ''' Se definen varios constructores en esta clase Class:
        ''' 
        ''' - Uno con información vacía pero informativa que indica que se ha producido un error
        ''' - Otro con la información del error, con el mensaje que el sistema genere y con la descripción que se recibe como parámetro
        ''' - Otro con el mensaje del error del sistema, similar al anterior pero más que otra cosa tiene información de como lo ha generado
        ''' 
        ''' Tambien heredamos el crear un constructor equivalente que tenga en cuenta como se ha generado este error
        ''' 
        ''' </summary>
        Protected Sub New()
            ' Se genera la clase sin parámetros, como un informe básico de error
            MyBase.New("Error no previsto")
        End Sub

        ''' <summary>
        ''' TextoDelError is assigned before the arguments are checked, and both checks throw
        ''' ArgumentException after the base exception is already built.
        ''' </summary>
        Protected Friend Sub New(ByVal message As String, innerException As System.Exception)
            ' Se genera la clase con uno de los mensajes básicos que necesitamos
            MyBase.New(message, innerException)

            ' Asigna el texto del error para tenerlo en cuenta en un momento dado
            TextoDelError = message

            ' Debemos controlar que los parámetros principales NO son nulos
            If String.IsNullOrWhiteSpace(message) Then
                Throw New ArgumentException("Falta un [Mensaje] describiendo el error", NameOf(message))
            End If
            If (innerException Is Nothing) Then
                Throw New ArgumentException("Falta el objeto [System.Exception] que contiene el error", innerException)
            End If

        End Sub

        ''' <summary>
        ''' innerException must not be Nothing, because its Message is read to build the base
        ''' message.
        ''' </summary>
        Protected Sub New(ByVal innerException As System.Exception)
            ' Se genera la clase con un error de TIPO [Exception] que el sistema ofrece, promocionando el error
            MyBase.New(innerException.Message, innerException)
        End Sub

        ''' <summary>
        ''' A serializable exception needs this constructor so that it can be deserialized.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
            ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            TextoDelError = info.GetString("TextoDelError")
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo,
            ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("TextoDelError", TextoDelError)
        End Sub


        Public Sub New(ByVal paramSource As String,
                       ByVal paramTargetSite As String,
                       ByVal paramTextoDelError As String,
                       ByVal paramExcepcion As System.Exception)

            ' GenerarMensaje is Shared because it runs inside the MyBase.New arguments, before
            ' instance members can be used.
            MyBase.New(GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion), paramExcepcion)

            ' Asigna el texto del error para tenerlo en cuenta en un momento dado
            TextoDelError = GenerarMensaje(paramSource, paramTargetSite, paramTextoDelError, paramExcepcion)

        End Sub


        ''' <summary>
        ''' Each call reads DateTime.Now, so the report carries the time of the call in the current
        ''' culture's full date and time format ("F").
        ''' </summary>
        Private Shared Function GenerarMensaje(ByVal paramSource As String, ByVal paramTargetSite As String, ByVal paramTextoDelError As String, ByVal paramExcepcion As System.Exception) As String

            ' Ese va a ser el formato de que se ha informado
            Const formatoOut = "{0,-20} : [{1}]"

            ' Formatting uses the current culture, so dates and numbers in the report follow the
            ' user's regional settings.
            Using swt As System.IO.StringWriter = New System.IO.StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                With swt
                    .WriteLine("----")
                    .WriteLine("PROBLEMA - ERROR")
                    .WriteLine("----")
                    .WriteLine(formatoOut, "Fecha local ", DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    .WriteLine(formatoOut, "Manejador del error", DESCRIPCION_TRABAJO_CLASE)
                    ' GetCurrentMethod here is GenerarMensaje itself, so this line always names
                    ' MyException and its module, even when a subclass is the one thrown.
                    .WriteLine(formatoOut, "Situación", String.Format("{0} > {1} ", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name))
                    .WriteLine("----")

                    ' Se ha generado un error interno, que deberemos indicar
                    .WriteLine(formatoOut, "Error local", "Lugar donde se produce el error")

                    ' Empty or whitespace-only values print a placeholder, so every report keeps
                    ' the same set of lines.
                    If (String.IsNullOrWhiteSpace(paramSource)) Then
                        .WriteLine(formatoOut, "Source", "No esta declarado")
                    Else
                        .WriteLine(formatoOut, "Source", paramSource)
                    End If

                    If (String.IsNullOrWhiteSpace(paramTargetSite)) Then
                        .WriteLine(formatoOut, "TargetSite", "No esta declarada")
                    Else
                        .WriteLine(formatoOut, "TargetSite", paramTargetSite)
                    End If

                    ' A missing text is labelled "TextoDelError", while a present text is labelled
                    ' "Message".
                    If (String.IsNullOrWhiteSpace(paramTextoDelError)) Then
                        .WriteLine(formatoOut, "TextoDelError", "No esta declarado")
                    Else
                        .WriteLine(formatoOut, "Message", paramTextoDelError)
                    End If

                    ' The system-error block appears only when an exception was supplied. Source,
                    ' StackTrace and TargetSite lines are left out when they are Nothing, which is
                    ' the case for an exception that was never thrown.
                    If (Not IsNothing(paramExcepcion)) Then
                        ' Deberemos hacer y mostrar la información del error
                        .WriteLine("---")
                        .WriteLine(formatoOut, "Error del sistema", "Descripción")

                        If paramExcepcion.GetType() Is Nothing Then
                            .WriteLine(formatoOut, "GetType", "No esta declarado")
                        Else
                            .WriteLine(formatoOut, "GetType", paramExcepcion.GetType().ToString())
                        End If

                        If Not paramExcepcion.Source Is Nothing Then
                            .WriteLine(formatoOut, "Source", paramExcepcion.Source.ToString())
                        End If

                        If Not paramExcepcion.StackTrace Is Nothing Then
                            .WriteLine(formatoOut, "StackTrace", paramExcepcion.StackTrace.ToString())
                        End If

                        If Not paramExcepcion.TargetSite Is Nothing Then
                            .WriteLine(formatoOut, "TargetSite", paramExcepcion.TargetSite.ToString())
                        End If

                        If (String.IsNullOrWhiteSpace(paramExcepcion.Message)) Then
                            .WriteLine(formatoOut, "Message", "No esta declarado")
                        Else
                            .WriteLine(formatoOut, "Message", paramExcepcion.Message)
                        End If

                    End If

                    .WriteLine("---")
                    .WriteLine("/ Eof")

                    .Flush()

                    GenerarMensaje = .ToString()

                End With

            End Using

        End Function

    End Class

End Namespace
