Imports SolidWorks.Interop.sldworks

''' <summary>
''' Module-level fields initialise in textual order, so resManager must stay declared above
''' CavityLimitMsgTitle, which calls it while the module initialises; if the two swap, the title is
''' built from a resManager that is still Nothing.
''' </summary>
Module MAutoDim
#Region "Module Level declarations"

    'Globle Variable
    Public formLoaded As Boolean = False

    Public Const DIALOGBOXCAPTION1 As String = "Auto Dimensioning"
    Public Const DIALOGBOXCAPTION As String = "MDTools 965"

    Public Const BOTHSIDE As String = "BOTHSIDE"
    Public Const TOPSIDE As String = "TOPSIDE"
    Public Const BOTTOMSIDE As String = "BOTTOMSIDE"
    Public Const LEFTSIDE As String = "LEFTSIDE"
    Public Const RIGHTSIDE As String = "RIGHTSIDE"

    Public DIMSHIFTVALUE As Double
    Private resManager As New VestLocalization.ResManager
    ''' <summary>
    ''' Built once, when the module is first touched, by appending the localised "EvalVersion"
    ''' string; it is the caption handed to the lock check in IsOperationAllowed.
    ''' </summary>
    Private CavityLimitMsgTitle As String = "MDTools" & resManager.GetString("EvalVersion")

    Public DECIMALPLACES As String
    Public ToggleInputDimOnCreate As Boolean
    Public varDrawingSetting As VESTDrawingGenerator965.SettingFields

    ''' <summary>
    ''' Both handles are declared as 32-bit Integer, so callers pass window handles narrowed to
    ''' Integer.
    ''' </summary>
    Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer 'Align PMP Form in Blank Size

    'Section 4.3 Basic Dimension
    Public Const ATTRIBUTESETVESTMDTOOLS As String = "VESTMDTOOLS"
    Public Const ATTRIBUTENAME As String = "SKETCHAUTODIM"

    ''' <summary>
    ''' These letters are the same ones GetMDToolsViewName returns for the six axis-aligned view
    ''' directions.
    ''' </summary>
    Public Const FACE_A As String = "A"
    Public Const FACE_B As String = "B"
    Public Const FACE_C As String = "C"
    Public Const FACE_D As String = "D"
    Public Const FACE_E As String = "E"
    Public Const FACE_F As String = "F"

#End Region
#Region "Drawing Functions"

	''' <summary>
	''' Selects the whole current text, so the next keystroke replaces it; Len of empty text is 0
	''' and selects nothing.
	''' </summary>
	Sub selectTextInFormField(ByRef argTextBox As System.Windows.Forms.TextBox)
		argTextBox.SelectionStart = 0
		argTextBox.SelectionLength = Len(argTextBox.Text)
	End Sub

    ''' <summary>
    ''' Accepts a plain number, a mixed fraction such as 10-10/64, or a simple fraction such as
    ''' 10/64, and returns 0 for blank or any other shape; the argument is an Object, so Trim
    ''' converts it to a string first.
    ''' </summary>
    Function evaluateCircleDia(ByVal val_Renamed As Object) As Double
        'Calculate decimal equivalent of the entered circle diameter 
		Dim strInput As String = Trim(val_Renamed)
        If strInput = "" Then
            evaluateCircleDia = 0
        Else
            ' A plain numeric string, including a signed one such as "-5", returns here through
            ' implicit conversion and never reaches the dash split.
            If IsNumeric(strInput) Then
                evaluateCircleDia = strInput
            Else
                Dim numArray As String()
                Dim wholeNoPart, fracNoPartNum, fracNoPartDem As String
                'or 10-10/64 or 10/64.  assume all no are integer
                numArray = Split(strInput, "-")
                ' Exactly one dash gives two parts; no dash or several dashes fall through to the
                ' simple-fraction branch below.
                If UBound(numArray) = 1 Then
                    'number entered is of the form 10-10/64 
                    'there has to be a whole number and a fraction
                    If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        evaluateCircleDia = 0
                    ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        wholeNoPart = Trim(numArray(0))
                        'fraction part
                        numArray = Split(numArray(1), "/")
                        If UBound(numArray) = 1 Then
                            'fraction part in correct format
                            If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                                evaluateCircleDia = 0
                            ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                                evaluateCircleDia = 0
                            ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                                evaluateCircleDia = 0
                            ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                                fracNoPartNum = Trim(numArray(0))
                                fracNoPartDem = Trim(numArray(1))
                                ' Builds the mixed number over the denominator; for "10-10/64"
                                ' this is (10*64 + 10) / 64 = 650 / 64 = 10.15625.
                                evaluateCircleDia = (CDbl(wholeNoPart) * CDbl(fracNoPartDem) + CDbl(fracNoPartNum)) / CDbl(fracNoPartDem)
                            End If
                        Else
                            'fraction part in incorrect format
                            evaluateCircleDia = 0
                        End If
                    ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        evaluateCircleDia = 0
                    ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        evaluateCircleDia = 0
                    End If
                Else
                    'only fractional number
                    numArray = Split(strInput, "/")
                    ' A denominator of 0 passes these numeric checks, so the Double division below
                    ' yields Infinity, or NaN for 0/0, rather than raising an error.
                    If UBound(numArray) = 1 Then
                        'fraction part in correct format
                        If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                            evaluateCircleDia = 0
                        ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                            evaluateCircleDia = 0
                        ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                            evaluateCircleDia = 0
                        ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                            wholeNoPart = Trim(numArray(0))
                            fracNoPartNum = Trim(numArray(1))
                            ' In this branch wholeNoPart holds the numerator and fracNoPartNum the
                            ' denominator, whatever their names say; for "10/64" this gives
                            ' 0.15625.
                            evaluateCircleDia = CDbl(wholeNoPart) / CDbl(fracNoPartNum)
                        End If
                    Else
                        'fraction part in incorrect format
                        evaluateCircleDia = 0
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows the same split rules as evaluateCircleDia but only reports whether the shape is a
    ''' mixed or simple fraction, so a plain decimal such as "10.5" returns False here even though
    ''' evaluateCircleDia would accept it; the input is not trimmed and vData is never changed.
    ''' </summary>
    Function validateCircleDia(ByRef vData As String) As Boolean
        'Calculate decimal equivalent of the entered circle diameter
		Dim x As String
		x = vData
		validateCircleDia = False

        Select Case x
            Case ""
                validateCircleDia = False
            Case Else
                ' The parts are stored only to mirror evaluateCircleDia; the result depends on the
                ' IsNumeric checks alone.
                Dim numArray As String(), wholeNoPart, fracNoPartNum, fracNoPartDem As String
                'or 10-10/64 or 10/64.  assume all no are integer
                numArray = Split(x, "-")
                If UBound(numArray) = 1 Then
                    'number entered is of the form 10-10/64 
                    'there has to be a whole number and a fraction
                    If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        validateCircleDia = False
                    ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        wholeNoPart = Trim(numArray(0))
                        'fraction part
                        numArray = Split(numArray(1), "/")
                        If UBound(numArray) = 1 Then
                            'fraction part in correct format
                            If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                                validateCircleDia = False
                            ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                                validateCircleDia = False
                            ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                                validateCircleDia = False
                            ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                                fracNoPartNum = Trim(numArray(0))
                                fracNoPartDem = Trim(numArray(1))
                                validateCircleDia = True
                            End If
                        Else
                            'fraction part in incorrect format
                            validateCircleDia = False
                        End If
                    ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        validateCircleDia = False
                    ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                        'this is invalid.  Can not have wholeNum and fraction wholeNum no present
                        validateCircleDia = False
                    End If

                Else
                    'only fractional number
                    numArray = Split(x, "/")
                    ' A string with no dash and no slash, such as "12", ends here with UBound 0
                    ' and returns False.
                    If UBound(numArray) = 1 Then
                        'fraction part in correct format
                        If ((Not IsNumeric(numArray(0))) And (Not IsNumeric(numArray(1)))) Then
                            validateCircleDia = False
                        ElseIf (IsNumeric(numArray(0)) And (Not IsNumeric(numArray(1)))) Then
                            validateCircleDia = False
                        ElseIf ((Not IsNumeric(numArray(0))) And (IsNumeric(numArray(1)))) Then
                            validateCircleDia = False
                        ElseIf (IsNumeric(numArray(0)) And IsNumeric(numArray(1))) Then
                            wholeNoPart = Trim(numArray(0))
                            fracNoPartNum = Trim(numArray(1))
                            validateCircleDia = True
                        End If
                    Else
                        'fraction part in incorrect format
                        validateCircleDia = False
                    End If
                End If

        End Select
    End Function

    ''' <summary>
    ''' Returns the larger value boxed as Object; on a tie the second argument is returned.
    ''' </summary>
    Function getMax2(ByVal CellWidth1 As Double, ByVal CellWidth2 As Double) As Object
        If (CellWidth1 > CellWidth2) Then
            getMax2 = CellWidth1
        Else
            getMax2 = CellWidth2
        End If
    End Function

    ''' <summary>
    ''' Compares pairwise; on ties the later argument wins, for example (5, 5, 3) returns the second
    ''' 5 and (5, 3, 5) returns the third.
    ''' </summary>
    Function getMax3(ByVal CellHeight1 As Double, ByVal CellHeight2 As Double, ByVal CellHeight3 As Double) As Object
        If (CellHeight1 > CellHeight2) Then
            If (CellHeight1 > CellHeight3) Then
                getMax3 = CellHeight1
            Else
                getMax3 = CellHeight3
            End If
        Else
            If (CellHeight2 > CellHeight3) Then
                getMax3 = CellHeight2
            Else
                getMax3 = CellHeight3
            End If
        End If
    End Function

    Function FormatNumberVal(ByVal expression As Double, ByVal NoOfDigits As Short, Optional ByVal DigitsAfterDecimalIfZero As Boolean = False) As String
        'This function formats the argument expression with the required number of digits after
        'decimal and does not round off. If Digits after Decimal is true, returns the string
        'with the specified no. of digits after decimal else returns without digits after decimal
        'necessary ifa;alue is zero
        '----------------------------------------------
        Dim NewNumber As Double
        ' Scales, drops the fraction, then scales back, so digits beyond NoOfDigits are cut rather
        ' than rounded; 3.14159 with 2 digits becomes 314.159, then 314, then 3.14.
        NewNumber = Truncate(expression * Exp10(NoOfDigits)) / Exp10(NoOfDigits)
        If DigitsAfterDecimalIfZero = True Then
            ' FormatNumber pads to the requested digits, so 2.5 with 2 digits returns "2.50".
            FormatNumberVal = FormatNumber(NewNumber, NoOfDigits)
        Else
            ' Converting the formatted text back to Double and then implicitly to String drops
            ' trailing zeros, so the same input returns "2.5".
            FormatNumberVal = CDbl(FormatNumber(NewNumber, NoOfDigits))
        End If
    End Function

    ''' <summary>
    ''' Works on the text form of the value, keeping everything before the first "."; this moves
    ''' toward zero, so -2.7 becomes -2 and 314.159 becomes 314.
    ''' </summary>
    Function Truncate(ByVal expression As Double) As Double
        'This function truncates the argument expression by bending away all digits
        '------------------------------------------------------
        Dim temp As String
        ' When CStr produces no ".", for example for a whole number or where the current culture
        ' uses another decimal separator, the value is returned unchanged.
        If InStr(CStr(expression), ".") > 0 Then
            temp = Left(CStr(expression), InStr(CStr(expression), ".") - 1)
            Truncate = CDbl(temp)
        Else
            Truncate = expression
        End If
    End Function

    ''' <summary>
    ''' The parameter is untyped, so it is converted for the loop bound; zero or a negative count
    ''' skips the loop and returns 1.
    ''' </summary>
    Function Exp10(ByVal number) As Double
        'This function raises the number 10 to the power given by the argument integer
        '---------------------------------------------------------------------------
        Dim Rvalue As Double, i As Short
        Rvalue = 1
        ' Repeated multiplication, for example 3 gives 10 * 10 * 10 = 1000.
        For i = 1 To number
            Rvalue = Rvalue * 10
        Next
        Exp10 = Rvalue
    End Function

    ''' <summary>
    ''' Intended for a KeyPress handler: digits (ASCII 48 to 57) and the four listed control codes
    ''' pass unchanged, and any other key is set to 0 so the caller can discard it.
    ''' </summary>
    Sub IntFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)
        'check integer fields for valid integer value
        '--------------------------------------------------------------------------
        If KeyAscii >= 48 And KeyAscii <= 57 Then
        ElseIf KeyAscii = 8 Or KeyAscii = 22 Or KeyAscii = 3 Or KeyAscii = 26 Then
        Else
            ' A key code of 0 is how the caller learns the key should be dropped; the text box
            ' itself is not read.
            KeyAscii = 0
        End If
    End Sub


    ''' <summary>
    ''' Lets through digits, at most one decimal point, and the same control codes as
    ''' IntFeild_onkeyPress; a minus sign or any other character is set to 0, so only non-negative
    ''' values can be typed.
    ''' </summary>
    Sub FloatPositiveFeild_onkeyPress(ByRef KeyAscii As Short, ByVal textBoxFeild As System.Windows.Forms.TextBox)
        'check field for valid ive floating point value or value without DP
        '--------------------------------------------------------------------------
        Dim sVal As String = Trim(textBoxFeild.Text)

        If KeyAscii = 46 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            If KeyAscii = 46 Then
                ' A second point is refused unless the whole text is selected, because then typing
                ' replaces the existing point instead of adding to it.
                If InStr(sVal, ".") > 0 Then
                    If textBoxFeild.SelectedText = textBoxFeild.Text Then
                        Exit Sub
                    Else
                        KeyAscii = 0
                    End If
                ElseIf Trim(textBoxFeild.Text) = "" Then
                    Exit Sub
                End If
            End If
        ElseIf KeyAscii = 8 Or KeyAscii = 22 Or KeyAscii = 3 Or KeyAscii = 26 Then
        Else
            'no -ve value allowed
            KeyAscii = 0
        End If
    End Sub

    ''' <summary>
    ''' Checks the current text with IsNumeric and sets the text colour to black or red; the text
    ''' itself is left alone.
    ''' </summary>
    Sub ValidateNumericData(ByVal textBoxFeild As System.Windows.Forms.TextBox)
        'highlights the text box with red if invalid data is entered
        '-----------------------------------------------------------------------
        If IsNumeric(textBoxFeild.Text) Then
            textBoxFeild.ForeColor = System.Drawing.Color.Black
        Else
            textBoxFeild.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Builds a MathPoint from one corner or mid-edge of a six-value bounding array: X comes from
    ''' element 0 or 3, Y from 1 or 4, and Z from 2 or 5, chosen by the origin code.
    ''' </summary>
    Public Function GetOriginPtFromBlock(ByRef swMathUtil As MathUtility, ByVal strOrigin As String, ByVal vBoundingBoxForManifold As Object) As MathPoint
        Dim dbArr(2) As Double
        ' An origin code not listed below matches no case, so dbArr stays all zeros and the point
        ' is made at (0, 0, 0).
        Select Case CommonFunctions.UCaseN(Trim(strOrigin))
            Case "1" 'Left Top
                dbArr(0) = vBoundingBoxForManifold(0)
                dbArr(1) = vBoundingBoxForManifold(4)
                dbArr(2) = vBoundingBoxForManifold(5)
            Case "4" 'Right Top
                dbArr(0) = vBoundingBoxForManifold(0)
                dbArr(1) = vBoundingBoxForManifold(4)
                dbArr(2) = vBoundingBoxForManifold(2)
            Case "3" 'Right Middle
                dbArr(0) = vBoundingBoxForManifold(3)
                dbArr(1) = vBoundingBoxForManifold(4)
                dbArr(2) = vBoundingBoxForManifold(2)
            Case "2" 'Left Middle
                dbArr(0) = vBoundingBoxForManifold(3)
                dbArr(1) = vBoundingBoxForManifold(4)
                dbArr(2) = vBoundingBoxForManifold(5)
            ' For example, code "5" yields (box(0), box(1), box(5)).
            Case "5" 'Left Bottom
                dbArr(0) = vBoundingBoxForManifold(0)
                dbArr(1) = vBoundingBoxForManifold(1)
                dbArr(2) = vBoundingBoxForManifold(5)
            Case "8" 'Right Bottom
                dbArr(0) = vBoundingBoxForManifold(0)
                dbArr(1) = vBoundingBoxForManifold(1)
                dbArr(2) = vBoundingBoxForManifold(2)
            Case "7" 'Right middle Bottom
                dbArr(0) = vBoundingBoxForManifold(3)
                dbArr(1) = vBoundingBoxForManifold(1)
                dbArr(2) = vBoundingBoxForManifold(2)
            Case "6" 'Left middle Bottom
                dbArr(0) = vBoundingBoxForManifold(3)
                dbArr(1) = vBoundingBoxForManifold(1)
                dbArr(2) = vBoundingBoxForManifold(5)
        End Select
        GetOriginPtFromBlock = swMathUtil.CreatePoint(dbArr)
    End Function

    'This function is used to Check for the inbuild access options function.
    Public Function IsOperationAllowed(ByRef swAppObj As SldWorks, ByVal AccessCode As String) As Boolean
        IsOperationAllowed = False
        ' The access code "1000" returns True at once, without creating the lock checker.
        If CommonFunctions.UCaseN(AccessCode) = CommonFunctions.UCaseN("1000") Then
            IsOperationAllowed = True
            Exit Function
        End If

        Dim lockChk As New VESTLockCheck965.CLockCheck

        ' Otherwise the result is whatever the timeout check of CLockCheck returns, using the
        ' evaluation caption built at module load.
        If lockChk.CheckAccess(VESTLockCheck965.CLockCheck.AccessType.timeOut, CavityLimitMsgTitle, swAppObj) Then
            IsOperationAllowed = True
        Else
            IsOperationAllowed = False
        End If
        lockChk = Nothing
    End Function

    ''' <summary>
    ''' Defaults to the view's own name (empty if reading it fails), then replaces it with a face
    ''' letter when the view direction lies along a model axis; oblique views keep their name.
    ''' </summary>
    Public Function GetMDToolsViewName(ByVal SWApp As SldWorks, ByVal oView As View) As String
        Try
			GetMDToolsViewName = oView.Name
		Catch ex As Exception
			GetMDToolsViewName = String.Empty
		End Try

        Try
            Dim vTrans As MathTransform
            ' The model-to-view transform is inverted below so that the view's X and Y unit
            ' vectors are expressed in model coordinates.
            vTrans = oView.ModelToViewTransform
            Dim vArray(2) As Double
            Dim MathUtil As MathUtility
            Dim vX As MathVector
            Dim vY As MathVector
            Dim vZ As MathVector
            Dim x As Double, y As Double, z As Double

            vArray(0) = 1
            MathUtil = SWApp.GetMathUtility
            vX = MathUtil.CreateVector(vArray)
            vX = vX.MultiplyTransform(vTrans.IInverse)
            vX = vX.Normalise()
            Erase vArray
            ReDim vArray(2)
            vArray(1) = 1
            vY = MathUtil.CreateVector(vArray)
            vY = vY.MultiplyTransform(vTrans.IInverse)
            vY = vY.Normalise()
            Erase vArray
            ReDim vArray(2)
            vArray(2) = 1
            ' The cross product of the view's X and Y axes in model space is the view normal,
            ' which decides the face letter.
            vZ = vX.Cross(vY)
            vZ = vZ.Normalise()
            Erase vArray
            ' Rounding to five places lets normals that are within floating-point noise of an axis
            ' compare exactly equal to 1 or -1.
            x = Math.Round(vZ.ArrayData(0), 5)
            y = Math.Round(vZ.ArrayData(1), 5)
            z = Math.Round(vZ.ArrayData(2), 5)

            ' X is tested first, then Y, then Z; since the vector is normalised, only one
            ' component can round to plus or minus one.
            If x = 1 Then
                GetMDToolsViewName = "E" 'VIEW5
            ElseIf x = -1 Then
                GetMDToolsViewName = "D" 'VIEW4
            ElseIf y = 1 Then
                GetMDToolsViewName = "A" 'VIEW1
            ElseIf y = -1 Then
                GetMDToolsViewName = "C" 'VIEW3
            ElseIf z = 1 Then
                GetMDToolsViewName = "B" 'VIEW2
            ElseIf z = -1 Then
                GetMDToolsViewName = "F" 'VIEW6
            End If
            vTrans = Nothing
            vX = Nothing
            vY = Nothing
            vZ = Nothing
        Catch ex As Exception
            ' On any failure the message is shown and the function returns whatever value it held
            ' before, normally the view name.
            MsgBox(ex.Message, MsgBoxStyle.Critical, resManager.GetString("GetMDToolsViewName"))
        End Try
    End Function

#End Region

    ' Rotation indicates the rotation about Z axis
    Public Sub TranformCoOrdinates(ByRef X As Double, ByRef Y As Double, ByVal Rotation As Double)
        ' Both inputs are copied before either is overwritten, so NewY is computed from the
        ' original X and not from the rotated one.
        Dim OldX As Double, OldY As Double
        Dim NewX As Double, NewY As Double
        OldX = X
        OldY = Y
        ' Rotation is in radians, because Math.Cos and Math.Sin take radians; a positive value
        ' turns the point counter-clockwise, so (1, 0) turned by Pi/2 becomes about (0, 1).
        If (Rotation <> 0) Then
            NewX = OldX * Math.Cos(Rotation) - OldY * Math.Sin(Rotation)
            NewY = OldX * Math.Sin(Rotation) + OldY * Math.Cos(Rotation)
        Else
            ' A zero rotation skips the trigonometry and returns the inputs exactly, without
            ' rounding noise.
            NewX = OldX
            NewY = OldY
        End If
        X = NewX
        Y = NewY
    End Sub
End Module
