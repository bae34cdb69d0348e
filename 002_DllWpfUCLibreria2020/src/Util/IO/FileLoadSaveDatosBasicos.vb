Imports System.Text
Imports System.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Namespace Util.IO

    ''' <summary>
    ''' Update methods for File Loading and Saving. <para></para>
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class FileLoadSaveDatosBasicos
        Implements IDisposable, ICommandSencilla


        ''' <summary>
        ''' Keeps the subscriber list out of the serialized state, so handlers on non-serializable
        ''' objects do not stop the instance from being serialized.
        ''' </summary>
        <NonSerialized()>
        Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
        Protected Overloads Sub OnNombreFicheroChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent NombreFicheroChanged(sender, e)
        End Sub
        Protected Overloads Sub OnNombreFicheroChanged()
            RaiseEvent NombreFicheroChanged(Me, New EventArgs())
        End Sub

        Private campoNombreFicheroFileInfo As FileInfo = Nothing
        Public Property NombreFicheroFileInfo As FileInfo
            Get
                If campoNombreFicheroFileInfo Is Nothing Then Return Nothing
                ' Hands out a fresh FileInfo on every read, so callers cannot Refresh or alter the
                ' stored instance; each read allocates.
                Return New FileInfo(campoNombreFicheroFileInfo.FullName)
            End Get

            Set(value As FileInfo)
                ' Clearing to Nothing raises no NombreFicheroChanged. Only a non-null name that
                ' differs from the current one raises it.
                If value Is Nothing Then
                    campoNombreFicheroFileInfo = value
                    Return
                End If
                If campoNombreFicheroFileInfo Is Nothing Then
                    campoNombreFicheroFileInfo = New FileInfo(value.FullName)
                    OnNombreFicheroChanged()
                Else
                    ' Ordinal, case-sensitive comparison: changing "C:\A.txt" to "c:\a.txt" raises
                    ' the event even though Windows treats both as the same file.
                    If String.Equals(campoNombreFicheroFileInfo.FullName, value.FullName) = False Then
                        campoNombreFicheroFileInfo = New FileInfo(value.FullName)
                        OnNombreFicheroChanged()
                    End If
                End If
            End Set
        End Property

        Public Property NombreCompletoFicheroString As String
            Get
                If NombreFicheroFileInfo Is Nothing Then Return String.Empty
                Return NombreFicheroFileInfo.FullName
            End Get

            Set(value As String)
                ' Null or blank input is ignored and the current name is kept, so this property
                ' cannot clear the name.
                If String.IsNullOrWhiteSpace(value) Then Return
                Try
                    ' The FileInfo constructor rejects malformed paths, such as invalid characters
                    ' or excessive length. Exceptions thrown by NombreFicheroChanged handlers also
                    ' land in this Catch and are reported as a bad file name.
                    Me.NombreFicheroFileInfo = New FileInfo(value)
                Catch ex As Exception
                    Using sw As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                        ' This line reads ArgumentException whatever was caught; the real type is
                        ' in InnerException.
                        sw.WriteLine("ArgumentException")
                        sw.WriteLine("El nombre de fichero no tiene un formato correcto")
                        sw.WriteLine(ex.Message)
                        sw.WriteLine("Nombre completo del fichero:")
                        sw.WriteLine(" [{0}] ", value)
                        sw.Flush()
                        Throw New Exception(sw.ToString, ex)
                    End Using
                End Try
            End Set

        End Property

        Protected Friend Property TextoQueSeGrabaLeeEnDisco As String

        ''' <summary>
        ''' On .NET Framework this is the system ANSI code page, so the same file can read or write
        ''' differently on machines with other regional settings.
        ''' </summary>
        Public Property Codificacion As Encoding = System.Text.Encoding.Default

        ''' <summary>
        ''' Constructor vacio, inicializamos el filename to nothing
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
            Me.NombreFicheroFileInfo = Nothing
            Me.TextoQueSeGrabaLeeEnDisco = String.Empty
        End Sub

        ''' <summary>
        ''' Load and Save text files
        ''' </summary>
        ''' <param name="paramNombreFicheroFileInfo">File FULL name to be Load or Save</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal paramNombreFicheroFileInfo As FileInfo)
            ' paramNombreFicheroFileInfo must not be Nothing. The change event fires here, before
            ' any caller could have subscribed.
            Me.NombreFicheroFileInfo = New FileInfo(paramNombreFicheroFileInfo.FullName)
            Me.TextoQueSeGrabaLeeEnDisco = String.Empty
        End Sub


