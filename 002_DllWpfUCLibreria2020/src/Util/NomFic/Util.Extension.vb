Option Strict On

Imports System.IO

Namespace Util.NomFic


    ''' <summary>
    ''' Conjunto de métodos que actúan sobre  el tipo de de dato 
    ''' <see cref="T:System.Enum.subTipo">extensiones de un fichero
    ''' </see>
    ''' </summary>
    Public NotInheritable Class UtilExtension

        ''' <summary>
        ''' El carácter que separa
        ''' La extension del nombre del fichero.         
        ''' </summary>
        Public Const PUNTO As Char = "."c

        ''' <summary>
        ''' Private constructor, because the class holds only shared members.
        ''' </summary>
        Private Sub New()
            ' No se puede construir
        End Sub

        ''' <summary>
        ''' Quitar el punto inicial de la extension.
        ''' </summary>
        ''' <returns>
        ''' Una cadena con una extension sin caracteres en blanco a los lados.
        ''' </returns>
        Public Shared Function ExtensionQuitarElPuntoInicial(paramUnaExtension As String) As String

            ' Nothing, empty and whitespace all give String.Empty instead of an exception.
            If String.IsNullOrWhiteSpace(paramUnaExtension) Then
                Return String.Empty
            End If

            paramUnaExtension = paramUnaExtension.Trim

            ' Only one leading dot is removed. For example, "..txt" gives ".txt" and " .TXT "
            ' gives "TXT".
            If paramUnaExtension.StartsWith(UtilExtension.PUNTO) Then
                paramUnaExtension = paramUnaExtension.Remove(0, 1)
            End If

            Return paramUnaExtension

        End Function

        ''' <summary>
        ''' Añadir el punto inicial de la extension.
        ''' </summary>
        ''' <returns>
        ''' Una cadena de una extension con punto incluido
        ''' </returns>
        Public Shared Function ExtensionAñadirElPuntoInicial(paramUnaExtension As String) As String

            If String.IsNullOrWhiteSpace(paramUnaExtension) Then
                Return String.Empty
            End If

            paramUnaExtension = paramUnaExtension.Trim

            ' The input is trimmed before the check, so " txt " gives ".txt". An input that
            ' already starts with a dot comes back trimmed and otherwise unchanged.
            If Not paramUnaExtension.StartsWith(UtilExtension.PUNTO) Then
                paramUnaExtension = UtilExtension.PUNTO & paramUnaExtension
            End If

            Return paramUnaExtension

        End Function

        ''' <summary>
        ''' Cambia la extension del nombre de fichero original con la extensión 
        ''' indicada.
        ''' </summary>
        ''' <param name="paramNombreCompletoFichero">Nombre completo del fichero</param>
        ''' <param name="paramNuevaExtension">Nueva extension</param>
        ''' <returns>
        ''' Una cadena con la extension nueva cambiada en el nombre de la ruta del fichero.
        ''' </returns>
        Public Shared Function CambiarLaExtension(paramNombreCompletoFichero As NombreDeFichero2020,
                                                  paramNuevaExtension As String) As String
            ' Path.ChangeExtension removes the extension and its dot when the new extension is
            ' Nothing, and adds the dot when it is missing. A Nothing first argument throws
            ' NullReferenceException here.
            Return Path.ChangeExtension(paramNombreCompletoFichero.FullName, paramNuevaExtension)
        End Function

        ''' <summary>
        ''' Cambia la extension del nombre de fichero original con la extensión 
        ''' indicada.
        ''' </summary>
        Public Shared Function CambiarLaExtension(paramNombreCompletoFichero As String,
                                                  paramNuevaExtension As String) As String

            Return Path.ChangeExtension(paramNombreCompletoFichero, paramNuevaExtension)
        End Function

    End Class

End Namespace
