' Decides whether the current Windows identity belongs to an administrator group by walking its
' group SIDs. The class is a static helper that is never instantiated.
Imports System
Imports System.Security.Principal

Namespace Net
    Public Class IsAdministrador

        Private Sub New()
            'nadie creará objetos de esta clase
        End Sub

        Public Shared Function IsRunningAsLocalAdmin() As Boolean
            Try
                Dim identidad = WindowsIdentity.GetCurrent()

                ' Each group reference is translated to a SecurityIdentifier and compared with the
                ' administrator account SID and the builtin Administrators SID. The first match
                ' returns True.
                For Each referencia In identidad.Groups
                    If referencia.IsValidTargetType(GetType(SecurityIdentifier)) Then
                        Dim sid As SecurityIdentifier = TryCast(referencia.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)

                        If sid.IsWellKnown(WellKnownSidType.AccountAdministratorSid) OrElse sid.IsWellKnown(WellKnownSidType.BuiltinAdministratorsSid) Then
                            Return True
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Failures while reading the identity or translating a group are rethrown, so
                ' callers get the exception rather than False.
                Throw
            End Try

            Return False
        End Function

    End Class

End Namespace
