Imports System.Reflection
Imports System.Runtime.InteropServices

'Información general sobre un ensamblado se controla mediante el siguiente
'conjunto de atributos. Cambie estos atributos para modificar la información
'asociada a un ensamblado.

' Revisar los valores de los atributos del ensamblado
<Assembly: AssemblyTitle("Wpf_UC_Libreria_2020")>
<Assembly: AssemblyDescription("")>
<Assembly: AssemblyCompany("Dll_Wpf_UC_Libreria_2020")>
<Assembly: AssemblyProduct("Wpf_UC_Libreria_2020")>
<Assembly: AssemblyCopyright("Copyright ©  2021")>
<Assembly: AssemblyTrademark("")>

<Assembly: ComVisible(False)>

'El siguiente GUID sirve como identificador de la biblioteca de tipos si este proyecto se expone a COM
<Assembly: Guid("4a1f154d-a14a-4dfd-8e94-a87832c65a08")>

' La información de versión de un ensamblado consta de los cuatro valores siguientes:
'      Versión principal
'      Versión secundaria 
'   Número de compilación
'      Revisión
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>

<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=False)>
Public Class FechaCompilacionAttribute
    Inherits System.Attribute

    Public Sub New(ByVal paramFechaCompilacionString As String)
        FechaDeCompilacion = Date.Parse(paramFechaCompilacionString)
    End Sub

    Property FechaDeCompilacion As Date
End Class
