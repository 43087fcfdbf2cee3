' Stand-in for the companion licence/trial check (VESTLockCheck965.CLockCheck). This stand-in always refuses:
' CheckAccess returns False and shows nothing, so only callers with the add-in's own access code get through.
Namespace VESTLockCheck965

    Public Class CLockCheck
        Public Enum AccessType
            timeOut = 0
        End Enum

        Public Function CheckAccess(ByVal type As AccessType, ByVal title As String, ByVal swApp As SldWorks) As Boolean
            Return False
        End Function
    End Class

End Namespace
