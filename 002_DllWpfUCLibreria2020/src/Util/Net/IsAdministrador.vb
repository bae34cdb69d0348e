Imports System.Security.Principal

Namespace Util.Net


''' <summary>
''' 	Clase para comprobar si un usaurio es administrador o no
''' </summary>
''' <remarks>
'''     https://www.codeproject.com/Articles/12035/Determining-if-a-user-is-a-local-administrator
''' </remarks>
Public Class IsAdministrador

	''' <summary>
	''' The constructor is private because the class only exposes a shared method and is never meant
	''' to be instantiated.
	''' </summary>
	Private Sub New()

	End Sub


	''' <summary>
	''' 	Método estático para determinar si un usuario es o no administrador
	''' </summary>
	''' <returns>Boolean</returns>
	Public Shared Function IsRunningAsLocalAdmin() As Boolean

		Dim ReturnValue As Boolean

		Try
			Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()

			Using GroupsEnumerator As IEnumerator(Of IdentityReference) = identity.Groups.GetEnumerator()

				While GroupsEnumerator.MoveNext()

					Dim group As IdentityReference = GroupsEnumerator.Current

					' Only groups that can be translated to a SecurityIdentifier are checked,
					' because IsWellKnown works on the SID form.
					If group.IsValidTargetType(GetType(SecurityIdentifier)) Then

						Dim sid As SecurityIdentifier = TryCast(group.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)

						' Either the local Administrator account SID or the built-in
						' Administrators group SID counts as a match.
						If sid.IsWellKnown(WellKnownSidType.AccountAdministratorSid) OrElse
						   sid.IsWellKnown(WellKnownSidType.BuiltinAdministratorsSid) Then

							ReturnValue = True
							' The first match is enough. If no group matches, ReturnValue keeps
							' its default of False.
							Exit While

						End If

					End If

				End While
			End Using

		Catch ex As Exception

			Throw

		End Try
		Return ReturnValue

	End Function


End Class
End Namespace
