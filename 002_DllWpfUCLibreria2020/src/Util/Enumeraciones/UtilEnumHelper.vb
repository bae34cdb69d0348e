Imports System.ComponentModel
Imports System.Reflection

Namespace Util.Enumeraciones
    ''' <summary>
    ''' UTILIDADES RELACIONADAS CON ENUMERACION
    ''' </summary>
    Public Class UtilEnumHelper
        ''' <summary>
        ''' RECOGER LAS "DESCRIPCIONES" DE LA ENUMERACION ASOCIADA A ESA ENUMERACION
        '''         Enum Dias 
        '''
        ''' My.ESPAÑOL <Description("Lunes")>
        '''
        ''' My.INGLES <Description("Mandag")>
        ''' 
        ''' End Enum
        '''
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns>lista caracteres</returns>
        Public Shared Function GetDescriptionAttributes(value As [Enum]) As String()
            ' Collects every DescriptionAttribute on one enum member, one string per attribute, so
            ' a member can carry several descriptions.
            Dim lststr As New List(Of String)
            Dim type = value.[GetType]()
            ' The lookup is by member name. A value with no single named member (a combined flags
            ' value or an undefined number) finds no member, and the result is an empty array.
            Dim memInfo = type.GetMember(value.ToString())
            If memInfo IsNot Nothing AndAlso memInfo.Length > 0 Then
                ' Inherit is False. Reflection decides the order of the returned strings.
                Dim attrs = memInfo(0).GetCustomAttributes(GetType(DescriptionAttribute), False)
                If attrs IsNot Nothing AndAlso attrs.Length > 0 Then
                    For i As Integer = 0 To attrs.Length - 1
                        lststr.Add(DirectCast(attrs(i), DescriptionAttribute).Description)
                    Next
                End If
            End If

            Return lststr.ToArray()
        End Function


        ''' <summary>
        ''' recogemos la DESCRIPCION del valor de la [enumeration];
        ''' si no tiene descripción, se devuelve su nombre
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns></returns>
        Public Shared Function GetEnumDescription(value As [Enum]) As String
            ' The field is looked up by the value's name. The member's Description wins, and its
            ' name is the fallback.
            Dim fieldInfo = value.[GetType]().GetField(value.ToString())
            If fieldInfo Is Nothing Then Return value.ToString()

            Dim atributo As DescriptionAttribute = TryCast(Attribute.GetCustomAttribute(fieldInfo, GetType(DescriptionAttribute)), DescriptionAttribute)

            Return If(atributo Is Nothing, value.ToString(), atributo.Description)
        End Function

    End Class
End Namespace
