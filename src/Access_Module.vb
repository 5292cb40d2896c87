''' <summary>
''' Returns true only when the current user is authenticated and in the built-in Windows
''' Administrators role.
''' </summary>
Module Access_Module

    Public Function IsUserAdministrator() As Boolean
        If My.User.IsAuthenticated Then
            If My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                Return True
            End If
        End If
        Return False
    End Function

End Module
