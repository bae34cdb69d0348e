Option Strict On

Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Namespace Util.NomFic

    ''' <summary>
    ''' Command that sets NombreFicheroFileInfo to a file in a "DatosPrograma" folder beside this
    ''' library's assembly, optionally inside a folder named after the assembly file version.
    ''' CanExecute tells whether a name and an extension are both set.
    ''' </summary>
    Public Class NombreFicheroGeneradorCqs2021
        Inherits NombreDeFichero2020
        Implements Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ICommandSencilla


#Region "CanExecuteChanged"

        ''' <summary>
        ''' Only CanExecute raises this, and only when its result differs from the last one.
        ''' Changing the name or extension does not notify listeners until CanExecute is called
        ''' again.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler
#End Region

        ''' <remarks>
        ''' <para>
        '''   Este valor para el nuevo nombre de fichero se usa en las pruebas....
        ''' 
        '''  Nuevo nombre fichero en el caso de cambiar el nombre del fichero
        ''' </para>
        ''' </remarks>
        Private campoSoloNuevoNombreFichero As String

        ''' <remarks>
        ''' <para>
        '''   Este valor para la nueva extensión se usa en las pruebas....
        ''' 
        '''  Nueva extensión en el caso de cambiar el nombre del fichero
        ''' </para>
        ''' </remarks>
        Private campoSoloNuevaExtension As String


        Public Property IncluirEnLaRutaLaVersion As Boolean = True

        ''' <summary>
        ''' Campo de lectura/escritura
        ''' </summary>
        ''' <remarks>
        ''' <para>
        ''' Guarda el valor anterior del método can execute.
        ''' ......
        ''' </para>
        ''' </remarks>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Protected, so outside code gets these defaults only through CreateNew.
        ''' </summary>
        Protected Sub New()
            ' es util conocer cual es el nombre por defecto del fichero.

            ' como alternativa -> porque no dejamos la configuración desde la ventana,
            ' para cambiar el nombre del fichero destino.

            campoSoloNuevoNombreFichero = "NombreProvisional"
            ' Both defaults are non-blank, so CanExecute returns True for an instance built this
            ' way.
            campoSoloNuevaExtension = ".logLandavel"


        End Sub

        ''' <summary>
        ''' Método estático virtual  que Crea una instancia de la clase
        ''' </summary>
        Public Shared Function CreateNew() As NombreFicheroGeneradorCqs2021
            Return New NombreFicheroGeneradorCqs2021
        End Function

        ''' <summary>
        ''' Método estático virtual  que Crea una instancia de la clase
        ''' </summary>
        Public Shared Function Create(paramNuevoNombreFichero As String,
                                      paramNuevaExtension As String) As NombreFicheroGeneradorCqs2021
            ' The initializer runs after the protected constructor and replaces both defaults.
            ' Passing Nothing or blank text here makes CanExecute return False.
            Return New NombreFicheroGeneradorCqs2021 With {
                .campoSoloNuevoNombreFichero = paramNuevoNombreFichero,
                .campoSoloNuevaExtension = paramNuevaExtension
            }
        End Function


        Public Sub New(paramNuevoNombreFichero As String,
                       paramNuevaExtension As String)

            campoSoloNuevoNombreFichero = paramNuevoNombreFichero
            campoSoloNuevaExtension = paramNuevaExtension
        End Sub

        ''' <summary>
        ''' Simplemente para hacer Debug
        ''' </summary>
        Public Sub New(paramNuevoNombreFichero As String,
                       paramNuevaExtension As String,
                       paramIncluirEnLaRutaLaVersion As Boolean)

            campoSoloNuevoNombreFichero = paramNuevoNombreFichero
            campoSoloNuevaExtension = paramNuevaExtension
            Me.IncluirEnLaRutaLaVersion = paramIncluirEnLaRutaLaVersion

        End Sub

