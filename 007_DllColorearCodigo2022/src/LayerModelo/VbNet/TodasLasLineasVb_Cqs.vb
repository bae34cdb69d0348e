Imports Dll_Wpf_UC_Libreria_2020
Imports System.IO

Namespace LayerModelo.VbNet

    ''' <summary>
    ''' This class is Friend, so outside the assembly it is reachable only through public types such
    ''' as ColorearVbNetCqs.
    ''' </summary>
    Friend Class TodasLasLineasVb_Cqs
        Inherits ClaseBaseCqs

        Protected Sub New()
        End Sub

        Public Shared Shadows Function CreateNew() As TodasLasLineasVb_Cqs

            Return New TodasLasLineasVb_Cqs()

        End Function

        Public Shared Shadows Function Create(paramTextoOriginal As String) As TodasLasLineasVb_Cqs

            Dim localNuevaNavigator As New TodasLasLineasVb_Cqs(paramTextoOriginal)

            Return localNuevaNavigator
        End Function

        Public Sub New(paramTextoOriginal As String)
            MyBase.New(paramTextoOriginal)
        End Sub


        ''' <summary>
        ''' Each input line becomes exactly one output line, in the same order, and each is ended
        ''' with a line break.
        ''' </summary>
        Private Shared Function HacerElTrabajo(paramTextoOriginalMultilinea As String) As String

            '----------------
            Dim localCadenaColoreada As String
            '----------------
            If String.IsNullOrWhiteSpace(paramTextoOriginalMultilinea) Then

                ' Empty or whitespace input returns a readable note instead of throwing. The note
                ' contains the current local time formatted with the current culture, so it
                ' differs from run to run and between cultures.
                Using localSW As New StringWriter(System.Globalization.CultureInfo.CurrentCulture)

                    localSW.WriteLine("----")
                    localSW.WriteLine("{0,-16} [{1}]", "Fecha local ",
                                      DateTime.Now.ToString("F", System.Globalization.CultureInfo.CurrentCulture))
                    ' Module, type and method names come from reflection, so they follow any
                    ' rename without edits here.
                    localSW.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodInfo.GetCurrentMethod().Module.Name,
                                      Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name,
                                      Reflection.MethodInfo.GetCurrentMethod().Name)
                    localSW.WriteLine("Problemas al colorear un texto Xaml.")
                    localSW.WriteLine("El Texto original (Vb.Net) que tengo que colorear no existe, esta vacío.")
                    localSW.Flush()
                    localCadenaColoreada = localSW.ToString

                End Using
                Return localCadenaColoreada
            End If

            '---------------------------
            If String.IsNullOrWhiteSpace(paramTextoOriginalMultilinea) Then
                Return String.Empty
            End If

            ' StringSplitOptions.None is the option that keeps empty entries, so blank source
            ' lines are passed to the line colorer as well.
            Dim localLineas As New Util.Enumerable.CadenaToLineasEnumerable(paramTextoOriginalMultilinea,
                                                                           StringSplitOptions.None)

            Using localSBuilder As New StringWriter

                For Each localLineaOriginal As String In localLineas

                    ' A new colorer is created for every line, so no state carries over from one
                    ' line to the next.
                    Dim localColoreadorLinea As New UnaLineaVb_Cqs(localLineaOriginal)
                    localColoreadorLinea.ExecuteOperacion()
                    localSBuilder.WriteLine(localColoreadorLinea.TextoColoreado)

                Next

                localSBuilder.Flush()
                localCadenaColoreada = localSBuilder.ToString
            End Using

            Return localCadenaColoreada
        End Function

        ''' <summary>
        ''' Each call recomputes the output from the current TextoOriginal and replaces the previous
        ''' result.
        ''' </summary>
        Public Overrides Sub ExecuteOperacion()

            '--------------------------

            Me.SetTextoColoreado = HacerElTrabajo(Me.TextoOriginal)

        End Sub

#Region "Miembros de IDisposable"

        ''' <summary>
        '''     Limpia los recursos administrados y no administrados de result=me.GetType.FullName
        ''' </summary>
        ''' <param name="paramQuienMeLLama">
        '''         True, Limpieza (normal) del objeto
        '''         False, Si me está llamando el GC, libera sólo recursos no administrados, los gestionados ya los ha limpiado él
        ''' </param>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' The disposed flag is private to the base class, so it is read through IsDisposed.
            ' The base Dispose(True) sets it, which makes a later call a no-op.
            If (IsDisposed = False) Then

                If (paramQuienMeLLama) Then

                    '-----------------------------------------------------
                    ' Llamada interna - quiero liberar todos los recursos
                    '-----------------------------------------------------

                    '---------------------------
                    ' A) Liberar recursos NO administrados de esta clase
                    Call LiberarRecursosNoAdministrados()


                    '----------------------------------------------------------------------------------------------------------------------------
                    ' B) SI HEREDO DE CLASE BASE, 
                    '    Llamo (al constructor padre) para que libere sus recursos.
                    MyBase.Dispose(True)

                Else

                    '--------------------------------------------------------------------
                    ' Llamada del GC por destrucción del programa sin haberme liberado
                    ' todos los recursos gestionados.
                    '--------------------------------------------------------------------

                    '---------------------------
                    ' A) Liberar recursos NO administrados de esta clase
                    Call LiberarRecursosNoAdministrados()

                End If

            Else
                ' Si ya estoy deshabilitado, no hago nada mas.

            End If

        End Sub

        ''' <summary>
        ''' Liberación de TODOS los recursos NO Administrados por mis objetos
        ''' </summary>
        Private Sub LiberarRecursosNoAdministrados()
            'MSDN - Skelets for un class that it has unmanaged resources 
            ' https://msdn.microsoft.com/es-es/library/b1yfkh5e(v=vs.110).aspx

        End Sub

#End Region

    End Class

End Namespace
