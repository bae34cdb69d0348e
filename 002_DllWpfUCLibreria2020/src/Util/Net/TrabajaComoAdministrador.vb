' Tells whether the current Windows user's groups include an administrator group by comparing each
' group's security identifier with well-known administrator SIDs.
#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.Windows.Controls
Imports System.Text.RegularExpressions
Imports System.Security.Principal

#End Region

Namespace Util.Net


''' <summary>
''' Analiza y devuelve el estado de credenciales de administrador
''' </summary>
    Public Class TrabajaComoAdministrador

#Region "CTOR"

        ''' <summary>
        ''' Evita que se puedan crear instancias de estea clase.
        ''' </summary>
        Private Sub New()

        End Sub

#End Region


#Region "Metodos Compartidos"

        Public Shared Function IsRunningAsLocalAdmin() As Boolean
            Dim buscando As Boolean = False
            Try

                Dim identity _
                    As WindowsIdentity = WindowsIdentity.GetCurrent()

                ' Groups that cannot be expressed as a SecurityIdentifier are skipped. The loop
                ' stops at the first group matching the account administrator SID or the built-in
                ' Administrators SID, and False is returned when none matches.
                For Each group As IdentityReference In identity.Groups

                    If group.IsValidTargetType(GetType(SecurityIdentifier)) Then

                        Dim sid _
                        As SecurityIdentifier =
                            TryCast(group.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)
                        If sid.IsWellKnown(WellKnownSidType.AccountAdministratorSid) OrElse sid.IsWellKnown(WellKnownSidType.BuiltinAdministratorsSid) Then
                            buscando = True
                            Exit For
                        End If
                    End If 'group.IsValidTargetType
                Next 'group In identity.Groups

            Catch ex As Exception
                ' Errors from reading the identity or translating a group reach the caller
                ' unchanged.
                Throw
            End Try
            Return buscando

        End Function

#End Region


    End Class
End Namespace