#Region "Metodos Implementados de la interface ICommandSencilla"


        ''' <summary>
        ''' A blank or whitespace name or extension gives False. The stored previous result starts
        ''' as True, so the first call that finds a value missing raises CanExecuteChanged.
        ''' </summary>
        Public Function CanExecute() As Boolean Implements ICommandSencilla.CanExecute

            Dim tmpCanExute As Boolean

            If String.IsNullOrWhiteSpace(campoSoloNuevoNombreFichero) OrElse
                String.IsNullOrWhiteSpace(campoSoloNuevaExtension) Then
                tmpCanExute = False
            Else
                tmpCanExute = True
            End If

            ' Repeated calls with an unchanged state raise no event.
            If Not Object.Equals(campoCanExecuteAnterior, tmpCanExute) Then
                campoCanExecuteAnterior = tmpCanExute
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return tmpCanExute

        End Function

        ''' <summary>
        ''' When CanExecute would return False, this call throws ArgumentException from
        ''' GenerarNombreFichero.
        ''' </summary>
        Public Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo

            NombreFicheroFileInfo = GenerarNombreFichero(campoSoloNuevoNombreFichero,
                                                         campoSoloNuevaExtension,
                                                         IncluirEnLaRutaLaVersion)

        End Sub

        ''' <summary>
        ''' Only builds the path. No folder or file is created on disk.
        ''' </summary>
        Private Shared Function GenerarNombreFichero(paramNuevoNombreParaElFichero As String,
                                                     paramExtension As String,
                                                     paramIncluirEnLaRutaLaVersion As Boolean) As FileInfo

            'Parametros de entrada no válidos
            If String.IsNullOrWhiteSpace(paramNuevoNombreParaElFichero) Then
                Throw New ArgumentException(message:=$"Falta el nombre del fichero (o de la clase)",
                                            paramName:=NameOf(paramNuevoNombreParaElFichero))
            End If

            'Parametros de entrada no válidos
            If String.IsNullOrWhiteSpace(paramExtension) Then
                Throw New ArgumentException(message:=$"Falta la extension (con su punto)",
                                            paramName:=NameOf(paramExtension))
            End If

            ' An extension given without a dot gets one, so "log" becomes ".log". Surrounding
            ' spaces are not trimmed.
            If Not paramExtension.StartsWith(
                                            UtilExtension.PUNTO) Then

                paramExtension = UtilExtension.PUNTO & paramExtension

            End If

            '1 .......
            Dim SourceAsm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

            '2...
            Dim fiSourceAssembly As New System.IO.FileInfo(SourceAsm.Location)

            '3...
            Dim SourceVersion As FileVersionInfo
            ' The version is read from the file version of the executing assembly, which is this
            ' library and not the host program. The folder also sits next to this library's file.
            SourceVersion = System.Diagnostics.FileVersionInfo.GetVersionInfo(SourceAsm.Location)

            '4.... Quitar la extension (si la hubiera.
            If Not paramNuevoNombreParaElFichero.IndexOf("."c) = -1 Then
                ' Only the last extension is removed, so "datos.v2.txt" becomes "datos.v2". Any
                ' directory part is dropped too, so "a\b.txt" becomes "b". A name with no dot
                ' keeps any directory part.
                paramNuevoNombreParaElFichero = Path.GetFileNameWithoutExtension(paramNuevoNombreParaElFichero)
            End If

            '5...
            Dim nuevoNombreConExtension As String

            nuevoNombreConExtension =
                paramNuevoNombreParaElFichero &
                paramExtension


            '6.... Directorio solo para un debug
            Dim nuevoDirectorio As String = fiSourceAssembly.DirectoryName

            nuevoDirectorio = System.IO.Path.Combine(nuevoDirectorio, "DatosPrograma")

            If paramIncluirEnLaRutaLaVersion Then

                Dim carpetaVersion As String

                carpetaVersion = String.Format(System.Globalization.CultureInfo.CurrentCulture,
                                               "{0}_{1}_{2}_{3}",
                                               SourceVersion.FileMajorPart,
                                               SourceVersion.FileMinorPart,
                                               SourceVersion.FileBuildPart,
                                               SourceVersion.FilePrivatePart)

                nuevoDirectorio = System.IO.Path.Combine(nuevoDirectorio, carpetaVersion)
            End If

            '6b
            If Not nuevoDirectorio.Substring(
                                            nuevoDirectorio.Length - 1, 1) = System.IO.Path.DirectorySeparatorChar Then

                nuevoDirectorio += System.IO.Path.DirectorySeparatorChar
            End If


            '7.....
            Dim localRutaEnDisco As String = System.IO.Path.Combine(nuevoDirectorio, nuevoNombreConExtension)

            Return New FileInfo(localRutaEnDisco)
        End Function

#End Region


#Region "IDisposable Support"
        'PAtrón dispose osea IDisposable.............

        ''' <summary>
        ''' Implementación del patrón Dispose
        ''' Para liberar el objetos (de forma mas controlada
        ''' </summary>
        ''' <param name="paramQuienMeLLama">
        ''' (<b>True</b>) -> (Normalmente) cuando ha hecho la llamada
        ''' el programador a través de la interface [IDisposable] 
        ''' Lo que nos va premitir tener acceso a los
        ''' objetos Miembros de esta clase.
        ''' 
        ''' (<b>False</b>)  -> cuando ha sido el sistema en tiempo de ejecución
        ''' cuando ha decidido eliminar este objeto.
        ''' Esta claro que hay que acceder a los objetos miembro
        ''' </param>
        Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
            '(1)Si todavía no se ha liberado
            If Not IsDisposed Then
                '(2) Deteminar El Origen de la llamada [Dispose]

                '(3) Liberar el objeto actual ( "me" ) (source)  de los recursos 
                If paramQuienMeLLama Then

                    ' -> Pedirle que libere a los objetos miembro

                End If

                ' Pedirle que libere los recusos (miembros) de esta clase
                Me.campoSoloNuevoNombreFichero = Nothing
                ' After Dispose the name and extension are Nothing, so CanExecute returns False
                ' and ExecuteTrabajo throws.
                Me.campoSoloNuevaExtension = Nothing
                Me.IncluirEnLaRutaLaVersion = False


                ''''Importante: Siempre llamar al <dispose> de la clase base
                MyBase.Dispose(True)

            End If

        End Sub

#End Region


    End Class

End Namespace
