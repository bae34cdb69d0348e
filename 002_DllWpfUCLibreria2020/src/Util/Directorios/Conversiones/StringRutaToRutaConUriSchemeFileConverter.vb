Option Strict On

Imports System.IO
Imports System.Windows.Data

Namespace Util.Directorios.Conversiones

    '
    ' Resumen:
    '     Convierte un valor.En implementaciones de Windows Presentation Foundation (WPF),
    '     puede enlazar valores convertidos o transferidos a propiedades cuyo valor se
    '     basa en otro valor.
    <ValueConversion(GetType(String), GetType(FileInfo))>
    Friend Class StringRutaToRutaConUriSchemeFileConverter
        Implements System.Windows.Data.IValueConverter
        Implements IDisposable

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Adds the Uri.UriSchemeFile text and Uri.SchemeDelimiter in front of the path and turns every "\" into "/". Input
        ''' that already starts with that text is returned unchanged, slashes included.
        ''' </summary>
        Public Shared Function Convert(paramNombreFicheroString As String) As String

            ' Whitespace-only input throws here. ConvertBack rejects only Nothing and empty text.
            If String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                Throw New ArgumentNullException(paramName:=NameOf(paramNombreFicheroString), message:="(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            Dim retCadena As String
            retCadena = paramNombreFicheroString

            ' The prefix is matched in any case, as in ConvertBack.
            Dim prefijo As String = Uri.UriSchemeFile & Uri.SchemeDelimiter
            If Not retCadena.StartsWith(prefijo, StringComparison.OrdinalIgnoreCase) Then

                retCadena = prefijo & retCadena
                retCadena = retCadena.Replace(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)

            End If

            Return retCadena

        End Function

        Public Shared Function ConvertBack(paramNombreFicheroString As String) As String

            If String.IsNullOrEmpty(paramNombreFicheroString) Then
                Throw New ArgumentNullException(paramName:=NameOf(paramNombreFicheroString), message:="(1)No se permiten  nombres de fichero vacíos o nulos")
            End If

            ' Text that is only the scheme, in any case, is rejected because no path follows it.
            If String.Compare(paramNombreFicheroString.ToUpper, Uri.UriSchemeFile.ToUpper, StringComparison.CurrentCulture) = 0 Then
                Throw New ArgumentException("(2)Nombre completo del fichero no es valido, Solo tiene el Host [" & paramNombreFicheroString & "]", NameOf(paramNombreFicheroString))
            End If

            Dim retCadena As String
            retCadena = paramNombreFicheroString

            Dim prefijo As String = Uri.UriSchemeFile & Uri.SchemeDelimiter
            If retCadena.StartsWith(prefijo, StringComparison.OrdinalIgnoreCase) Then

                ' The scheme and its delimiter are removed. Any further separators stay and
                ' become "\". Text without the prefix keeps its forward slashes.
                retCadena = retCadena.Substring(prefijo.Length)
                retCadena = retCadena.Replace(Path.AltDirectorySeparatorChar, Path.DirectorySeparatorChar)
            End If

            Return retCadena

        End Function

        '
        ' Resumen:
        '     Modifica el valor de origen antes de rellenar el destino.
        '
        ' Parámetros:
        '   value:
        '     Valor producido por el origen de enlace.
        '
        '   targetType:
        '     El tipo de la propiedad de destino.
        '
        '   parameter:
        '     El parámetro de conversión que se va a utilizar.
        '
        '   culture:
        '     La referencia cultural que se utilizará en el convertidor.
        '
        ' Devuelve:
        '     Un valor convertido. Si el método devuelve null, se utiliza el valor válido
        '     más cercano. <see cref="F:System.Windows.DependencyProperty.UnsetValue"/> indica
        '     que el enlace de origen no proporciona ningún valor, así que el enlace utiliza
        '     el valor <see cref="P:System.Windows.Data.BindingBase.FallbackValue"/> en su
        '     lugar. <see cref="F:System.Windows.Data.Binding.DoNothing"/> indica que el enlace
        '     debe dejar el valor de destino sin cambios.
        Public Function Convert(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

            ' Nothing gives Nothing. Blank text and failed conversions are caught
            ' inside the Try and give Nothing instead.
            If value Is Nothing Then
                Return Nothing
            End If

            Try
                Dim tmp As String = CStr(value)
                Return StringRutaToRutaConUriSchemeFileConverter.Convert(tmp)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        '
        ' Resumen:
        '     Modifica el valor de destino antes de propagarlo al origen.
        '
        ' Parámetros:
        '   value:
        '     El objeto de valor que se va a convertir.
        '
        '   targetType:
        '     El tipo al que se va a convertir.
        '
        '   parameter:
        '     El parámetro de conversión que se va a utilizar.
        '
        '   culture:
        '     La referencia cultural que se utilizará en el convertidor.
        '
        ' Devuelve:
        '     Un valor convertido. Si el método devuelve null, se utiliza el valor válido
        '     más cercano
        Public Function ConvertBack(value As Object,
                                    targetType As Type,
                                    parameter As Object,
                                    culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack

            ' Nothing throws here, and any other failure returns Nothing.
            If value Is Nothing Then
                Throw New ArgumentNullException(paramName:=NameOf(value), message:="El valor de entrada no debe de ser nulo")
            End If

            Try
                Dim tmp As String = CStr(value)
                Return StringRutaToRutaConUriSchemeFileConverter.ConvertBack(tmp)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#Region "Implementar Idisposable"

        ''' <summary>
        ''' Primera parte. 
        ''' Determina si este objeto ha sido liberado.
        ''' </summary>
        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ''' <summary>
        ''' Tercera parte. 
        ''' Liberar los recursos no administrados y opcionalmente los  recursos administrados
        ''' </summary>
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)


            If Not campoDisposedValue Then

                ' The flag is set before the branch, so IsDisposed becomes True after either
                ' Dispose(True) or Dispose(False).
                campoDisposedValue = True

                If paramQuienMeLLama Then
                    ' La clase que me llama es la programada
                    ' porque por ejemplo dispone de un objeto
                    ' Miembro y hay que liberarlo.


                    ' Pedirle que libere sus objetos miembro

                Else
                    ' La clase que invoke no es la programada
                    'Ejecuta el GC.
                    'la llamada la hace el sistema
                    ' y en la finalización...
                End If


            End If

        End Sub


        ''' <summary>
        ''' Segunda parte. 
        ''' Liberar los recurso. Cualquiera de ellos..
        ''' </summary>
        ''' <remarks>
        ''' Sub que se tiene que lanzar en el momento decidido
        ''' </remarks> 
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(paramQuienMeLLama:=True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


    End Class

End Namespace
