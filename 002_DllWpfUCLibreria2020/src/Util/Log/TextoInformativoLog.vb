Imports System.IO

Namespace Util.Log

    Public Class TextoInformativoLog

        ''' <summary>
        ''' Devuelve un STring para una variable continua al uso del log
        ''' 
        ''' 
        ''' 
        ''' </summary>
        ''' <param name="paramIsValid"></param>
        ''' <param name="paramNombreDelFicheroFI"></param>
        ''' <param name="paramIdentificacion"></param>
        ''' <param name="paramNombreDelError"></param>
        ''' <param name="paramTextoConLaDescripcion"></param>
        ''' <returns></returns>
        Public Shared Function ComponerMensaje(ByVal paramIsValid As Boolean, ByVal paramNombreDelFicheroFI As FileInfo, Optional ByVal paramIdentificacion As String = "", Optional ByVal paramNombreDelError As String = "", Optional ByVal paramTextoConLaDescripcion As String = "") As String
            Try

                Using Sw As New StringWriter

                    ' La identificacion y el estado de valida o no  el resultado de la operación
                    If Not String.IsNullOrEmpty(paramIdentificacion) Then
                        ' The identification is padded with dots to 9 and left-aligned in 10
                        ' columns; longer text is not cut. paramIsValid is written only when an
                        ' identification is given, left-aligned in 5 columns ("True ").
                        Sw.Write(" ** {0,-10} ", paramIdentificacion.PadRight(9, "."c))
                        Sw.Write(" {0,-5} |", Convert.ToString(paramIsValid))
                    End If

                    ' Nombre de la validación
                    If Not String.IsNullOrWhiteSpace(paramNombreDelError) Then Sw.Write(" {0, -30} |", paramNombreDelError.PadRight(29, "."c))

                    ' Fichero que provocó el error
                    If paramNombreDelFicheroFI IsNot Nothing Then Sw.Write(" {0} |", paramNombreDelFicheroFI.FullName)

                    ' Descripción
                    If Not String.IsNullOrWhiteSpace(paramTextoConLaDescripcion) Then Sw.Write(" {0} ", paramTextoConLaDescripcion)

                    ' Por si acaso añado un otro espacio al final
                    Sw.Write(" ")

                    ' FLUSH
                    Sw.Flush()

                    ' Devuelvo lo acumulkado
                    Return Sw.ToString

                End Using


            Catch ex As Exception
                ' Failures return this text instead of throwing, so callers always get a String.
                Return String.Format("Error en [{0}] - {1}", System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, ex.Message)
            End Try

        End Function

    End Class

End Namespace
