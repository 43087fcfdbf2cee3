' Job 10: text and number helpers of CommonFunctions and MAutoDim.
Public Class TextHelperTests

    <Fact>
    Public Sub CDoubleReadsMixedAndSimpleFractions()
        Assert.Equal(1.5, CommonFunctions.CDouble("1-1/2"))
        Assert.Equal(0.75, CommonFunctions.CDouble("3/4"))
    End Sub

    <Fact>
    Public Sub IsGreaterInPositionComparesNumberPartsByValue()
        ' By value, 10 is greater than 9, so "P10" ranks after "P9", though plain text order would
        ' put "P1..." before "P9".
        Assert.True(CommonFunctions.IsGreaterInPosition("P10", "P9"))
        Assert.False(CommonFunctions.IsGreaterInPosition("P9", "P10"))
    End Sub

    <Fact>
    Public Sub UCaseNOfNothingIsEmpty()
        Assert.Equal("", CommonFunctions.UCaseN(Nothing))
    End Sub

    <Fact>
    Public Sub EvaluateCircleDiaReadsMixedFraction()
        ' 10/64 is 0.15625, so the expected value is 10.15625. It is exact in binary, so Equal
        ' needs no tolerance.
        Assert.Equal(10 + 10 / 64, MAutoDim.evaluateCircleDia("10-10/64"))
    End Sub

    <Fact>
    Public Sub EvaluateToDoubleTReadsFractionsAndThrowsOnOtherText()
        Assert.Equal(1.25, CommonFunctions.EvaluateToDoubleT("1-1/4"))
        Assert.Equal(0.375, CommonFunctions.EvaluateToDoubleT("3/8"))
        ' Empty text gives zero, while other text that is not a number, such as "abc", must throw.
        Assert.Equal(0.0, CommonFunctions.EvaluateToDoubleT(""))
        Assert.ThrowsAny(Of Exception)(Function() CommonFunctions.EvaluateToDoubleT("abc"))
    End Sub

    <Fact>
    Public Sub GetRoundedOffDiaRoundsNumbersAndKeepsFractions()
        ' 1.2345678 rounded to five decimals gives 1.23457, but fraction text comes back
        ' unchanged.
        Assert.Equal("1.23457", CommonFunctions.GetRoundedOffDia("1.2345678"))
        Assert.Equal("1/2", CommonFunctions.GetRoundedOffDia("1/2"))
    End Sub

    <Fact>
    Public Sub LCaseNLowersAndGivesEmptyForBlank()
        Assert.Equal("port-a", CommonFunctions.LCaseN("PORT-A"))
        ' Text of only spaces gives an empty string.
        Assert.Equal("", CommonFunctions.LCaseN("  "))
    End Sub

End Class
