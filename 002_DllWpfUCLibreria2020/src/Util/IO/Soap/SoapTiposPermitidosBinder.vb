Namespace Util.IO.Soap
    ''' <summary>
    ''' Lets the SOAP reader build only the types that these classes save: an ArrayList, the value
    ''' objects of LayerModelo and the System.Text encodings that they hold. Texts and numbers need
    ''' no binding. Any other type named in the file stops the load with a SerializationException.
    ''' </summary>
    Friend NotInheritable Class SoapTiposPermitidosBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim propio As Reflection.Assembly = GetType(SoapTiposPermitidosBinder).Assembly
            Dim nucleo As Reflection.Assembly = GetType(ArrayList).Assembly
            Dim nombreEnsamblado As String = New Reflection.AssemblyName(assemblyName).Name
            Dim tipo As Type = Nothing
            If nombreEnsamblado = propio.GetName().Name Then
                tipo = propio.GetType(typeName, False)
                If tipo IsNot Nothing AndAlso tipo.Namespace <> GetType(LayerModelo.UnaUriVO).Namespace Then tipo = Nothing
            ElseIf nombreEnsamblado = nucleo.GetName().Name Then
                tipo = nucleo.GetType(typeName, False)
                If tipo IsNot Nothing AndAlso tipo IsNot GetType(ArrayList) AndAlso tipo.Namespace <> GetType(Text.Encoding).Namespace Then tipo = Nothing
            End If
            If tipo Is Nothing Then
                Throw New Runtime.Serialization.SerializationException($"El fichero SOAP contiene un tipo que no se puede leer: [{typeName}, {assemblyName}]")
            End If
            Return tipo
        End Function
    End Class
End Namespace
