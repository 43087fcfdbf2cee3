' Stand-in for the companion utility class (VESTReadCavityData965.Extensions.classes.Utility):
' tolerance test, length conversion to and from the CAD system's internal unit (metres), pressure conversion.
Namespace VESTReadCavityData965.Extensions.classes

    Public Class Utility
        ''' <summary>True when |x| is below 1e-6 (metres on the sheet, or unit-vector components).</summary>
        Public Function IsTendsToZero(ByVal x As Double) As Boolean
            Return Math.Abs(x) < 0.000001
        End Function

        Private Shared Function MetresPer(ByVal unit As swLengthUnit_e) As Double
            Select Case unit
                Case swLengthUnit_e.swMM : Return 0.001
                Case swLengthUnit_e.swINCHES : Return 0.0254
                Case Else : Return 1.0
            End Select
        End Function

        ''' <summary>A length in the given unit, in metres.</summary>
        Public Function ChangeValueInInternalUnit(ByVal value As Double, ByVal unit As swLengthUnit_e) As Double
            Return value * MetresPer(unit)
        End Function

        ''' <summary>A length in metres, in the given unit.</summary>
        Public Function GetValueFromInternalUnit(ByVal value As Double, ByVal unit As swLengthUnit_e) As Double
            Return value / MetresPer(unit)
        End Function

        Private Shared Function PascalPer(ByVal unit As String) As Double
            Select Case LCase(Trim(unit))
                Case "psi" : Return 6894.757293168
                Case "bar" : Return 100000.0
                Case "mbar" : Return 100.0
                Case "kpa" : Return 1000.0
                Case "mpa" : Return 1000000.0
                Case "pa" : Return 1.0
                Case "atm" : Return 101325.0
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>A pressure from one unit (psi, bar, mbar, kPa, MPa, Pa, atm) to another; unknown units leave it as is.</summary>
        Public Function ConvertPressureValue(ByVal value As Double, ByVal fromUnit As String, ByVal toUnit As String) As Double
            Dim f As Double = PascalPer(fromUnit), t As Double = PascalPer(toUnit)
            If f = 0 OrElse t = 0 Then Return value
            Return value * f / t
        End Function
    End Class

End Namespace