#Region " ICommandSencilla "

        ' EN nuestro caso no se usa, podemos necesitarlo el día de mañana

        <NonSerialized()>
        Public Event CanExecuteChanged As EventHandler


        ''' <summary>
        ''' Starts True, so the first CanExecute call that returns False raises CanExecuteChanged,
        ''' while a first True raises nothing.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' CanExecute o implicitamente en un bind
        ''' si cambia de valor (v.g. de FALSE a TRUE o viceversa)
        ''' el botón se activará o desactivará automáticamente
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CanExecute() As Boolean _
            Implements ICommandSencilla.CanExecute
            ' Requires a name, non-blank text and an encoding. For a loader the text is the read
            ' result, so this stays False until a file with non-blank content has been loaded.
            Dim resultado As Boolean = True ' o FALSE para construir el método
            '
            If (Me.NombreFicheroFileInfo IsNot Nothing) AndAlso
                (Not String.IsNullOrWhiteSpace(Me.TextoQueSeGrabaLeeEnDisco)) AndAlso
                (Me.Codificacion IsNot Nothing) Then
                '
            Else
                resultado = False
            End If
            '
            If Not Object.Equals(campoCanExecuteAnterior, resultado) Then
                ' Stored before raising, so a handler that calls CanExecute again sees no change
                ' and does not raise the event a second time.
                campoCanExecuteAnterior = resultado
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            '
            Return resultado
        End Function

        ''' <summary>
        ''' Manejador de evento abstracto. <para></para>
        ''' Siempre sobrecargado.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub ExecuteTrabajo() Implements ICommandSencilla.ExecuteTrabajo
            Throw New NotImplementedException("Esta función debe ejecutarse en la clase derivada")
        End Sub

#End Region

#Region "Códigos de dependencia"
        ''' <summary>
        ''' Runs its cleanup once: the flag is set only on a True call, and later calls return at
        ''' once.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' --------------------------------------------
            ' | Rutina antibobos. Si fuese llamada más de |
            ' | una vez, miraríamos el valor del flag     |
            ' | disposed. Realmente, no haría falta.      |
            ' | Pero, no obstante si la usamos para ver   |
            ' | que realmente se llama sólamente una vez  |
            ' --------------------------------------------
            If Me.campoDisposedValue Then Return
            '
            ' ---------------------------------------------------------
            ' | Si nosotros lo hemos llamado, entonces debemos liberar |
            ' | todos los campos adicionales.                          |
            ' ---------------------------------------------------------
            If paramQuienMeLLama Then
                ' dispose of managed resources here
                '
                ' Anotamos que estamos en fase de liberación de recursos
                ' puede servir para evitar lanzar objetos o hilos
                Me.campoDisposedValue = True
                ' Liberamos todos los Recursos de datos
                If Me.NombreFicheroFileInfo IsNot Nothing Then
                    Me.NombreFicheroFileInfo = Nothing
                End If
                If Me.Codificacion IsNot Nothing Then
                    ' With name and encoding cleared, CanExecute returns False and a derived
                    ' ExecuteTrabajo fails its parameter check after disposal.
                    Me.Codificacion = Nothing
                End If
                Me.TextoQueSeGrabaLeeEnDisco = Nothing
            Else
                ' La llamada al método la hace el GARBAGE COLECTOR
                ' y por tanto todos los objetos apuntados "ESTAN DISPOSED".
                ' por tanto no debe liberarse nada.
            End If
            '
            ' ----------------------------------------------------------------
            ' | No hay recursos no administrados (campos unmanaged) que      |
            ' | liberar en esta clase. Pero el concepto se mantiene, para    |
            ' | clases derivadas que si posean recursos desprotegidos que    |
            ' | liberar, mediante API ("declare"), punteros anclados de C++  |
            ' | pasados como ByRef o ByPointer, etc.                         |
            ' | Por tanto, si necesitamos crear nuestro propio "FINALIZE"    |
            ' | el IDE se nos quejará y no deja llamar a esta función        |
            ' | por ser un método abstracto que debe definirse (Overrides)   |
            ' | e implementarse en esta clase derivada.                      |
            ' ----------------------------------------------------------------
        End Sub


        ''' <summary>
        ''' Flag para detectar llamadas redundantes
        ''' Bien para forzar el borrado o para detectar accesolocalizado
        ''' a objetos ya borrados, o iniciar la carga/grabación del fichero
        ''' en disco si estuviese materializado pero inicialmente vacío,
        ''' sólamente útil retardar la creación y apertura del mismo en disco.
        ''' </summary>
        ''' <remarks>Se lee solo usando IsDisposed</remarks>
        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Leer la propiedad interna
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValue
            End Get
        End Property

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Visual Basic agrega, correctamente, este código
            ' para implementar correctamente el patrón Disposable.
            '
            ' NO CAMBIAR ESTE CÓDIGO. Ponga el código de limpieza en Dispose(byVal disposing As Boolean), arriba.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ' 01/09/2018 - Borrado del Finalize en esta clase, para hacerlo
        ' todo más simple y no crear futuros conflictos. No obstante debemos
        ' mantenerlo en futuros desarrollos para recursos no administrados

#End Region

    End Class

End Namespace
