' Stand-in for the CAD system's API: user-preference toggles and integer values, kept per key. The application
' and each document hold their own.

Namespace SolidWorks.Interop.sldworks

    ''' <summary>
    ''' Keys never set read False or 0 in this stub, whereas SolidWorks reports each preference's
    ''' actual current setting.
    ''' </summary>
    Public Class UserPreferences
        Private ReadOnly toggles As New Dictionary(Of Integer, Boolean)
        Private ReadOnly integers As New Dictionary(Of Integer, Integer)

        Public Function GetUserPreferenceToggle(ByVal userPreferenceToggle As Integer) As Boolean
            Dim v As Boolean
            toggles.TryGetValue(userPreferenceToggle, v)
            Return v
        End Function

        Public Function SetUserPreferenceToggle(ByVal userPreferenceToggle As Integer, ByVal onFlag As Boolean) As Boolean
            toggles(userPreferenceToggle) = onFlag
            Return True
        End Function

        Public Function GetUserPreferenceIntegerValue(ByVal userPreferenceValue As Integer) As Integer
            Dim v As Integer
            integers.TryGetValue(userPreferenceValue, v)
            Return v
        End Function

        Public Function SetUserPreferenceIntegerValue(ByVal userPreferenceValue As Integer, ByVal value As Integer) As Boolean
            integers(userPreferenceValue) = value
            Return True
        End Function

    End Class

End Namespace
