Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports VESTLockCheck965


Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
''' <summary>
''' Swaps SOLIDWORKS selection filters and restores them, colours a face's edges, places dialogs
''' beside the graphics area and filters keystrokes so text boxes take only numbers. Other helpers
''' map a face normal to one of six block sides A to F, test sides against a six-bit mask, rank
''' ports, relate flow, drill size and velocity, and expand $ tokens in dimension text.
''' Virtual-cavity data is kept as string parameters on a part-level attribute and on one attribute
''' per cavity feature. Module fields carry the saved selection state from a Set...SelectionFilters
''' call to ResetSelectionFilters.
''' </summary>
Public Module CommonFunctions

    ''' <summary>
    ''' The field order Left, Top, Right, Bottom matches the Win32 RECT layout that GetWindowRect
    ''' fills through its ByRef argument. Reordering the fields would scramble the window
    ''' coordinates read in SetDialogPosition.
    ''' </summary>
    Public Structure RECT  'instance for rectangle struct
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' MovedAttachedUnderCut compares a stored entity-type attribute with the upper-cased member
    ''' name, such as "UNDERCUT" from UnderCut.ToString. Renaming a member would therefore stop
    ''' existing parts from matching, even though the numeric values are unchanged.
    ''' </summary>
    Public Enum VirtualEntityType As Integer
        CV = 0
        oring = 1
        Slot = 2
        UnderCut = 3
        Envelope = 4
        ComponentOutline = 5
        MoveBodyFeature = 6
        VESTSuppressCircle = 7
    End Enum

    ''' <summary>
    ''' These strings are names of attribute definitions and parameters saved inside part files. The
    ''' per-cavity attribute name is the first prefix followed by the feature ID. Changing any value
    ''' here leaves data already saved in parts unreadable by these helpers.
    ''' </summary>
    Public Const ATTB_SET_VESTMDTOOLSVIRTUAL As String = "VESTVIRTUALFEATRUE"
    Public Const ATTB_SET_VESTMDTOOLSVIRTUALPART As String = "VESTVIRTUALPART"
    Public Const ATTB_VIRTUALCAVITYSTRUCTURE As String = "VirtualCavityStructure"
    Public Const ATTB_CAVITYNORMAL As String = "VirtualCavityNormal"
    Public Const ATTB_CHILDFEATUREID As String = "VirtualChildFeatureID"
    Public Const ATTB_CENTERPOINT As String = "VirtualCenterPoint"
    Public Const ATTB_PARENTFEATUREID As String = "VirtualParentFeatureID"
    Public Const ATTB_ENTITYTYPE As String = "VirtualEntityType"
    Public Const ATTB_ROTATION As String = "VirtualCavityRotation"

    ''' <summary>
    ''' These are parameter names on the part-level attribute. MovedAttachedUnderCut splits the
    ''' undercut list at ";" into feature IDs, and VirtualPartAttributeRemoveCavID rewrites such
    ''' lists.
    ''' </summary>
    Public Const ATTB_VESTVIRTUALCAVITIES As String = "VESTVirtualCavities"
    Public Const ATTB_VESTVIRTUALENVELOPES As String = "VESTVirtualEnvelopes"
    Public Const ATTB_VESTVIRTUALSLOTS As String = "VESTVirtualSlots"
    Public Const ATTB_VESTVIRTUALUNDERCUTS As String = "VESTVirtualUCs"
    Public Const ATTB_VESTVIRTUALORING As String = "VESTVirtualOrings"
    ''' <summary>
    ''' ATTB_VESTDESIGNMODE is a parameter name and strVirtualMode is a value. Both hold the same
    ''' text, and StoreVirtualPartAttribute writes that text into that parameter when it creates the
    ''' attribute.
    ''' </summary>
    Public Const ATTB_VESTDESIGNMODE As String = "Virtual"
    Public Const strVirtualMode As String = "Virtual"
    Public Const strFeatureMode As String = "Feature"

    Public Const EMBOSSATTRIBUTENAME As String = "VESTATTRIBUTEEMBOSS"
    Public Const EMBOSSATTRIBUTEPARAMNAME1 As String = "VESTPARAM_1"
    Public Const EMBOSSATTRIBUTEPARAMNAME2 As String = "VESTPARAM_2"
    Public Const EMBOSSATTRIBUTEPARAMNAME3 As String = "VESTPARAM_3"
    Public Const EMBOSSATTRIBUTECOUNTDEF As String = "VESTEMBOSSATTRIBUTECOUNT1"
    Public Const EMBOSSPRTATTRIBUTENO As String = "VESTEMBOSSATTRIBUTECOUNTNUMBER"
    Public Const EMBOSSEMPOSSVALUEPARAM As String = "VESTEMPOSSVALUEPARAM_1"
    Public Const ATTB_VESTSUUPPRESSEDCIRCLE As String = "VESTSuppressCircle"

    Public KeyPressKeyCode As Keys
    Public swAppFrameHwnd As IntPtr


    'Property of current cavity selection filters
    Public vCurrentSelectionFilter As Object
    ''' <summary>
    ''' This field and the two around it are written by the Set...SelectionFilters routines and read
    ''' back by ResetSelectionFilters. Only the Cavity, Vertex, Feature and Face variants save the
    ''' filter array and the apply flag. A reset after any other variant therefore restores whatever
    ''' one of those four saved last.
    ''' </summary>
    Public bCurrentSelectionFilterStatus As Boolean
    ''' <summary>
    ''' Every Set variant except SetTempCavitySelectionFilters saves the transparency toggle here
    ''' before changing it.
    ''' </summary>
    Public bEnableSelectionThruTransparency As Boolean

    ''' <summary>
    ''' Window handles are declared as Integer, so callers narrow a handle with CInt, as
    ''' SetDialogPosition does with the frame handle.
    ''' </summary>
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As IntPtr
    Public Declare Function GetWindowRect Lib "user32" (ByVal HWND As Integer, ByRef lpRect As RECT) As Integer

    Public notShift As Boolean = True
    Public IsEqualIncluded As Boolean = False

    Public Sub Main()

    End Sub

    ''' <summary>
    ''' Returns the flow label for display: gpm when imperial units are chosen, lpm otherwise.
    ''' </summary>
    Function EEUnitFlow(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit = True Then
            EEUnitFlow = "gpm"
        Else
            EEUnitFlow = "lpm"
        End If
    End Function
    ''' <summary>
    ''' Returns the velocity label: ft/s for imperial and m/s otherwise. These match the two
    ''' branches of Velocity, which return feet per second and metres per second respectively.
    ''' </summary>
    Function EEUnitVelocity(ByVal ImperialUnit As Boolean) As String

        If ImperialUnit = True Then
            EEUnitVelocity = "ft/s"
        Else
            EEUnitVelocity = "m/s"
        End If
    End Function
    ''' <summary>
    ''' Rounds a numeric diameter string to five decimals and returns it as text, so "1.2345678"
    ''' becomes "1.23457". Text that is not numeric, such as a fraction "1/2", is returned
    ''' unchanged.
    ''' </summary>
    Function GetRoundedOffDia(ByVal input As String) As String
        If IsNumeric(input.Trim) = True Then
            GetRoundedOffDia = Math.Round(CDbl(input), 5)
        Else
            GetRoundedOffDia = input
        End If
    End Function


    ''' <summary>
    ''' Saves the user's transparency toggle, filter list and apply flag into the module fields,
    ''' then switches the saved filters off. It then limits selection to faces (type 2) with
    ''' selection through transparent faces turned on. ResetSelectionFilters undoes this. A Nothing
    ''' application object makes the call do nothing.
    ''' </summary>
    Sub SetCavitySelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter
            ' Passing the current list with False switches those filter types off before the new
            ' list is switched on, so only the types set below stay active.
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            swSelectionFilterTypes(0) = 2 'swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same save-and-restrict sequence as SetCavitySelectionFilters, but the only active
    ''' filter is vertices (selection type 3).
    ''' </summary>
    Sub SetVertexSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            swSelectionFilterTypes(0) = 3 'swSelVERTICES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub


    ''' <summary>
    ''' Runs the same save-and-restrict sequence with two active filters, faces and body features.
    ''' Either a face or a whole body feature can then be picked while transparency selection is on.
    ''' </summary>
    Sub SetFeatureSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(1) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters

            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)
            swSelectionFilterTypes(0) = 2 'swSelFACES
            swSelectionFilterTypes(1) = 22 'swSelBODYFEAT
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Limits selection to faces without saving any prior state. A later ResetSelectionFilters
    ''' therefore restores values saved by some earlier call, not the state that existed before this
    ''' one.
    ''' </summary>
    Sub SetTempCavitySelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swSelectionFilterTypes(0) = 2 'swSelFACES

            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Limits selection to edges and turns selection through transparency off. It saves only the
    ''' transparency toggle, not the filter list or the apply flag.
    ''' </summary>
    Sub SetEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swSelectionFilterTypes(0) = 1 'swSelEDGES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, False)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Allows edges and faces together with transparency on. Like the edge variant, it saves only
    ''' the transparency toggle.
    ''' </summary>
    Sub SetFaceEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(1) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swSelectionFilterTypes(0) = 1 'swSelEDGES
            swSelectionFilterTypes(1) = 2 'swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Sets face-only selection with transparency off and fully saves the previous state for the
    ''' reset. AllowSketch grows the one-element array to two entries so sketches (type 9) can also
    ''' be picked, while ReDim Preserve keeps the face entry at index 0.
    ''' </summary>
    Sub SetFaceSelectionFilters(ByVal swAppObj As SldWorks, Optional ByVal AllowSketch As Boolean = False)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter

            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

            swSelectionFilterTypes(0) = 2 'swSelFACES
            If AllowSketch Then
                ReDim Preserve swSelectionFilterTypes(1)
                swSelectionFilterTypes(1) = 9 'swselsketches
            End If
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, False)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Sets sketch-only selection with transparency on. It saves just the transparency toggle.
    ''' </summary>
    Sub SetSketchSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(0) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swSelectionFilterTypes(0) = 9 'swSelSKETCHES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Allows sketches and faces together with transparency on. It saves just the transparency
    ''' toggle.
    ''' </summary>
    Sub SetCavityAndSketchSelectionFilters(ByVal swAppObj As SldWorks)
        Dim swSelectionFilterTypes(1) As Integer
        If swAppObj Is Nothing = False Then
            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency)

            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swSelectionFilterTypes(0) = 9 'swSelSKETCHES
            swSelectionFilterTypes(1) = 2 'swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(swSelectionFilterTypes, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Puts back the three saved values. vCurrentSelectionFilter stays Nothing until one of the
    ''' saving variants has run, so a reset before any such call passes Nothing as the filter list.
    ''' </summary>
    Sub ResetSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj Is Nothing = False Then
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelectionThruTransparency, bEnableSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters, False)
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, True)
            swAppObj.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
        End If
    End Sub

    ''' <summary>
    ''' Walks a one-based VB Collection of features and clears the edge colouring on each. An item
    ''' that is not a Feature, or that fails to clear, is skipped without stopping the loop.
    ''' </summary>
    Sub RemoveHighLightFromCavities(ByVal oSelectedCavities As Collection)
        Dim i As Integer
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        If Not oSelectedCavities Is Nothing Then
            For i = 1 To oSelectedCavities.Count
                Try
                    oFeature = CType(oSelectedCavities(i), Feature)
                    RemoveHighLightFromCavity(oFeature)
                    oFeature = Nothing
                Catch exp As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Calls Display with state 0 on every edge of every face of the feature. Any COM or cast
    ''' failure ends the walk silently, so faces after the failing one keep their colouring.
    ''' </summary>
    Sub RemoveHighLightFromCavity(ByVal oFeature As SolidWorks.Interop.sldworks.Feature)
        Dim idx1, idx2 As Short
        Dim edge As SolidWorks.Interop.sldworks.Edge, face As Face2
        Dim FaceArray, EdgeArray As Object
        Try
            FaceArray = oFeature.GetFaces
            For idx1 = LBound(FaceArray) To UBound(FaceArray)
                face = FaceArray(idx1)
                EdgeArray = face.GetEdges
                For idx2 = LBound(EdgeArray) To UBound(EdgeArray)
                    edge = EdgeArray(idx2)
                    edge.Display(0, 0.0, 0.0, 0.0, False)
                    edge = Nothing
                Next
                face = Nothing
            Next
        Catch exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Colours every edge of one face, or clears the colour when RemoveHighlight is True. Graphics
    ''' updates are suspended while the edges change and one redraw follows, so the view is not
    ''' repainted once per edge. The catch turns updates back on so an error does not leave the view
    ''' frozen.
    ''' </summary>
    Sub HighLightFace(ByVal oApp As SldWorks, ByVal oFace As Face2, Optional ByVal RemoveHighlight As Boolean = False)
        Dim idx1, idx2 As Short, UserPreferenceLongValue As Integer
        Dim RGBval As Integer
        Dim edge As SolidWorks.Interop.sldworks.Edge
        Dim EdgeArray As Object
        Try
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = False

            EdgeArray = oFace.GetEdges
            ' GetRGB splits the integer user preference read here into three bytes. Each byte is
            ' divided by 255 because Edge.Display takes colour components in the range 0 to 1.
            UserPreferenceLongValue = oApp.GetUserPreferenceIntegerValue(104)
            For idx2 = LBound(EdgeArray) To UBound(EdgeArray)
                edge = EdgeArray(idx2)
                If RemoveHighlight Then
                    edge.Display(0, 0.0, 0.0, 0.0, False)
                Else
                    edge.Display(1, GetRGB(UserPreferenceLongValue, CShort(1)) / 255, GetRGB(UserPreferenceLongValue, CShort(2)) / 255, GetRGB(UserPreferenceLongValue, CShort(3)) / 255, True)
                End If
                edge = Nothing
            Next
            ' Redrawing only after updates are re-enabled shows all the edge changes in one
            ' repaint.
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
            oApp.ActiveDoc.GraphicsRedraw2()
        Catch exp As Exception
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
        End Try
    End Sub

    ''' <summary>
    ''' Extracts one byte from a packed colour: Num 1 gives the lowest byte, 2 the middle byte and 3
    ''' the highest. For 3368703 (hex 3366FF), Num 1 gives 255, Num 2 gives 102 and Num 3 gives 51.
    ''' A Num outside 1 to 3, or a value outside 0 to 16777215, yields 0.
    ''' </summary>
    Private Function GetRGB(ByRef RGBval As Integer, ByRef Num As Short) As Byte
        If Num > 0 And Num < 4 And RGBval > -1 And RGBval < 16777216 Then
            GetRGB = RGBval \ (256 ^ (Num - 1)) And &HFF
        Else
            GetRGB = 0
        End If

    End Function

    ''' <summary>
    ''' Moves a form beside the graphics area. positionTopOnly aligns the form with the frame's left
    ''' edge and puts its top at the visible box's second value. positionFromTop places it 30 pixels
    ''' below the frame's top. With a form but no application object, the form goes to (0, 30).
    ''' </summary>
    Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        Dim WindowRect As RECT
        Dim vMax
        If Not FormObj Is Nothing And Not SWAppObj Is Nothing Then
            ' GetVisibleBox returns an array whose elements 0 and 1 are used below as the
            ' horizontal and vertical starting coordinates of the form.
            vMax = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            ' GetWindowRect fills WindowRect with the frame window's screen rectangle. Only its
            ' Left and Top values are used.
            GetWindowRect(CInt(SWAppObj.Frame.GetHWnd), WindowRect)
            If positionTopOnly Then
                FormObj.Left = WindowRect.Left
                FormObj.Top = vMax(1)
            ElseIf positionFromTop Then
                FormObj.Top = WindowRect.Top + 30
                FormObj.Left = WindowRect.Left
            Else
                ' For example, a first box value of 250 gives Left = 240. A value of 5, or zero or
                ' less, falls back to the frame's left edge instead of a position near or below
                ' zero.
                If vMax(0) > 0 Then
                    If vMax(0) > 9 Then
                        FormObj.Left = vMax(0) - 10
                    Else
                        FormObj.Left = WindowRect.Left
                    End If
                Else
                    FormObj.Left = WindowRect.Left
                End If
                FormObj.Top = vMax(1)
            End If
        ElseIf Not FormObj Is Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If
    End Sub

    ''' <summary>
    ''' Computes the same kind of position as SetDialogPosition but returns it through xPos and
    ''' yPos. FrameLeft and FrameTop are used only when the frame is in the restored state; any
    ''' other frame state counts the frame's left edge as 0. Without an application object, the
    ''' result is (0, 30).
    ''' </summary>
    Sub GetDialogPosition(ByRef xPos As Integer, ByRef yPos As Integer, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        Dim vMax

        If Not SWAppObj Is Nothing Then
            vMax = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            If positionTopOnly Then
                If SWAppObj.FrameState = swWindowState_e.swWindowRestored Then
                    xPos = SWAppObj.FrameLeft
                Else
                    xPos = 0
                End If
                yPos = vMax(1)
            ElseIf positionFromTop Then
                If SWAppObj.FrameState = swWindowState_e.swWindowRestored Then
                    xPos = SWAppObj.FrameLeft
                    yPos = SWAppObj.FrameTop + 30
                Else
                    xPos = 0
                    yPos = 30
                End If
            Else
                ' For a restored frame, FrameLeft 100 with a first box value of 50 gives 40, which
                ' lies left of the frame, so xPos becomes 100. A box value of 300 gives 290.
                If vMax(0) > 0 Then
                    If SWAppObj.FrameState = swWindowState_e.swWindowRestored Then
                        If vMax(0) - 10 < SWAppObj.FrameLeft Then
                            xPos = SWAppObj.FrameLeft
                        Else
                            xPos = vMax(0) - 10
                        End If
                    Else
                        If vMax(0) > 9 Then
                            xPos = vMax(0) - 10
                        Else
                            xPos = 0
                        End If
                    End If
                Else
                    xPos = 0
                End If
                yPos = vMax(1)
            End If
        Else
            xPos = 0
            yPos = 30
        End If
    End Sub

    ''' <summary>
    ''' Filters keypresses for decimal text boxes. It appends the key and a trailing "1" to the
    ''' current text and lets the key through only if the result is numeric. The "1" lets a lone
    ''' trailing point pass, since "3." plus "1" is "3.1". The test always appends at the end,
    ''' whatever the caret position or selection.
    ''' </summary>
    Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        'Takes reference of windows keypress event on a windows textbox and ensures that
        'the only charchter input allowed is numbers
        'If negative numbers are allowed then it also allowed - sign if it is occuring before any other character
        Dim KeyAsciCode As Short
        KeyAsciCode = Asc(e.KeyChar)
        ' Backspace (code 8) is never filtered, so deletions always work.
        If KeyAsciCode <> 8 Then ' backspace
            ' A minus sign is accepted only when AllowNegative is set and the caret is at position
            ' 0. Without AllowNegative, the minus reaches the next branch, where code 45 is
            ' rejected explicitly.
            If KeyAsciCode = 45 And AllowNegative Then
                If oTxtBox.SelectionStart <> 0 Then KeyAsciCode = 0
            Else
                ' Codes 101 and 69 (e, E) are rejected outright because exponent text such as "1e1"
                ' passes IsNumeric.
                If Not IsNumeric(oTxtBox.Text & Chr(KeyAsciCode) & "1") Or KeyAsciCode = 101 Or KeyAsciCode = 69 Or KeyAsciCode = 45 Then
                    KeyAsciCode = 0
                End If
            End If
        End If
        ' Rejection replaces the character with Chr(0) and marks the event handled, so the control
        ' discards the keystroke.
        e.KeyChar = Chr(KeyAsciCode)
        If KeyAsciCode = 0 Then
            e.Handled = True
        End If
        Dim FirstChar As Integer
        FirstChar = oTxtBox.GetFirstCharIndexOfCurrentLine
    End Sub

    ''' <summary>
    ''' Differs from ProcessTextBoxForNumericValue in that a point (code 46) always passes the
    ''' numeric test. For example, "1.5" followed by "." is still allowed although "1.5.1" is not
    ''' numeric.
    ''' </summary>
    Sub ProcessTextBoxForNumericValueNew(ByRef oTxtBox As System.Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, nDecimal As Int32, Optional ByVal AllowNegative As Boolean = False)
        'Takes reference of windows keypress event on a windows textbox and ensures that
        'the only charchter input allowed is numbers
        'If negative numbers are allowed then it also allowed - sign if it is occuring before any other character
        Dim KeyAsciCode As Short
        KeyAsciCode = Asc(e.KeyChar)
        If KeyAsciCode <> 8 Then ' backspace
            If KeyAsciCode = 45 And AllowNegative Then
                If oTxtBox.SelectionStart <> 0 Then KeyAsciCode = 0
            Else
                If (Not IsNumeric(oTxtBox.Text & Chr(KeyAsciCode) & "1") Or KeyAsciCode = 101 Or KeyAsciCode = 69 Or KeyAsciCode = 45) And KeyAsciCode <> 46 Then
                    KeyAsciCode = 0
                End If


            End If
        End If
        e.KeyChar = Chr(KeyAsciCode)
        If KeyAsciCode = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Applies the same filter as ProcessTextBoxForNumericValue to a ComboBox's editable text. The
    ''' caret check for a minus sign uses the ComboBox's SelectionStart.
    ''' </summary>
    Sub ProcessComboBoxForNumericValue(ByRef ComboBox As System.Windows.Forms.ComboBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        'Takes reference of windows keypress event on a windows textbox and ensures that
        'the only charchter input allowed is numbers
        'If negative numbers are allowed then it also allowed - sign if it is occuring before any other character
        Dim KeyAsciCode As Short
        KeyAsciCode = Asc(e.KeyChar)
        If KeyAsciCode <> 8 Then ' backspace
            If KeyAsciCode = 45 And AllowNegative Then
                If ComboBox.SelectionStart <> 0 Then KeyAsciCode = 0
            Else
                If Not IsNumeric(ComboBox.Text & Chr(KeyAsciCode) & "1") Or KeyAsciCode = 101 Or KeyAsciCode = 69 Or KeyAsciCode = 45 Then
                    KeyAsciCode = 0
                End If
            End If
        End If
        e.KeyChar = Chr(KeyAsciCode)
        If KeyAsciCode = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Allows only digit characters and backspace. Char.IsNumber also accepts other Unicode numeric
    ''' characters besides 0 to 9. There is no support for a minus sign or a decimal point.
    ''' </summary>
    Sub ProcessTextBoxForIntegerValue(ByRef oTxtBox As Windows.Forms.TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        'Takes reference of windows keypress event on a windows textbox and ensures that
        'the only charchter input allowed is numbers
        'If negative numbers are allowed then it also allowed - sign if it is occuring before any other character
        Dim KeyAsciCode As Short
        KeyAsciCode = Asc(e.KeyChar)
        If KeyAsciCode <> 8 Then ' backspace
            If Char.IsNumber(e.KeyChar) = False Then
                KeyAsciCode = 0
            End If
        End If
        e.KeyChar = Chr(KeyAsciCode)
        If KeyAsciCode = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Orders names made of a text part and a number part so that numbers compare by value: "P10"
    ''' is greater than "P9", where a plain string comparison would give the opposite. Both names
    ''' are split by SplitToTextAndNumberPart, and text parts are compared upper-cased. Equal names
    ''' give False.
    ''' </summary>
    Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim Text1, Text1FP, Text1SP, Text2FP, Text2SP, Text2 As String
        IsGreaterInPosition = False
        Text1FP = "" : Text1SP = "" : Text2FP = "" : Text2SP = ""
        Text1 = "" : Text2 = ""
        SplitToTextAndNumberPart(StringToComapre, Text1FP, Text1SP)
        SplitToTextAndNumberPart(StringComapreWith, Text2FP, Text2SP)
        ' Names that start with a number compare by that number first. On a tie, the longer number
        ' text ranks higher, so "012A" is greater than "12A". Only after that are the trailing
        ' text parts compared.
        If IsNumeric(Text1FP) And IsNumeric(Text2FP) Then
            If CDbl(Text1FP) > CDbl(Text2FP) Then
                IsGreaterInPosition = True
            ElseIf CDbl(Text1FP) < CDbl(Text2FP) Then
                IsGreaterInPosition = False
            ElseIf CDbl(Text1FP) = CDbl(Text2FP) Then
                If Len(Text1FP) <> Len(Text2FP) Then
                    If Len(Text1FP) > Len(Text2FP) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(Text1SP) > UCase(Text2SP) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            End If
        ElseIf Not IsNumeric(Text1FP) And Not IsNumeric(Text2FP) Then
            If UCase(Text1FP) > UCase(Text2FP) Then
                IsGreaterInPosition = True
            ElseIf UCase(Text1FP) < UCase(Text2FP) Then
                IsGreaterInPosition = False
            ElseIf UCase(Text1FP) = UCase(Text2FP) Then
                If IsNumeric(Text1SP) And IsNumeric(Text2SP) Then
                    If Math.Abs(CDbl(Text1SP)) > Math.Abs(CDbl(Text2SP)) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                Else
                    If UCase(Text1SP) > UCase(Text2SP) Then
                        IsGreaterInPosition = True
                    Else
                        IsGreaterInPosition = False
                    End If
                End If
            End If
        Else
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsGreaterInPosition = True
            Else
                IsGreaterInPosition = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits a trimmed name at the boundary between text and number. A fully numeric string goes
    ''' entirely into FirstPart. A name starting with a digit puts its longest numeric prefix in
    ''' FirstPart ("12AB" gives "12" and "AB"). A name ending with a digit puts its longest numeric
    ''' suffix in SecondPart ("AB12" gives "AB" and "12"). Otherwise the whole string is FirstPart.
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim j, i As Integer
        Dim ContainNumber As Boolean
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        j = Len(TextToSplit)
        ContainNumber = False

        If IsNumeric(TextToSplit) Then ' if it is only a number type
            FirstPart = TextToSplit
            Exit Sub
        End If

        If IsNumeric(Left(TextToSplit, 1)) = True Then 'if # as first charachetr

            ' The loop does not stop at the first failure but keeps the last i whose prefix is
            ' numeric. "1A2" therefore yields "1" and "A2", because "1A" and "1A2" both fail.
            For i = 1 To j
                If IsNumeric(Left(TextToSplit, i)) Then
                    FirstPart = Left(TextToSplit, i)
                    SecondPart = Right(TextToSplit, j - i)
                End If
            Next i

        ElseIf IsNumeric(Right(TextToSplit, 1)) = True Then 'if # as Last charachter

            For i = 1 To j
                ' Growing the suffix one character at a time can take in a sign, so "P-12" gives
                ' "P" and "-12". IsGreaterInPosition compares such tails by absolute value.
                If IsNumeric(Right(TextToSplit, i)) Then
                    SecondPart = Right(TextToSplit, i)
                    FirstPart = Left(TextToSplit, j - i)
                End If
            Next i

        Else ' if no # in string
            FirstPart = TextToSplit
        End If

    End Sub
    ''' <summary>
    ''' Maps a face normal lying exactly along a model axis, within 1e-6, to a side letter. +X is E,
    ''' -X is D, +Y is A, -Y is C, +Z is B and -Z is F. A tilted face, or a Nothing face, gives "".
    ''' </summary>
    Function DecideActualFaceSide(ByVal InputFace As Face2) As String
        Dim vParam As Object
        On Error Resume Next
        If Not InputFace Is Nothing Then
            vParam = InputFace.Normal
            If Math.Abs(vParam(0) - 1) < 0.000001 Then
                DecideActualFaceSide = "E"
            ElseIf Math.Abs(vParam(0) + 1) < 0.000001 Then
                DecideActualFaceSide = "D"
            ElseIf Math.Abs(vParam(1) - 1) < 0.000001 Then
                DecideActualFaceSide = "A"
            ElseIf Math.Abs(vParam(1) + 1) < 0.000001 Then
                DecideActualFaceSide = "C"
            ElseIf Math.Abs(vParam(2) - 1) < 0.000001 Then
                DecideActualFaceSide = "B"
            ElseIf Math.Abs(vParam(2) + 1) < 0.000001 Then
                DecideActualFaceSide = "F"
            Else
                DecideActualFaceSide = ""
            End If
        Else
            DecideActualFaceSide = ""
        End If
    End Function
    ''' <summary>
    ''' Classifies a face by the dominant direction of its normal, using 0.707 (about cos 45
    ''' degrees) as the threshold and the same letters as DecideActualFaceSide. Checks run in the
    ''' order +Y, +Z, +X, -X, -Z, -Y, so (0.6, 0.8, 0) is A. A normal with no component beyond 0.707
    ''' in magnitude, such as (0.6, 0.6, 0.53), gives "".
    ''' </summary>
    Function DecideFaceSide(ByVal InputFace As Face2) As String
        Dim vParam As Object
        On Error Resume Next
        If Not InputFace Is Nothing Then
            vParam = InputFace.Normal
            If vParam(1) > 0.707 Then 'up
                DecideFaceSide = "A"
            ElseIf vParam(2) > 0.707 Then 'Front
                DecideFaceSide = "B"
            ElseIf vParam(0) > 0.707 Then 'Right
                DecideFaceSide = "E"
            ElseIf vParam(0) < -0.707 Then 'Left
                DecideFaceSide = "D"
            ElseIf vParam(2) < -0.707 Then 'opp
                DecideFaceSide = "F"
            ElseIf vParam(1) < -0.707 Then 'down
                DecideFaceSide = "C"
            Else
                DecideFaceSide = ""
            End If
        Else
            DecideFaceSide = ""
        End If
    End Function
    ''' <summary>
    ''' Applies the DecideFaceSide thresholds and check order to a reference plane. Elements 6, 7
    ''' and 8 of GetRefPlaneParams are read as the X, Y and Z components.
    ''' </summary>
    Function DecideFaceSideFromRefPlane(ByVal InputFace As RefPlane) As String
        Dim vParam As Object
        On Error Resume Next
        If Not InputFace Is Nothing Then
            vParam = InputFace.GetRefPlaneParams
            If vParam(7) > 0.707 Then 'up
                DecideFaceSideFromRefPlane = "A"
            ElseIf vParam(8) > 0.707 Then 'Front
                DecideFaceSideFromRefPlane = "B"
            ElseIf vParam(6) > 0.707 Then 'Right
                DecideFaceSideFromRefPlane = "E"
            ElseIf vParam(6) < -0.707 Then 'Left
                DecideFaceSideFromRefPlane = "D"
            ElseIf vParam(8) < -0.707 Then 'opp
                DecideFaceSideFromRefPlane = "F"
            ElseIf vParam(7) < -0.707 Then 'down
                DecideFaceSideFromRefPlane = "C"
            Else
                DecideFaceSideFromRefPlane = ""
            End If
        Else
            DecideFaceSideFromRefPlane = ""
        End If
    End Function

    ''' <summary>
    ''' Tests a side letter against a bit mask where A is 1, B is 2, C is 4, D is 8, E is 16 and F
    ''' is 32. A mask of 0 or less, a mask of 63 or more, and a blank letter all count as preferred.
    ''' Each step checks the highest remaining bit and strips it with Mod before moving down.
    ''' </summary>
    Function IsOnPreferredFace(ByVal faceName As String, ByVal intPreferredFaces As Integer) As Boolean
        If intPreferredFaces <= 0 Then
            IsOnPreferredFace = True
            Exit Function
        End If

        If intPreferredFaces >= 63 Then
            IsOnPreferredFace = True
            Exit Function
        End If

        If faceName.Trim = String.Empty Then
            IsOnPreferredFace = True
            Exit Function
        End If


        ' Take mask 10 (B plus D). For "D", Mod 32 and Mod 16 leave 10, and 10 >= 8 matches. For
        ' "C", the 8 bit is stripped, leaving 2, which is below 4, so C fails and the result is
        ' False. For "B", the remaining 2 matches.
        If intPreferredFaces >= 32 And faceName = "F" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 32
        End If

        If intPreferredFaces >= 16 And faceName = "E" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 16
        End If

        If intPreferredFaces >= 8 And faceName = "D" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 8
        End If

        If intPreferredFaces >= 4 And faceName = "C" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 4
        End If

        If intPreferredFaces >= 2 And faceName = "B" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 2
        End If

        If intPreferredFaces = 1 And faceName = "A" Then
            IsOnPreferredFace = True
            Exit Function
        Else
            intPreferredFaces = intPreferredFaces Mod 2
        End If
        IsOnPreferredFace = False


    End Function


    ''' <summary>
    ''' Derives the side letter with DecideFaceSide before testing the mask. A tilted face gets ""
    ''' and is therefore treated as preferred.
    ''' </summary>
    Function IsOnPreferredFace(ByVal oFace As Face2, ByVal intPreferredFaces As Integer) As Boolean
        Dim faceName As String
        faceName = DecideFaceSide(oFace)

        IsOnPreferredFace = IsOnPreferredFace(faceName, intPreferredFaces)

    End Function

    ''' <summary>
    ''' Turns the same six-bit mask into a comma-separated list of localised side names. Bits are
    ''' read from 32 down to 1, and each new name goes in front, so the list always reads Top,
    ''' Front, Bottom, Left, Right, Back. Mask 37 (32+4+1) gives the Top, Bottom and Back resource
    ''' strings in that order. A mask of 0 gives "".
    ''' </summary>
    Function PreferredFaces(ByVal intFaces As Integer) As String
        Dim strFaces As String
        Dim oRes As New VestLocalization.ResManager
        strFaces = String.Empty

        If intFaces >= 32 Then
            strFaces = oRes.GetString("Back")
            intFaces = intFaces Mod 32
        End If

        If intFaces >= 16 Then
            If strFaces = String.Empty Then
                strFaces = oRes.GetString("Right")
            Else
                strFaces = oRes.GetString("Right") + ", " + strFaces
            End If
            intFaces = intFaces Mod 16
        End If
        If intFaces >= 8 Then
            If strFaces = String.Empty Then
                strFaces = oRes.GetString("Left")
            Else
                strFaces = oRes.GetString("Left") + ", " + strFaces
            End If
            intFaces = intFaces Mod 8
        End If
        If intFaces >= 4 Then
            If strFaces = String.Empty Then
                strFaces = oRes.GetString("Bottom")
            Else
                strFaces = oRes.GetString("Bottom") + ", " + strFaces
            End If
            intFaces = intFaces Mod 4
        End If
        If intFaces >= 2 Then
            If strFaces = String.Empty Then
                strFaces = oRes.GetString("Front")
            Else
                strFaces = oRes.GetString("Front") + ", " + strFaces
            End If
            intFaces = intFaces Mod 2
        End If
        If intFaces >= 1 Then
            If strFaces = String.Empty Then
                strFaces = oRes.GetString("Top")
            Else
                strFaces = oRes.GetString("Top") + ", " + strFaces
            End If
            intFaces = intFaces Mod 1
        End If

        oRes = Nothing
        PreferredFaces = strFaces
    End Function

    ''' <summary>
    ''' Ranks one port of a cavity; lower numbers are stronger. VB's And binds tighter than Or, so
    ''' the first test reads: type "Port", or type "DH" with IsFootPrint, and in either case Free6
    ''' not "1"; such ports get 1. A CV port gets 1 when its diameter is 0 and 0 otherwise. Any
    ''' other cavity uses the port's own rank when positive, else 3.
    ''' </summary>
    Function GetCavityRank(ByVal oCavity As VESTReadCavityData965.Extensions.classes.CavityData, ByVal PortIndex As Integer) As Integer
        If (UCase(oCavity.CavityType) = UCase("Port") Or UCase(oCavity.CavityType) = UCase("DH") And oCavity.IsFootPrint = True) And oCavity.Free6 <> "1" Then
            GetCavityRank = 1
        ElseIf UCase(oCavity.CavityType) = UCase("CV") Then
            If CDbl(oCavity.GetPortDiameter(CShort(PortIndex))) = 0 Then
                GetCavityRank = 1
            Else
                GetCavityRank = 0
            End If
        Else
            If oCavity.GetPortRank(CShort(PortIndex)) > 0 Then
                GetCavityRank = oCavity.GetPortRank(CShort(PortIndex))
            Else
                GetCavityRank = 3
            End If
        End If
    End Function

    ''' <summary>
    ''' Computes flow velocity for a port whose diameter is 0, using the cavity's drill diameter.
    ''' Ports with a diameter, and zero or negative flow, return 0. The result is rounded to three
    ''' decimals. Metric example: flow 60 with a 10 mm drill gives a 5 mm radius, 78.54 mm² or
    ''' 7.854e-5 m², a flow of 0.001 m³/s and 12.732 m/s.
    ''' </summary>
    Function Velocity(ByVal oCavity As VESTReadCavityData965.Extensions.classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double
        Dim ND, QN, DN As Double
        If CDbl(oCavity.GetPortDiameter(CShort(PortIndex))) = 0 Then
            QN = oCavity.GetPortFlow(CShort(PortIndex))
            If QN <= 0 Then Velocity = 0 : Exit Function
            DN = CDbl(oCavity.GetDrillDia) / 2

            ' The drill size is brought to inches, the flow is scaled by the factor, and the area
            ' in square inches is divided by 144 to give square feet. Example: flow 10 with a 0.5
            ' inch drill gives 0.19635 in² or 0.0013635 ft², a scaled flow of 0.022280, and 16.340
            ' ft/s.
            If UnitImp Then '"gpm", "ft/s" or "ft2"
                If PartUnit = swLengthUnit_e.swMM Then DN /= 25.4
                'lpm to gpm
                QN *= 0.00222800926666667
                ND = QN / (PI * (DN * DN) / 144)
                Velocity = Math.Round(ND, 3)
            Else
                ' The drill size is brought to millimetres. Dividing by 1000 * 1000 turns mm² into
                ' m², and the factor 1/60000 is the ratio of litres per minute to cubic metres per
                ' second.
                If PartUnit = swLengthUnit_e.swINCHES Then DN *= 25.4
                'lpm to m3/s
                QN *= 0.0000166666666666667
                ND = QN / ((PI * (DN * DN)) / (1000 * 1000))
                Velocity = Math.Round(ND, 3)
            End If
        Else
            Velocity = 0
        End If

    End Function
    ''' <summary>
    ''' Applies the same velocity formula as Velocity but takes diameter and flow directly instead
    ''' of reading cavity data; zero or negative flow gives 0. The metric factor here is rounded to
    ''' 0.00001666667, so results can differ slightly from Velocity before the three-decimal
    ''' rounding.
    ''' </summary>
    Function VelocityFromDiaFlow(ByVal Diameter As Double, ByVal Flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double
        Dim ND, DN As Double
        If Flow <= 0 Then VelocityFromDiaFlow = 0 : Exit Function
        DN = Diameter / 2

        If UnitImp Then '"gpm", "ft/s" or "ft2"
            If PartUnit = swLengthUnit_e.swMM Then DN /= 25.4
            'lpm to gpm
            Flow *= 0.00222800926666667
            ND = Flow / (PI * (DN * DN) / 144)
            VelocityFromDiaFlow = Math.Round(ND, 3)
        Else
            If PartUnit = swLengthUnit_e.swINCHES Then DN *= 25.4
            'lpm to m3/s
            Flow *= 0.00001666667
            ND = Flow / ((PI * (DN * DN)) / (1000 * 1000))
            VelocityFromDiaFlow = Math.Round(ND, 3)
        End If

    End Function


    ''' <summary>
    ''' Keeps the stronger (lower) of the two connected cavities' ranks and maps it: 0 becomes 1, 1
    ''' becomes 2, and 2 or more becomes 3. Flow and strType come from the first cavity's port and
    ''' are replaced by the second's under the test below. Most reads are wrapped so that a failure
    ''' leaves the earlier value in place.
    ''' </summary>
    Function GetNewCavityRank(ByVal oConnectingCavity1 As VESTReadCavityData965.Extensions.classes.CavityData, ByVal Port1Index As Integer, ByVal oConnectingCavity2 As VESTReadCavityData965.Extensions.classes.CavityData, ByVal Port2Index As Integer, ByRef Flow As Double, ByRef strType As String) As Integer
        'Function to decide which cavity to be taken as primary port. Rank 1 always returned if an Orifice in the connection chain.
        'Else passes back cavity rank or in case of cavities with type = Type Flow[Ranking precedence: Bottom Port[VR=1, ORF=3] > meets at a DH cavity[when DH is not port source ORF/VR]
        GetNewCavityRank = 3
        If Not oConnectingCavity1 Is Nothing Then
            Try
                GetNewCavityRank = GetCavityRank(oConnectingCavity1, Port1Index)
            Catch exp As Exception
            End Try
            Try
                Flow = oConnectingCavity1.GetPortFlow(CShort(Port1Index))
            Catch exp As Exception
            End Try
            Try
                strType = oConnectingCavity1.GetPortType(CShort(Port1Index))
            Catch exp As Exception
            End Try
        End If
        If Not oConnectingCavity2 Is Nothing Then
            ' For example, a CV port with a diameter ranks 0 and a Port-type cavity ranks 1. The
            ' minimum, 0, is kept, and the function returns 1.
            If GetNewCavityRank > GetCavityRank(oConnectingCavity2, Port2Index) Then
                GetNewCavityRank = GetCavityRank(oConnectingCavity2, Port2Index)
            End If
            Try
                ' And binds before Or, so this reads (flow2 < Flow and flow2 > 0) or Flow = 0.
                ' With flows 20 and 15, the 15 and its port type are taken; with 20 and 0, the 20
                ' stays.
                If oConnectingCavity2.GetPortFlow(CShort(Port2Index)) < Flow And oConnectingCavity2.GetPortFlow(CShort(Port2Index)) > 0 Or Flow = 0 Then
                    Flow = oConnectingCavity2.GetPortFlow(CShort(Port2Index))
                    strType = oConnectingCavity2.GetPortType(CShort(Port2Index))
                End If
            Catch exp As Exception
            End Try
        End If
        If GetNewCavityRank >= 2 Then
            GetNewCavityRank = 3
        Else
            GetNewCavityRank += 1
        End If
    End Function


    ''' <summary>
    ''' Reads the port's flow and sizes a cross drill for the given target velocity. Zero or
    ''' negative flow gives 0.
    ''' </summary>
    Function GetXDrillDiaFromNominalVelocity(ByVal oCavity As VESTReadCavityData965.Extensions.classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal NominalVelocity As Double) As Double
        Dim Flow As Double
        Flow = oCavity.GetPortFlow(CShort(PortIndex))
        If Flow <= 0 Then GetXDrillDiaFromNominalVelocity = 0 : Exit Function
        GetXDrillDiaFromNominalVelocity = GetXDrillDiaFromVelocity(Flow, PartUnit, UnitImp, NominalVelocity)
    End Function

    ''' <summary>
    ''' Inverts the velocity formulas. Area is flow divided by velocity; the radius is the square
    ''' root of area over pi, in inches or millimetres, then converted to the part unit. The
    ''' diameter is twice the radius, rounded to three decimals. Metric example: flow 60 at 12.732
    ''' m/s gives a 5 mm radius and returns 10, or 0.394 in an inch part.
    ''' </summary>
    Function GetXDrillDiaFromVelocity(ByVal flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal Velocity As Double) As Double
        Dim Area As Double
        Dim DN As Double
        If flow <= 0 Then GetXDrillDiaFromVelocity = 0 : Exit Function

        If UnitImp Then
            'lpm to gpm
            flow *= 0.00222800926666667
            Area = flow / Velocity
            'm^2 to in^2
            DN = System.Math.Sqrt(Area * 144 / PI)
            If PartUnit = swLengthUnit_e.swMM Then DN *= 25.4
        Else
            'lpm to m3/s
            flow *= 0.00001666667
            Area = flow / Velocity
            'm^2 to mm^2
            DN = System.Math.Sqrt(Area * 1000 * 1000 / PI)
            If PartUnit = swLengthUnit_e.swINCHES Then DN /= 25.4
        End If
        GetXDrillDiaFromVelocity = Math.Round(DN * 2, 3)
    End Function

    ''' <summary>
    ''' Parses a decimal, a fraction or a hyphenated mixed number. "1-1/2" gives (1 × 2 + 1) / 2 =
    ''' 1.5 and "3/4" gives 0.75. Empty or Nothing input gives 0, as does any text that fits none of
    ''' these forms. Leading spaces are removed, and IsNumeric text such as "-3" goes straight to
    ''' CDbl.
    ''' </summary>
    Function CDouble(ByVal Value As String) As Double
        Dim A As String
        Dim B, C, S(), strInput As String
        If Value Is Nothing Then Value = String.Empty
        strInput = LTrim(Value)
        If strInput = "" Then
            CDouble = 0
            Exit Function
        Else
            If IsNumeric(strInput) Then
                CDouble = CDbl(strInput)
            Else
                ' A single hyphen marks a mixed number, so the text splits into a whole part and a
                ' fraction. A leading hyphen also splits, so "-1/2" gives an empty whole part and
                ' returns 0. Two or more hyphens fall through to the slash-only branch.
                S = Split(strInput, "-")
                If UBound(S) = 1 Then
                    If Not IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                        Exit Function
                    ElseIf IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                        A = Trim(S(0))
                        S = Split(S(1), "/")
                        If UBound(S) = 1 Then
                            If Not IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                                CDouble = 0
                            ElseIf IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                                CDouble = 0
                            ElseIf Not IsNumeric(S(0)) And IsNumeric(S(1)) Then
                                CDouble = 0
                            ElseIf IsNumeric(S(0)) And IsNumeric(S(1)) Then
                                B = Trim(S(0))
                                C = Trim(S(1))
                                CDouble = (CDbl(A) * CDbl(C) + CDbl(B)) / CDbl(C)
                            End If
                        Else
                            CDouble = 0
                        End If
                    ElseIf Not IsNumeric(S(0)) And IsNumeric(S(1)) Then
                        CDouble = 0
                    ElseIf IsNumeric(S(0)) And IsNumeric(S(1)) Then
                        CDouble = 0
                    End If
                Else
                    S = Split(strInput, "/")
                    If UBound(S) = 1 Then
                        If Not IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                            CDouble = 0
                        ElseIf IsNumeric(S(0)) And Not IsNumeric(S(1)) Then
                            CDouble = 0
                        ElseIf Not IsNumeric(S(0)) And IsNumeric(S(1)) Then
                            CDouble = 0
                        ElseIf IsNumeric(S(0)) And IsNumeric(S(1)) Then
                            A = Trim(S(0))
                            B = Trim(S(1))
                            CDouble = CDbl(A) / CDbl(B)
                        End If
                    Else
                        CDouble = 0
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Upper-cases with a fixed culture object rather than the thread's current culture. Nothing,
    ''' empty and whitespace-only input all return "".
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Not Input.Trim = "" Then
                UCaseN = Input.ToUpper(New System.Globalization.CultureInfo(1))
            Else
                UCaseN = ""
            End If
        Else
            UCaseN = ""
        End If
    End Function
    ''' <summary>
    ''' Lower-cases with the same fixed culture and returns "" for the same inputs.
    ''' </summary>
    Public Function LCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Not Input.Trim = "" Then
                LCaseN = Input.ToLower(New System.Globalization.CultureInfo(1))
            Else
                LCaseN = ""
            End If
        Else
            LCaseN = ""
        End If
    End Function
    ''' <summary>
    ''' Reports whether the part holds the block attribute feature looked up by name. A lookup that
    ''' throws counts as absent.
    ''' </summary>
    Function isManifoldBlockSketchExist(ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
        Dim FeatureObj As SolidWorks.Interop.sldworks.Feature = Nothing
        Try
            FeatureObj = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
        Catch exp As Exception
        End Try
        If FeatureObj Is Nothing Then
            isManifoldBlockSketchExist = False
        Else
            isManifoldBlockSketchExist = True
        End If
        FeatureObj = Nothing


    End Function

    ''' <summary>
    ''' Moves every undercut attached to the given cavity along the cavity axis by
    ''' DeltaSpotfaceDepth. It reads the part's undercut ID list and resolves each ID to a feature.
    ''' It acts only where the stored parent ID equals this cavity's feature ID and the stored
    ''' entity type, upper-cased, equals "UNDERCUT". Errors are not caught here.
    ''' </summary>
    Function MovedAttachedUnderCut(ByVal swApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal CavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal DeltaSpotfaceDepth As Double) As Boolean
        Dim UndercutData() As String
        ' An empty list splits into a single empty entry, which GetFeature turns into Nothing, so
        ' the loop body is skipped.
        Dim strFeatureID As String = GetStoredVirtualPartAttribute(swApp, oPartDoc, ATTB_VESTVIRTUALUNDERCUTS)
        UndercutData = strFeatureID.Split(";")
        Dim MathUtil As MathUtility = swApp.GetMathUtility
        Dim i As Int16
        Dim UCFeat As Feature
        Dim ParentId As String
        Dim UCType As String
        Dim AxisVector As MathVector
        Dim NormalVector As MathVector
        Dim UCCenterPoint As MathPoint
        Dim NewUCCenterPoint As MathPoint
        Dim UnderCutDataClass As VESTReadCavityData965.Extensions.classes.CavityData

        For i = LBound(UndercutData) To UBound(UndercutData)
            UCFeat = GetFeature(UndercutData(i), oPartDoc)
            If Not UCFeat Is Nothing Then
                ParentId = GetStoredVirtualCavAttribute(swApp, oPartDoc, UCFeat, ATTB_PARENTFEATUREID)
                ' Feature IDs are compared as upper-cased text because the parent ID is stored as
                ' a string parameter.
                If ParentId.ToUpper = CavityData.swFeature.GetID.ToString.ToUpper Then
                    UCType = GetStoredVirtualCavAttribute(swApp, oPartDoc, UCFeat, ATTB_ENTITYTYPE)
                    If UCType.ToUpper = VirtualEntityType.UnderCut.ToString.ToUpper Then
                        ' The axis is normalised so the scaled vector has a length of exactly
                        ' DeltaSpotfaceDepth. With axis (0, 0, 2) and a delta of 0.002, the centre
                        ' moves by (0, 0, 0.002).
                        CavityData.CavityAxis(AxisVector)
                        NormalVector = AxisVector.Normalise
                        ' A new CavityData wraps the undercut feature so that its centre can be
                        ' read in model coordinates and then moved with MoveCavity.
                        UnderCutDataClass = New VESTReadCavityData965.Extensions.classes.CavityData(swApp, UCFeat, oPartDoc)
                        UnderCutDataClass.CavityCenterModelCord(UCCenterPoint)

                        NewUCCenterPoint = UCCenterPoint.AddVector(NormalVector.Scale(DeltaSpotfaceDepth))
                        UnderCutDataClass.MoveCavity(NewUCCenterPoint)
                        UnderCutDataClass = Nothing
                    End If
                End If
            End If
        Next
        ' The function returns False however many undercuts were moved.
        MovedAttachedUnderCut = False
    End Function
    ''' <summary>
    ''' Resolves a numeric ID string through PartDoc.FeatureById. Empty entries, such as those
    ''' produced by a trailing ";", and non-numeric text return Nothing without calling the API. The
    ''' document must be a part, because it is cast to PartDoc.
    ''' </summary>
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As Feature
        Dim FeatureFromID As Feature
        If (FeatureID.Trim <> "") Then
            If IsNumeric(FeatureID) Then
                FeatureFromID = CType(oPartDoc, PartDoc).FeatureById(FeatureID)
                If Not FeatureFromID Is Nothing Then
                    Return FeatureFromID
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Finds which port of a parent cavity an undercut overlaps, given the undercut's start depth
    ''' and height; -1 means no match. With ValueIsInInternalUnits, both values are first converted
    ''' from internal units to inches and rounded to six decimals. A CV tests its ports in order and
    ''' the first hit wins. A PORT cavity tests its insertion depth, and a DH always answers 1.
    ''' </summary>
    Function GetParentCavityPortIndexForUC(ByVal ParentCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False) As Int16
        Dim PortIndex As Int16 = -1
        Dim UtilObj As New VESTReadCavityData965.Extensions.classes.Utility
        Dim i As Int16
        If ValueIsInInternalUnits Then
            UCDepth = Math.Round(UtilObj.GetValueFromInternalUnit(UCDepth, swLengthUnit_e.swINCHES), 6)
            UCHeight = Math.Round(UtilObj.GetValueFromInternalUnit(UCHeight, swLengthUnit_e.swINCHES), 6)
        End If
        If ParentCavityData.CavityType.ToUpper = "CV".ToUpper Then
            For i = 1 To CType(ParentCavityData.NumberOfPorts, Int16)
                If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(i)) <> 0 Then
                    Dim PortTop As Double
                    Dim PortBottom As Double
                    ' A port with a diameter spans a band from depth minus half the diameter to
                    ' depth plus half. Depth 1.0 and diameter 0.5 give 0.75 to 1.25. An undercut
                    ' at 0.6 with height 0.3 ends at 0.9, inside the band, so it matches. One from
                    ' 0.5 to 1.5 covers the whole band and matches through the second test.
                    PortBottom = CDbl(ParentCavityData.GetPortDepth(i)) - EvaluateToDoubleT(CStr(CDbl(ParentCavityData.GetPortDiameter(i)) / 2))
                    PortTop = CDbl(ParentCavityData.GetPortDepth(i)) + EvaluateToDoubleT(CStr(CDbl(ParentCavityData.GetPortDiameter(i)) / 2))
                    If (UCDepth >= PortBottom And UCDepth <= PortTop) Or (UCDepth + UCHeight >= PortBottom And UCDepth + UCHeight <= PortTop) Then
                        PortIndex = i : Exit For
                    ElseIf UCDepth <= PortBottom And UCDepth + UCHeight >= PortTop Then
                        PortIndex = i : Exit For
                    End If
                Else 'Orifice/susction port
                    ' A port without a diameter is treated as a single depth. It matches when that
                    ' depth is at most the undercut's start, or when the undercut's start plus
                    ' height exceeds it.
                    Dim PortDepth As Double
                    PortDepth = CDbl(ParentCavityData.GetPortDepth(i))
                    If PortDepth <= UCDepth Or UCDepth + UCHeight > PortDepth Then
                        PortIndex = i : Exit For
                    End If
                End If
            Next i
        ElseIf ParentCavityData.CavityType.ToUpper = "PORT".ToUpper Then
            Dim InsertionDepth As Double
            InsertionDepth = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If InsertionDepth <= UCDepth Or UCDepth + UCHeight > InsertionDepth Then
                PortIndex = 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpper = "DH".ToUpper Then
            PortIndex = 1
        End If
        Return PortIndex
    End Function

    ''' <summary>
    ''' Returns a 180-degree correction only when both AngleAlpha and AngleBeta are positive, and 0
    ''' otherwise.
    ''' </summary>
    Function GetAlphaAngleCorrectonValue(ByVal ParentCavity As VESTReadCavityData965.Extensions.classes.CavityData) As Double
        If CDbl(ParentCavity.AngleBeta) > 0 And CDbl(ParentCavity.AngleAlpha) > 0 Then
            Return 180
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Looks for the feature named "VESTNETCOLOR" plus the net name and reads that feature's
    ''' "VESTNETCOLOR" parameter. A missing feature gives False. A non-empty parameter value gives
    ''' True.
    ''' </summary>
    Function NetNameUsedInManifold(ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal NetName As String) As Boolean
        Dim Param As SolidWorks.Interop.sldworks.Parameter
        Dim Attb As SolidWorks.Interop.sldworks.Attribute
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        oFeature = oPartDoc.FeatureByName("VESTNETCOLOR" & NetName)
        If oFeature Is Nothing Then
            Return False
        End If

        Attb = oFeature.GetSpecificFeature2
        Param = Attb.GetParameter("VESTNETCOLOR")

        If Not Param.GetStringValue = String.Empty Then
            NetNameUsedInManifold = True
            Exit Function
        End If
        NetNameUsedInManifold = False


    End Function
    ''' <summary>
    ''' Performs the same check as NetNameUsedInManifold, but on success rewrites NetName with the
    ''' stored value cut at its first "V". A stored "N3V2" reaches the caller as "N3". When the
    ''' result is False, the name is left unchanged.
    ''' </summary>
    Function NetNameUsedInManifoldforReplaceNet(ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByRef NetName As String) As Boolean

        Dim Param As SolidWorks.Interop.sldworks.Parameter
        Dim Attb As SolidWorks.Interop.sldworks.Attribute
        Dim oFeature As SolidWorks.Interop.sldworks.Feature
        oFeature = oPartDoc.FeatureByName("VESTNETCOLOR" & NetName)
        Dim v As Object
        If oFeature Is Nothing Then
            Return False
        End If

        Attb = oFeature.GetSpecificFeature2
        Param = Attb.GetParameter("VESTNETCOLOR")

        If Not Param.GetStringValue = String.Empty Then
            NetName = Param.GetStringValue
            v = NetName.Split("V")
            NetName = v(0)
            NetNameUsedInManifoldforReplaceNet = True
            Exit Function
        End If
        NetNameUsedInManifoldforReplaceNet = False
    End Function

    ''' <summary>
    ''' Returns True, with a message in ErrorMsg, when ports of type CurPortType may not join a net
    ''' of type NetType; otherwise the result stays False. Matching types never conflict, and all
    ''' comparisons ignore case.
    ''' </summary>
    Function ValidationForNetType(ByVal CurPortType As String, ByVal CurNetname As String, ByRef ErrorMsg As String, ByVal NetType As String) As Boolean
        If CurNetname.Trim Is String.Empty Then
            Exit Function
        End If
        If CurPortType.Trim Is String.Empty Then
            Exit Function
        End If
        If NetType.Trim Is String.Empty Then
            Exit Function
        End If
        If NetType.ToLower = CurPortType.ToLower Then
            Exit Function
        End If
        ' Conflict table: a Suction net rejects every other port type, and Pilot rejects Suction.
        ' Pressure rejects Tank, Drain and Suction, while Drain and Tank both reject Pressure and
        ' Suction. Net types not listed accept every port type.
        Select Case NetType.ToLower
            Case "Suction".ToLower
                ' StrConv with vbProperCase capitalises the net type for the message, so "suction"
                ' reads "Suction".
                ErrorMsg = CurNetname & " contains " & StrConv(NetType, vbProperCase) & " type ports."
                Return True
            Case "Pilot".ToLower
                If CurPortType.ToLower = "Suction".ToLower Then
                    ErrorMsg = CurNetname & " contains " & StrConv(NetType, vbProperCase) & " type ports."
                    Return True
                End If
            Case "Pressure".ToLower
                If CurPortType.ToLower = "Tank".ToLower Or CurPortType.ToLower = "Drain".ToLower Or CurPortType.ToLower = "Suction".ToLower Then
                    ErrorMsg = CurNetname & " contains " & StrConv(NetType, vbProperCase) & " type ports."
                    Return True
                End If
            Case "Drain".ToLower
                If CurPortType.ToLower = "Pressure".ToLower Or CurPortType.ToLower = "Suction".ToLower Then
                    ErrorMsg = CurNetname & " contains " & StrConv(NetType, vbProperCase) & " type ports."
                    Return True
                End If
            Case "Tank".ToLower
                If CurPortType.ToLower = "Pressure".ToLower Or CurPortType.ToLower = "Suction".ToLower Then
                    ErrorMsg = CurNetname & " contains " & StrConv(NetType, vbProperCase) & " type ports."
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Upgrades a net's recorded port type when a port of a stronger type joins it, returning True
    ''' when PortTypeOfNet changed. Suction, Tank and Pressure nets are never changed. A Pilot net
    ''' takes the port's type when it is Pressure, Tank or Drain. A Drain net becomes Tank when a
    ''' Tank port joins.
    ''' </summary>
    Function CheckMisMatchInNet(ByVal CurCavityPortType As String, ByRef PortTypeOfNet As String) As Boolean
        Select Case PortTypeOfNet.ToLower
            Case "Suction".ToLower
            Case "Tank".ToLower
            Case "Pilot".ToLower
                If CurCavityPortType.ToLower = "Pressure".ToLower Or CurCavityPortType.ToLower = "Tank".ToLower Or CurCavityPortType.ToLower = "Drain".ToLower Then
                    ' The new value is stored in lower case here, while the Drain case stores
                    ' "Tank" capitalised. Comparisons in this module use ToLower, so either form
                    ' matches later.
                    PortTypeOfNet = CurCavityPortType.ToLower
                    Return True
                End If
            Case "pressure".ToLower
            Case "Drain".ToLower
                If CurCavityPortType.ToLower = "Tank".ToLower Then
                    PortTypeOfNet = "Tank"
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Reads a pressure text and returns its value in the part's unit, rounded to two decimals,
    ''' passing that unit back in CurrentUnit. It accepts a bare number, "value unit" with one
    ''' space, and the older "value;unit". Units are compared case-sensitively, and any difference
    ''' is converted with Utility.ConvertPressureValue. Empty text gives 0.
    ''' </summary>
    Function ConvertPressureToCurrentUnit(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByVal PValue As String, ByRef CurrentUnit As String, ByVal SchematicUsed As Boolean, ByVal SchematicUnit As String) As Double
        Dim PValueUnit() As String
        Dim d As String = PValue.Trim
        Dim PressureVal As Double
        Dim oModel As SolidWorks.Interop.sldworks.ModelDoc2 = oApp.ActiveDoc
        Dim PPUnit As String = GetpartPressureUnit(oApp, oModel).Trim
        If d = "" Then
            PressureVal = 0
            CurrentUnit = PPUnit
        Else
            Dim strPressureUnit As String
            Dim ValueStr As String
            If IsNumeric(d) Then
                ' A bare number carries no unit. When a schematic is used, an INCH schematic means
                ' psi and any other means bar. Without a schematic, the number is taken to be in
                ' the part's unit already.
                If SchematicUsed Then
                    If SchematicUnit.ToUpper.Trim = "INCH".ToUpper Then
                        strPressureUnit = "psi"
                    Else
                        strPressureUnit = "bar"
                    End If
                    If strPressureUnit = PPUnit Then
                        CurrentUnit = strPressureUnit
                        PressureVal = CDbl(d)
                    Else
                        CurrentUnit = PPUnit
                        Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                        PressureVal = Util.ConvertPressureValue(CDbl(d), strPressureUnit, PPUnit)
                        Util = Nothing
                    End If
                Else
                    CurrentUnit = PPUnit
                    PressureVal = CDbl(d)
                End If
            Else
                ' For example, "150 bar" in a psi part splits into "150" and "bar", which differs
                ' from "psi", so it is converted from bar to psi and CurrentUnit becomes "psi".
                ' Text with two spaces splits into three pieces and goes to the semicolon branch
                ' instead.
                PValueUnit = Split(d, " ")
                If UBound(PValueUnit) = 1 Then
                    ValueStr = PValueUnit(0)
                    strPressureUnit = PValueUnit(1)
                    If IsNumeric(ValueStr) Then
                        If strPressureUnit <> " " Then
                            If strPressureUnit = PPUnit Then
                                CurrentUnit = strPressureUnit
                                PressureVal = CDbl(ValueStr)
                            Else
                                CurrentUnit = PPUnit
                                Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                                PressureVal = Util.ConvertPressureValue(CDbl(ValueStr), strPressureUnit, PPUnit)
                                Util = Nothing
                            End If
                        ElseIf SchematicUsed Then
                            If SchematicUnit.ToUpper.Trim = "INCH".ToUpper Then
                                strPressureUnit = "psi"
                            Else
                                strPressureUnit = "bar"
                            End If
                            If strPressureUnit = PPUnit Then
                                CurrentUnit = strPressureUnit
                                PressureVal = CDbl(ValueStr)
                            Else
                                CurrentUnit = PPUnit
                                Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                                PressureVal = Util.ConvertPressureValue(CDbl(ValueStr), strPressureUnit, PPUnit)
                                Util = Nothing
                            End If
                        Else
                            PressureVal = CDbl(ValueStr)
                        End If
                    End If
                Else 'old schematic
                    PValueUnit = Split(d, ";")
                    If UBound(PValueUnit) = 1 Then
                        ValueStr = PValueUnit(0)
                        strPressureUnit = PValueUnit(1)
                        If IsNumeric(ValueStr) Then
                            If strPressureUnit <> " " Then
                                If strPressureUnit = PPUnit Then
                                    CurrentUnit = strPressureUnit
                                    PressureVal = CDbl(ValueStr)
                                Else
                                    CurrentUnit = PPUnit
                                    Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                                    PressureVal = Util.ConvertPressureValue(CDbl(ValueStr), strPressureUnit, PPUnit)
                                    Util = Nothing
                                End If
                            Else
                                PressureVal = CDbl(ValueStr)
                            End If
                        End If
                    Else
                        ' Text reaching here fits none of the forms, so the value stays 0.
                        ValueStr = PValueUnit(0)
                        If IsNumeric(ValueStr) Then
                            PressureVal = CDbl(ValueStr)
                            CurrentUnit = GetpartPressureUnit(oApp, oModel).Trim
                        End If
                    End If
                End If
            End If
            oModel = Nothing
            ' Rounding applies to every non-empty input, so a converted 145.0377 becomes 145.04.
            PressureVal = Math.Round(PressureVal, 2)
        End If

        ConvertPressureToCurrentUnit = PressureVal
    End Function
    ''' <summary>
    ''' Rewrites a new value, given in the part unit, into the form of an old stored text. An empty
    ''' or bare-number old text returns the new value unchanged. An old "value unit" or "value;unit"
    ''' text in the part's own unit returns the new value joined to that unit with ";". Old text in
    ''' another unit has the new value converted into that unit first. Text matching none of these
    ''' returns Nothing.
    ''' </summary>
    Function ConvertCurrentUnitPressureToOtherUnits(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oldPressueValue As String, ByVal NewPressureValue As String) As String
        Dim PValueUnit() As String
        Dim PVal As String = oldPressueValue.Trim
        If PVal = "" Then
            ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
        Else
            If IsNumeric(PVal) Then
                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
            Else
                Dim oModel As SolidWorks.Interop.sldworks.ModelDoc2 = oApp.ActiveDoc
                Dim strPressureUnit, ValueStr As String
                PValueUnit = Split(PVal, " ")
                If UBound(PValueUnit) = 1 Then
                    ValueStr = PValueUnit(0)
                    strPressureUnit = PValueUnit(1)
                    If IsNumeric(ValueStr) Then
                        If strPressureUnit <> " " Then
                            If strPressureUnit = GetpartPressureUnit(oApp, oModel).Trim Then
                                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue.ToString & ";" & GetpartPressureUnit(oApp, oModel).Trim
                            Else
                                Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                                ConvertCurrentUnitPressureToOtherUnits = Util.ConvertPressureValue(NewPressureValue, GetpartPressureUnit(oApp, oModel).Trim, strPressureUnit).ToString & ";" & strPressureUnit
                                Util = Nothing
                            End If
                        Else
                            ConvertCurrentUnitPressureToOtherUnits = CStr(CDbl(NewPressureValue))
                        End If
                    End If
                Else 'old Con val
                    PValueUnit = Split(PVal, ";")
                    If UBound(PValueUnit) = 1 Then
                        ValueStr = PValueUnit(0)
                        strPressureUnit = PValueUnit(1)
                        If IsNumeric(ValueStr) Then
                            If strPressureUnit <> " " Then
                                If strPressureUnit = GetpartPressureUnit(oApp, oModel).Trim Then
                                    ConvertCurrentUnitPressureToOtherUnits = CDbl(NewPressureValue).ToString & ";" & GetpartPressureUnit(oApp, oModel).Trim
                                Else
                                    Dim Util As New VESTReadCavityData965.Extensions.classes.Utility
                                    ConvertCurrentUnitPressureToOtherUnits = Util.ConvertPressureValue(NewPressureValue, GetpartPressureUnit(oApp, oModel).Trim, strPressureUnit).ToString & ";" & strPressureUnit
                                    Util = Nothing
                                End If
                            Else
                                ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
                            End If
                        End If
                    Else
                        ValueStr = PValueUnit(0)
                        If IsNumeric(ValueStr) Then
                            ConvertCurrentUnitPressureToOtherUnits = NewPressureValue
                        End If
                    End If
                End If
                oModel = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the part's pressure unit string from the named attribute feature, or returns "" when
    ''' the part has none.
    ''' </summary>
    Function GetpartPressureUnit(ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2) As String
        Dim AttributeName As String
        Dim AttributeParamName As String
        AttributeName = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        AttributeParamName = "PartPressureUnit"
        Dim oFeature As SolidWorks.Interop.sldworks.Feature = oModel.FeatureByName(AttributeName)
        Dim oSpeficFeature As SolidWorks.Interop.sldworks.Attribute
        If Not oFeature Is Nothing Then


            oSpeficFeature = oFeature.GetSpecificFeature2
            oFeature = Nothing
            Dim Param As SolidWorks.Interop.sldworks.Parameter
            Param = oSpeficFeature.GetParameter(AttributeParamName)
            GetpartPressureUnit = Param.GetStringValue
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Performs the same lookup, but a part without the attribute falls back to the database length
    ''' unit: "psi" for Inch and "bar" otherwise.
    ''' </summary>
    Function GetpartPressureUnit(ByVal swAppObj As SldWorks, ByVal oModel As SolidWorks.Interop.sldworks.ModelDoc2) As String
        Dim AttributeName As String
        Dim AttributeParamName As String
        AttributeName = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
        AttributeParamName = "PartPressureUnit"
        Dim oFeature As SolidWorks.Interop.sldworks.Feature = oModel.FeatureByName(AttributeName)
        Dim oSpeficFeature As SolidWorks.Interop.sldworks.Attribute
        If Not oFeature Is Nothing Then
            oSpeficFeature = oFeature.GetSpecificFeature2
            oFeature = Nothing
            Dim Param As SolidWorks.Interop.sldworks.Parameter
            Param = oSpeficFeature.GetParameter(AttributeParamName)
            GetpartPressureUnit = Param.GetStringValue
        Else
            Dim oLayoutVariables As VESTReadCavityData965.Extensions.classes.LayoutVariables = New VESTReadCavityData965.Extensions.classes.LayoutVariables
            If oLayoutVariables.GetDatabaseUnit(swAppObj, oModel).ToUpper = "Inch".ToUpper Then
                Return "psi"
            Else
                Return "bar"
            End If

        End If
    End Function
    ''' <summary>
    ''' Returns the "ManifoldData" string stored on the schematic attribute feature. It returns ""
    ''' when the feature is absent or reading it fails.
    ''' </summary>
    Function GetStoredManifoldDataHI(ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2) As String
        Dim attb As SolidWorks.Interop.sldworks.Attribute
        Dim param As SolidWorks.Interop.sldworks.Parameter
        Try
            If oPartDoc.FeatureByName("VESTSchematicData") Is Nothing Then
                Return String.Empty
            Else
                attb = oPartDoc.FeatureByName("VESTSchematicData").GetSpecificFeature2
                param = attb.GetParameter("ManifoldData")
                GetStoredManifoldDataHI = param.GetStringValue
            End If
        Catch exp As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads one named parameter from the attribute under a cavity feature. Sub-features are walked
    ''' in order, and the first with type name "Attribute" is read whether or not it holds the
    ''' parameter. A missing parameter gives "". Exceptions are swallowed, and the result is then
    ''' Nothing rather than "".
    ''' </summary>
    Function GetStoredVirtualCavAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByRef oFeature As Object, ByVal ATTBName As String) As String
        Try

            Dim ParamStr As Parameter
            Dim swAttr As Attribute
            Dim swAttrDef As AttributeDef
            Dim ReturnValue As Boolean
            Dim swFeat As Feature
            Dim i As Int16
            swFeat = oFeature.GetFirstSubFeature
            While Not swFeat Is Nothing
                ' Type names are compared lower-cased, so the match ignores case.
                If LCase(swFeat.GetTypeName) = LCase("Attribute") Then
                    If swFeat Is Nothing Then

                        swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                        swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                        If swAttr Is Nothing Then
                            ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)
                            ReturnValue = swAttrDef.Register
                            swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                            ParamStr = swAttr.GetParameter(ATTBName)
                            Exit While
                        Else
                            ParamStr = swAttr.GetParameter(ATTBName)
                            If ParamStr Is Nothing Then
                                ReturnValue = swAttr.Delete(True)
                                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, 1, 0, 0)
                                ReturnValue = swAttrDef.Register

                                swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                                ParamStr = swAttr.GetParameter(ATTBName)
                                Exit While
                            End If
                        End If

                    Else
                        swAttr = swFeat.GetSpecificFeature2
                        ParamStr = swAttr.GetParameter(ATTBName)
                        Exit While
                    End If

                End If
                swFeat = swFeat.GetNextSubFeature
            End While
            swFeat = Nothing
            swAttr = Nothing
            swAttrDef = Nothing
            If Not ParamStr Is Nothing Then
                GetStoredVirtualCavAttribute = ParamStr.GetStringValue
            Else
                GetStoredVirtualCavAttribute = ""
            End If
        Catch exp As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads one named parameter from the part-level virtual attribute feature. It returns "" when
    ''' the feature or parameter is missing, or when an exception occurs.
    ''' </summary>
    Function GetStoredVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String) As String
        Try

            Dim ParamStr As Parameter
            Dim swAttr As Attribute
            Dim swAttrDef As AttributeDef
            Dim swFeat As Feature

            swFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            If swFeat Is Nothing Then
            Else

                swAttr = swFeat.GetSpecificFeature2()
                ParamStr = swAttr.GetParameter(ATTBName)
            End If
            swFeat = Nothing
            swAttr = Nothing
            swAttrDef = Nothing
            If ParamStr Is Nothing Then
                GetStoredVirtualPartAttribute = ""
            Else
                GetStoredVirtualPartAttribute = ParamStr.GetStringValue
            End If
        Catch exp As Exception

            GetStoredVirtualPartAttribute = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Removes one ID from a semicolon-separated list in a part-level parameter. The list is
    ''' rebuilt only when the raw text contains the ID; entries are then compared whole and
    ''' case-insensitively. Removing "34" from "12;34;345" gives "12;345". If the part attribute is
    ''' missing, it is created and nothing is removed. Exceptions are swallowed.
    ''' </summary>
    Sub VirtualPartAttributeRemoveCavID(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String, ByVal IDtoRemove As String)
        Try

            Dim ParamStr As Parameter
            Dim swAttr As Attribute
            Dim swAttrDef As AttributeDef
            Dim swFeat As Feature
            Dim ReturnValue As Boolean
            Dim CavArray() As String
            Dim i As Int16

            swFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            If swFeat Is Nothing Then
                swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                If swAttr Is Nothing Then
                    ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)
                    ReturnValue = swAttrDef.Register

                    swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                    ParamStr = swAttr.GetParameter(ATTBName)

                Else
                    ParamStr = swAttr.GetParameter(ATTBName)
                    If ParamStr Is Nothing Then
                        ReturnValue = swAttr.Delete(True)
                        ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)

                        ReturnValue = swAttrDef.Register
                        swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)

                    End If
                End If
            Else
                swAttr = swFeat.GetSpecificFeature2

                ParamStr = swAttr.GetParameter(ATTBName)
                Dim value As String
                value = ParamStr.GetStringValue
                If value.Contains(IDtoRemove) Then
                    CavArray = value.Split(";")
                    value = ""
                    For i = LBound(CavArray) To UBound(CavArray)
                        If CavArray(i).ToUpper <> IDtoRemove.ToUpper Then
                            If value.Trim = "" Then
                                value = CavArray(i)
                            Else
                                value = value & ";" & CavArray(i)
                            End If
                        End If
                    Next
                End If
                ' The value is written back even when the ID was absent, leaving the text as it
                ' was.
                ReturnValue = ParamStr.SetStringValue2(value, 2, "")
            End If
            swFeat = Nothing
            swAttr = Nothing
            swAttrDef = Nothing

        Catch exp As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ensures the part-level virtual attribute exists with six parameters. On first creation, the
    ''' five lists are set to "" and the design mode to "Virtual". When the feature already exists,
    ''' stored values are left alone. A Nothing from CreateInstance5 leads to adding parameters,
    ''' registering and retrying; an instance lacking the cavity-list parameter is deleted and
    ''' recreated.
    ''' </summary>
    Sub StoreVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2)
        Dim ParamStr As Parameter
        Dim swAttr As Attribute
        Dim swAttrDef As AttributeDef
        Dim swFeat As Feature
        Dim ReturnValue As Boolean
        swFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        If swFeat Is Nothing Then
            swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)

            If swAttr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALSLOTS, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALORING, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTDESIGNMODE, 1, 0, 0)
                ReturnValue = swAttrDef.Register

                swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)

                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALSLOTS)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALORING)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTDESIGNMODE)
                ReturnValue = ParamStr.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")
            Else

                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                If ParamStr Is Nothing Then
                    ReturnValue = swAttr.Delete(True)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALSLOTS, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALORING, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_VESTDESIGNMODE, 1, 0, 0)
                    ReturnValue = swAttrDef.Register
                    swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                    ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                End If
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALSLOTS)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALORING)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_VESTDESIGNMODE)
                ReturnValue = ParamStr.SetStringValue2("Virtual", swInConfigurationOpts_e.swThisConfiguration, "")

            End If
        Else

            ' For an existing attribute feature, only the presence of each parameter is checked;
            ' no value is written.
            swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            swAttr = swFeat.GetSpecificFeature2
            ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALCAVITIES)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, 1, 0, 0)
            End If
            ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALENVELOPES)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, 1, 0, 0)
            End If
            ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALSLOTS)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALSLOTS, 1, 0, 0)
            End If
            ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, 1, 0, 0)
            End If
            ParamStr = swAttr.GetParameter(ATTB_VESTVIRTUALORING)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTVIRTUALORING, 1, 0, 0)
            End If
            ParamStr = swAttr.GetParameter(ATTB_VESTDESIGNMODE)
            If ParamStr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTB_VESTDESIGNMODE, 1, 0, 0)
            End If
        End If
        swFeat = Nothing
        swAttr = Nothing
        ParamStr = Nothing
        swAttrDef = Nothing
    End Sub

    ''' <summary>
    ''' Attaches an attribute to one cavity feature, named from the set prefix and the feature ID,
    ''' so ID 57 gives "VESTVIRTUALFEATRUE57". The instance is created only after Select2 succeeds;
    ''' otherwise the result is False. Every parameter is reset to "" whether the attribute is new
    ''' or already existed, so values must be written afterwards, for example with
    ''' SetVirtualCavAttribute.
    ''' </summary>
    Function StoreVirtualCavityAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByRef oFeature As Object) As Boolean
        Dim ParamStr As Parameter
        Dim swAttr As Attribute
        Dim swAttrDef As AttributeDef
        Dim myFeature As Entity
        Dim ReturnValue As Boolean
        myFeature = CType(oFeature, Entity)
        Dim ATTBName As String

        ATTBName = ATTB_SET_VESTMDTOOLSVIRTUAL & oFeature.GetID

        If oFeature.Select2(True, Nothing) Then

            swAttrDef = SwApp.DefineAttribute(ATTBName)
            swAttr = swAttrDef.CreateInstance5(oModel, myFeature, ATTBName, 1, swInConfigurationOpts_e.swThisConfiguration)

            If swAttr Is Nothing Then
                ' When CavityData.IsMDToolsLite is set, the structure parameter name gets an "L"
                ' suffix, so structures written under that flag use a separate parameter from the
                ' others.
                If VESTReadCavityData965.Extensions.classes.CavityData.IsMDToolsLite Then
                    ReturnValue = swAttrDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE & "L", 1, 0, 0)
                Else
                    ReturnValue = swAttrDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, 1, 0, 0)
                End If
                ReturnValue = swAttrDef.AddParameter(ATTB_CAVITYNORMAL, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_CENTERPOINT, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_ROTATION, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_CHILDFEATUREID, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_PARENTFEATUREID, 1, 0, 0)
                ReturnValue = swAttrDef.AddParameter(ATTB_ENTITYTYPE, 1, 0, 0)
                ReturnValue = swAttrDef.Register

                swAttr = swAttrDef.CreateInstance5(oModel, myFeature, ATTBName, 1, swInConfigurationOpts_e.swThisConfiguration)
                If VESTReadCavityData965.Extensions.classes.CavityData.IsMDToolsLite Then
                    ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE & "L")
                Else
                    ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CAVITYNORMAL)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CENTERPOINT)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_ROTATION)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CHILDFEATUREID)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_PARENTFEATUREID)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_ENTITYTYPE)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            Else
                If VESTReadCavityData965.Extensions.classes.CavityData.IsMDToolsLite Then
                    ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE & "L")
                Else
                    ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If

                If ParamStr Is Nothing Then
                    ReturnValue = swAttr.Delete(True)
                    If VESTReadCavityData965.Extensions.classes.CavityData.IsMDToolsLite Then
                        ReturnValue = swAttrDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE & "L", 1, 0, 0)
                    Else
                        ReturnValue = swAttrDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, 1, 0, 0)
                    End If
                    ReturnValue = swAttrDef.AddParameter(ATTB_CAVITYNORMAL, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_CENTERPOINT, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_ROTATION, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_CHILDFEATUREID, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_PARENTFEATUREID, 1, 0, 0)
                    ReturnValue = swAttrDef.AddParameter(ATTB_ENTITYTYPE, 1, 0, 0)
                    ReturnValue = swAttrDef.Register

                    swAttr = swAttrDef.CreateInstance5(oModel, myFeature, ATTBName, 1, swInConfigurationOpts_e.swThisConfiguration)
                    If VESTReadCavityData965.Extensions.classes.CavityData.IsMDToolsLite Then
                        ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE & "L")
                    Else
                        ParamStr = swAttr.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                    End If
                End If
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CAVITYNORMAL)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CENTERPOINT)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_ROTATION)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_CHILDFEATUREID)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_PARENTFEATUREID)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
                ParamStr = swAttr.GetParameter(ATTB_ENTITYTYPE)
                ReturnValue = ParamStr.SetStringValue2("", swInConfigurationOpts_e.swThisConfiguration, "")
            End If
        Else
            Return False
        End If
        swAttr = Nothing
        ParamStr = Nothing
        swAttrDef = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Writes one named value on the part-level virtual attribute. It first creates the attribute
    ''' feature when the part has none; an existing feature is written directly, or made again when
    ''' it lacks the parameter.
    ''' </summary>
    Sub SetVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String, ByVal ATTBVaule As String)
        Dim ParamStr As Parameter
        Dim swAttr As Attribute
        Dim swAttrDef As AttributeDef
        Dim swFeat As Feature
        Dim ReturnValue As Boolean
        swFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        If swFeat Is Nothing Then
            swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)

            If swAttr Is Nothing Then
                ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)

                ReturnValue = swAttrDef.Register

                swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                ParamStr = swAttr.GetParameter(ATTBName)
            Else

                ParamStr = swAttr.GetParameter(ATTBName)
                If ParamStr Is Nothing Then
                    ReturnValue = swAttr.Delete(True)
                    ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)
                    ReturnValue = swAttrDef.Register
                    swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)

                    ParamStr = swAttr.GetParameter(ATTBName)
                End If

            End If
        Else
            swAttr = swFeat.GetSpecificFeature2
            ParamStr = swAttr.GetParameter(ATTBName)
            If ParamStr Is Nothing Then
                ' An older feature without this parameter is made again with it, and the part-level
                ' values it held are written back.
                Dim PartParamNames() As String = {ATTB_VESTVIRTUALCAVITIES, ATTB_VESTVIRTUALENVELOPES, ATTB_VESTVIRTUALSLOTS, ATTB_VESTVIRTUALUNDERCUTS, ATTB_VESTVIRTUALORING, ATTB_VESTDESIGNMODE}
                Dim OldValues As New Collection
                swAttrDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
                For Each PartParamName As String In PartParamNames
                    ParamStr = swAttr.GetParameter(PartParamName)
                    If Not ParamStr Is Nothing Then
                        OldValues.Add(ParamStr.GetStringValue, PartParamName)
                        ReturnValue = swAttrDef.AddParameter(PartParamName, 1, 0, 0)
                    End If
                Next
                ReturnValue = swAttr.Delete(True)
                ReturnValue = swAttrDef.AddParameter(ATTBName, 1, 0, 0)
                ReturnValue = swAttrDef.Register
                swAttr = swAttrDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, swInConfigurationOpts_e.swThisConfiguration)
                For Each PartParamName As String In PartParamNames
                    If OldValues.Contains(PartParamName) Then ReturnValue = swAttr.GetParameter(PartParamName).SetStringValue2(OldValues(PartParamName), swInConfigurationOpts_e.swThisConfiguration, "")
                Next
                ParamStr = swAttr.GetParameter(ATTBName)
            End If
        End If
        ReturnValue = ParamStr.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
        swFeat = Nothing
        swAttr = Nothing
        ParamStr = Nothing
        swAttrDef = Nothing
    End Sub

    ''' <summary>
    ''' Writes a value into the first attribute sub-feature of a cavity feature that has a parameter
    ''' of that name. Features with no such attribute are left unchanged, and all errors are
    ''' swallowed.
    ''' </summary>
    Sub SetVirtualCavAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal oFeature As Object, ByVal ATTBName As String, ByVal ATTBVaule As String)

        Try

            Dim ParamStr As Parameter
            Dim swAttr As Attribute
            Dim swFeat As Feature
            Dim i As Int16
            Dim ReturnValue As Boolean
            swFeat = oFeature.GetFirstSubFeature
            While Not swFeat Is Nothing
                If LCase(swFeat.GetTypeName) = LCase("Attribute") Then
                    If swFeat Is Nothing Then
                    Else
                        swAttr = swFeat.GetSpecificFeature2
                        ParamStr = Nothing
                        Try
                            ParamStr = swAttr.GetParameter(ATTBName)
                        Catch exp As Exception
                        End Try
                        If Not ParamStr Is Nothing Then
                            ReturnValue = ParamStr.SetStringValue2(ATTBVaule, swInConfigurationOpts_e.swThisConfiguration, "")
                            Exit While
                        End If



                    End If

                End If
                swFeat = swFeat.GetNextSubFeature
            End While

        Catch exp As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Expands a slot dimension template. $DEPTH, $DIA and $WIDTH become the first circle's depth,
    ''' its diameter and the slot width; $STEP0 becomes diameter or depth by column. Values are
    ''' rounded to Decimalvalue places. When ShowTrailingZero is 1 they are formatted with
    ''' FormattedString, so "####0.000" shows 6.35 as "6.350". InValue is ByRef and returns trimmed,
    ''' upper-cased and reduced to its token section.
    ''' </summary>
    Function GetSlotDimValues(ByVal PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByRef InValue As String, ByRef oCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal IsMultiParameterSupported As Boolean, ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Int16, Optional ByVal FormattedString As String = "####0.000") As String
        Dim astr() As String, ReturnValue, Appendstr, Prestr
        Dim Counter As Short
        Dim DepthStr As String
        InValue = Trim(UCase(InValue))
        Appendstr = String.Empty
        Prestr = String.Empty

        ' A template that is empty or holds none of the tokens is returned trimmed and
        ' upper-cased.
        If InValue <> "" And (InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$DIA") > 0 Or _
                            InStr(InValue, "$WIDTH") > 0 Or InStr(InValue, "$STEP0") > 0) Then

            Counter = 0
            If InStr(InValue, "$DEPTH") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$DIA") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$WIDTH") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$STEP0") > 0 Then Counter = Counter + 1
            ' With more than one kind of token and no multi-parameter support, the template is
            ' returned untouched apart from upper-casing.
            If Counter >= 2 And Not IsMultiParameterSupported Then
                GetSlotDimValues = InValue
                Exit Function
            End If

            ' Up to three "&"-separated sections become prefix, token section and suffix. "FOR
            ' &$DIA& MM" gives "FOR ", "$DIA" and " MM", so a diameter of 6.35 at two places
            ' becomes "FOR 6.35 MM". With two sections, the one holding a token is the token
            ' section and the other attaches on its own side.
            astr = Split(InValue, "&", 3)
            If UBound(astr) = 1 Then
                If InStr(astr(0), "$DEPTH") > 0 Or InStr(astr(0), "$DIA") > 0 Or _
                        InStr(astr(0), "$WIDTH") > 0 Or InStr(astr(0), "$STEP0") > 0 Then

                    InValue = astr(0)
                    Appendstr = astr(1)
                Else
                    InValue = astr(1)
                    Prestr = astr(0)
                End If
            ElseIf UBound(astr) = 2 Then
                InValue = astr(1)
                Prestr = astr(0)
                Appendstr = astr(2)
            End If

            '*********Code to handle multi parameters from STEP table*************
            If InStr(InValue, "$STEP") > 0 Then
                ' $STEP0 is resolved here only for single-parameter text in a diameter or depth
                ' column. $STEP0 contains none of the other token names, so the branches below
                ' leave this result in place.
                If (IsDiaColumn Or IsDepthColumn) And Not IsMultiParameterSupported Then
                    If IsDiaColumn Then
                        Dim DiaStr As String
                        If ShowTrailingZero = 1 Then
                            DiaStr = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                        Else
                            DiaStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue))
                        End If
                        GetSlotDimValues = InValue.Replace("$STEP0", DiaStr)
                    Else
                        If ShowTrailingZero = 1 Then
                            DepthStr = Format(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue), FormattedString)
                        Else
                            DepthStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue))
                        End If
                        GetSlotDimValues = InValue.Replace("$STEP0", DepthStr)
                    End If
                Else
                    GetSlotDimValues = InValue
                End If
            End If
            '**************************************************************************

            If IsMultiParameterSupported Then
                ' Multi-parameter templates are passed on, and the helper calls back into this
                ' function with support switched off for each single token. The recursion
                ' therefore ends after one level.
                GetSlotDimValues = GetSlotDimValuesFromMultipleParameter(PartDocumentObj, InValue, oCavityData, _
                                                IsDiaColumn, IsDepthColumn, Decimalvalue, ShowTrailingZero, FormattedString)
            Else

                If InStr(InValue, "$DEPTH") > 0 Then
                    If ShowTrailingZero = 1 Then
                        DepthStr = Format(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue), FormattedString)
                    Else
                        DepthStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDepth(0)), Decimalvalue))
                    End If
                    GetSlotDimValues = InValue.Replace("$DEPTH", DepthStr)
                ElseIf InStr(InValue, "$DIA") > 0 Then
                    Dim DiaStr As String
                    If ShowTrailingZero = 1 Then
                        DiaStr = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                    Else
                        DiaStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue))
                    End If
                    GetSlotDimValues = InValue.Replace("$DIA", DiaStr)

                ElseIf InStr(InValue, "$WIDTH") > 0 Then
                    Dim WidthStr As String
                    If ShowTrailingZero = 1 Then
                        WidthStr = Format(Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue), FormattedString)
                    Else
                        WidthStr = CStr(Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue))
                    End If

                    GetSlotDimValues = InValue.Replace("$WIDTH", WidthStr)
                End If
            End If
            ' Prefix and suffix are added only when a non-empty value was produced.
            If GetSlotDimValues <> "" Then
                GetSlotDimValues = Prestr & GetSlotDimValues & Appendstr
            End If

        Else
            GetSlotDimValues = InValue
        End If
    End Function


    ''' <summary>
    ''' Expands a multi-token slot template. A lone token is delegated to GetSlotDimValues with
    ''' multi-parameter support off. Composite text is split at "$", and the keyword starting each
    ''' piece is replaced by its value. "$DIA X $DEPTH" splits into "", "DIA X " and "DEPTH", giving
    ''' "6.35 X 4" without trailing zeros. Cavities not of type SLOT get the text back unchanged.
    ''' </summary>
    Private Function GetSlotDimValuesFromMultipleParameter(ByVal PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByRef InValue As String, ByRef oCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal DecimalValue As Int16, Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String
        Dim astr() As String
        Dim Appendstr As String = String.Empty
        Dim Prestr As String = String.Empty
        InValue = Trim(UCase(InValue))
        If oCavityData.CavityType.ToUpper = "SLOT".ToUpper Then
            If InValue = "" Then
                GetSlotDimValuesFromMultipleParameter = ""
                Exit Function
            Else
                If (InValue = "$DIA" Or InValue = "$STEP0") And IsDiaColumn Then
                    GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, InValue, oCavityData, True, False, _
                                                False, TrailingZero, DecimalValue, FormattedString)
                    Exit Function
                ElseIf (InValue = "$DEPTH" Or InValue = "$STEP0") And IsDiaColumn Then
                    GetSlotDimValuesFromMultipleParameter = GetSlotDimValues(PartDocumentObj, InValue, oCavityData, False, True, _
                                                False, TrailingZero, DecimalValue, FormattedString)
                    Exit Function
                ElseIf InValue = "$STEP0" And Not IsDiaColumn And Not IsDepthColumn Then
                    GetSlotDimValuesFromMultipleParameter = InValue
                    Exit Function
                ElseIf InValue = "$WIDTH" Then
                    GetSlotDimValuesFromMultipleParameter = GetSlotWidth(PartDocumentObj, oCavityData)
                    Exit Function
                ElseIf InStr(InValue, "$DIA") > 0 Or InStr(InValue, "$WIDTH") > 0 Or InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$STEP0") > 0 Then
                    Dim StrArray() As String
                    Dim Str As String = ""
                    StrArray = InValue.Split("$")
                    Dim i As Int16
                    For i = LBound(StrArray) To UBound(StrArray)
                        Dim FinalDim As String
                        ' Piece tests run in the order DIA, WIDTH, DEPTH, STEP0, so each piece is
                        ' handled by the first keyword it contains.
                        If InStr(StrArray(i), "DIA") > 0 Then
                            If Str.Trim = "" Then
                                Str = StrArray(i).Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                Str = Str & StrArray(i).Replace("DIA", GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(StrArray(i), "WIDTH") > 0 Then
                            If Str.Trim = "" Then
                                Str = StrArray(i).Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                Str = Str & StrArray(i).Replace("WIDTH", GetSlotDimValues(PartDocumentObj, "$WIDTH", oCavityData, False, False, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(StrArray(i), "DEPTH") > 0 Then
                            If Str.Trim = "" Then
                                Str = StrArray(i).Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                            Else
                                Str = Str & StrArray(i).Replace("DEPTH", GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString))
                            End If
                        ElseIf InStr(StrArray(i), "STEP0") > 0 Then
                            Dim OriSTRDim As String
                            If IsDiaColumn Then
                                OriSTRDim = GetSlotDimValues(PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, FormattedString)
                            ElseIf IsDepthColumn Then
                                OriSTRDim = GetSlotDimValues(PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, FormattedString)
                            Else
                                ' Outside a diameter or depth column, STEP0 is kept as literal
                                ' text without its "$".
                                OriSTRDim = "STEP0"
                            End If
                            If Str.Trim = "" Then
                                Str = StrArray(i).Replace("STEP0", OriSTRDim)
                            Else
                                Str = Str & StrArray(i).Replace("STEP0", OriSTRDim)
                            End If
                        Else
                            Str = Str & StrArray(i)
                        End If
                    Next

                    If Str.Trim = "" Then
                        GetSlotDimValuesFromMultipleParameter = InValue
                        Exit Function
                    Else
                        GetSlotDimValuesFromMultipleParameter = Str
                    End If

                Else
                    GetSlotDimValuesFromMultipleParameter = InValue
                    Exit Function
                End If

            End If

        Else
            GetSlotDimValuesFromMultipleParameter = InValue
        End If
        Exit Function
    End Function

    ''' <summary>
    ''' The slot width is read as the trimmed Circle0Angle text of the cavity data and returned
    ''' without conversion.
    ''' </summary>
    Private Function GetSlotWidth(ByVal PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oCavityData As VESTReadCavityData965.Extensions.classes.CavityData) As String
        Dim Angle As String
        Angle = Trim(oCavityData.Circle0Angle)
        GetSlotWidth = Angle
    End Function


    ''' <summary>
    ''' Expands an undercut template, handling tokens $DEPTH, $DIA, $HEIGHT, $OFFSET and $STEP0 and
    ''' splitting "&amp;" into prefix and suffix as GetSlotDimValues does. $DEPTH here is the full
    ''' depth from the surface. $STEP0 in a depth column uses only the undercut's own pocket depth.
    ''' $OFFSET is reported in LengthUnit.
    ''' </summary>
    Function GetUnderCutDimValues(ByVal AppObj As SolidWorks.Interop.sldworks.SldWorks, ByVal PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByRef InValue As String, ByRef oCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal IsMultiParameterSupported As Boolean, ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Int16, ByVal LengthUnit As swLengthUnit_e, Optional ByVal FormattedString As String = "####0.000") As String
        Dim astr() As String, ReturnValue, Appendstr, Prestr
        Dim Counter As Short
        Dim DepthStr As String
        InValue = Trim(UCase(InValue))
        Appendstr = String.Empty
        Prestr = String.Empty

        If InValue <> "" And (InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$DIA") > 0 Or
                                InStr(InValue, "$HEIGHT") > 0 Or InStr(InValue, "$STEP0") > 0 Or
                                InStr(InValue, "$OFFSET") > 0) Then
            Counter = 0
            If InStr(InValue, "$DEPTH") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$DIA") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$HEIGHT") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$OFFSET") > 0 Then Counter = Counter + 1
            If InStr(InValue, "$STEP0") > 0 Then Counter = Counter + 1
            If Counter >= 2 And Not IsMultiParameterSupported Then
                GetUnderCutDimValues = InValue
                Exit Function
            End If

            astr = Split(InValue, "&", 3)
            If UBound(astr) = 1 Then
                If InStr(astr(0), "$DEPTH") > 0 Or InStr(astr(0), "$DIA") > 0 Or
                        InStr(astr(0), "$HEIGHT") > 0 Or InStr(astr(0), "$STEP0") > 0 Or
                        InStr(astr(0), "$OFFSET") > 0 Then

                    InValue = astr(0)
                    Appendstr = astr(1)
                Else
                    InValue = astr(1)
                    Prestr = astr(0)
                End If
            ElseIf UBound(astr) = 2 Then
                InValue = astr(1)
                Prestr = astr(0)
                Appendstr = astr(2)
            End If

            '*********Code to handle multi parameters from STEP table*************
            If InStr(InValue, "$STEP") > 0 Then
                If (IsDiaColumn Or IsDepthColumn) And Not IsMultiParameterSupported Then
                    If IsDiaColumn Then
                        Dim DiaStr As String
                        If ShowTrailingZero = 1 Then
                            DiaStr = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                        Else
                            DiaStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue))
                        End If
                        GetUnderCutDimValues = InValue.Replace("$STEP0", DiaStr)
                    Else
                        If ShowTrailingZero = 1 Then
                            DepthStr = Format(Math.Round(GetUndercutDepth(oCavityData), Decimalvalue), FormattedString)
                        Else
                            DepthStr = CStr(Math.Round(GetUndercutDepth(oCavityData), Decimalvalue))
                        End If
                        GetUnderCutDimValues = InValue.Replace("$STEP0", DepthStr)
                    End If
                Else
                    GetUnderCutDimValues = InValue
                End If
            End If
            '**************************************************************************

            If IsMultiParameterSupported Then
                GetUnderCutDimValues = GetUndercutDimValuesFromMultipleParameter(AppObj, PartDocumentObj, InValue, oCavityData, IsDiaColumn, IsDepthColumn, Decimalvalue, LengthUnit, ShowTrailingZero, FormattedString)
            ElseIf InStr(InValue, "$DEPTH") > 0 Then
                If ShowTrailingZero = 1 Then
                    DepthStr = Format(Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue), FormattedString)
                Else
                    DepthStr = CStr(Math.Round(GetUnderFullDepthFromSurface(AppObj, PartDocumentObj, oCavityData), Decimalvalue))
                End If
                GetUnderCutDimValues = InValue.Replace("$DEPTH", DepthStr)
            ElseIf InStr(InValue, "$DIA") > 0 Then
                Dim DiaStr As String
                If ShowTrailingZero = 1 Then
                    DiaStr = Format(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue), FormattedString)
                Else
                    DiaStr = CStr(Math.Round(CDbl(oCavityData.GetCircleDia(0)), Decimalvalue))
                End If
                GetUnderCutDimValues = InValue.Replace("$DIA", DiaStr)

            ElseIf InStr(InValue, "$HEIGHT") > 0 Then
                Dim HeightStr As String
                If ShowTrailingZero = 1 Then
                    HeightStr = Format(Math.Round(GetUndercutHeight(oCavityData), Decimalvalue), FormattedString)
                Else
                    HeightStr = CStr(Math.Round(GetUndercutHeight(oCavityData), Decimalvalue))
                End If
                GetUnderCutDimValues = InValue.Replace("$HEIGHT", HeightStr)
            ElseIf InStr(InValue, "$OFFSET") > 0 Then
                Dim OffsetStr As String
                If ShowTrailingZero = 1 Then
                    OffsetStr = Format(Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue), FormattedString)
                Else
                    OffsetStr = CStr(Math.Round(GetUnderOffset(oCavityData, LengthUnit), Decimalvalue))
                End If
                GetUnderCutDimValues = InValue.Replace("$OFFSET", OffsetStr)
            End If

            If GetUnderCutDimValues <> "" Then
                GetUnderCutDimValues = Prestr & GetUnderCutDimValues & Appendstr
            End If

        Else
            GetUnderCutDimValues = InValue
        End If
    End Function

    ''' <summary>
    ''' Adds the undercut's pocket depth, its height and an offset taken from the parent cavity
    ''' whose GUID is in Free1. A DH parent, a parent that cannot be read, or an empty Free1 adds no
    ''' offset. For example, pocket 0.5, height 0.2 and a parent Circle0Depth of 0.3 give 1.0.
    ''' </summary>
    Private Function GetUnderFullDepthFromSurface(ByVal oApp As SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal UCData As VESTReadCavityData965.Extensions.classes.CavityData) As Double
        Dim UnderPocketdepth As Double
        UnderPocketdepth = GetUndercutDepth(UCData)
        Dim OffsetDepth As Double = 0
        Dim UnderHeight As Double = GetUndercutHeight(UCData)

        If UCData.Free1.Trim <> "" Then
            Dim ParentCavity As VESTReadCavityData965.Extensions.classes.CavityData = GetCavity(oApp, oPartDoc, UCData.Free1)
            If Not ParentCavity Is Nothing Then
                If ParentCavity.CavityType.ToUpper <> "DH".ToUpper Then
                    ' For a sun cavity, the offset is LSDepth minus the depth of circle
                    ' LSCircleNumber. For any other parent, it is the first circle's depth.
                    If ParentCavity.IsSunCavity Then
                        OffsetDepth = CDbl(ParentCavity.LSDepth) - CDbl(ParentCavity.GetCircleDepth(CShort(ParentCavity.LSCircleNumber)))
                    Else
                        OffsetDepth = CDbl(ParentCavity.Circle0Depth)
                    End If
                End If
                ParentCavity = Nothing
            End If
        End If
        GetUnderFullDepthFromSurface = UnderPocketdepth + UnderHeight + OffsetDepth

    End Function

    ''' <summary>
    ''' Looks up the parent by GUID and returns it only if PrepareCavityForRead succeeds; otherwise
    ''' the result is Nothing.
    ''' </summary>
    Private Function GetCavity(ByVal oApp As SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oParentCavityID As String) As VESTReadCavityData965.Extensions.classes.CavityData
        Dim oParentCavityData As VESTReadCavityData965.Extensions.classes.CavityData
        Dim oLayout As New VESTReadCavityData965.Extensions.classes.LayoutVariables(oApp, oPartDoc)
        oParentCavityData = oLayout.GetCavityDataWithGUID(oApp, oPartDoc, oParentCavityID)
        If Not oParentCavityData Is Nothing AndAlso oParentCavityData.PrepareCavityForRead Then
            GetCavity = oParentCavityData
        End If
        oParentCavityData = Nothing
        oLayout = Nothing
    End Function


    ''' <summary>
    ''' Expands multi-token undercut templates, adding HEIGHT and OFFSET pieces and skipping any
    ''' cavity-type check. Single tokens go back to GetUnderCutDimValues with multi-parameter
    ''' support off, which ends the recursion after one level.
    ''' </summary>
    Private Function GetUndercutDimValuesFromMultipleParameter(ByVal InvAppObj As SolidWorks.Interop.sldworks.SldWorks, ByVal PartDocumentObj As SolidWorks.Interop.sldworks.ModelDoc2, ByRef InValue As String, ByRef oCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal DecimalValue As Int16, ByVal LengthUnit As swLengthUnit_e, Optional ByVal TrailingZero As Short = 0, Optional ByVal FormattedString As String = "####0.000") As String
        Dim astr() As String
        Dim Appendstr As String = String.Empty
        Dim Prestr As String = String.Empty
        InValue = Trim(UCase(InValue))
        If InValue = "" Then
            GetUndercutDimValuesFromMultipleParameter = ""
            Exit Function
        ElseIf (InValue = "$DIA" Or InValue = "$STEP0") And IsDiaColumn Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderCutDimValues(InvAppObj, PartDocumentObj, InValue, oCavityData, True, False, _
                                        False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
            Exit Function
        ElseIf (InValue = "$DEPTH" Or InValue = "$STEP0") And IsDepthColumn Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderCutDimValues(InvAppObj, PartDocumentObj, InValue, oCavityData, False, True, _
                                        False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
            Exit Function
        ElseIf InValue = "$STEP0" And Not IsDiaColumn And Not IsDepthColumn Then
            GetUndercutDimValuesFromMultipleParameter = InValue
            Exit Function
        ElseIf InValue = "$Height" Then
            GetUndercutDimValuesFromMultipleParameter = GetUndercutHeight(oCavityData)
            Exit Function
        ElseIf InValue = "$OFFSET" Then
            GetUndercutDimValuesFromMultipleParameter = GetUnderOffset(oCavityData, LengthUnit)
            Exit Function

        ElseIf InStr(InValue, "$DIA") > 0 Or InStr(InValue, "$HEIGHT") > 0 Or InStr(InValue, "$DEPTH") > 0 Or
            InStr(InValue, "$STEP0") > 0 Or InStr(InValue, "$OFFSET") > 0 Then
            Dim StrArray() As String
            Dim Str As String = ""

            ' For example, "$HEIGHT / $OFFSET" splits into "", "HEIGHT / " and "OFFSET", and each
            ' keyword is replaced by its formatted value. Pieces are tested in the order DIA,
            ' HEIGHT, DEPTH, OFFSET, STEP0.
            StrArray = InValue.Split("$")
            Dim i As Int16
            For i = LBound(StrArray) To UBound(StrArray)
                If InStr(StrArray(i), "DIA") > 0 Then
                    If Str.Trim = "" Then
                        Str = StrArray(i).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        Str = Str & StrArray(i).Replace("DIA", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(StrArray(i), "HEIGHT") > 0 Then
                    If Str.Trim = "" Then
                        Str = StrArray(i).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        Str = Str & StrArray(i).Replace("HEIGHT", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$HEIGHT", oCavityData, False, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(StrArray(i), "DEPTH") > 0 Then
                    If Str.Trim = "" Then
                        Str = StrArray(i).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        Str = Str & StrArray(i).Replace("DEPTH", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(StrArray(i), "OFFSET") > 0 Then
                    If Str.Trim = "" Then
                        Str = StrArray(i).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    Else
                        Str = Str & StrArray(i).Replace("OFFSET", GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$OFFSET", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString))
                    End If
                ElseIf InStr(StrArray(i), "STEP0") > 0 Then
                    Dim OriSTRDim As String
                    If IsDiaColumn Then
                        OriSTRDim = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DIA", oCavityData, True, False, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                    ElseIf IsDepthColumn Then
                        OriSTRDim = GetUnderCutDimValues(InvAppObj, PartDocumentObj, "$DEPTH", oCavityData, False, True, False, TrailingZero, DecimalValue, LengthUnit, FormattedString)
                    Else
                        OriSTRDim = "STEP0"
                    End If
                    If Str.Trim = "" Then
                        Str = StrArray(i).Replace("STEP0", OriSTRDim)
                    Else
                        Str = Str & StrArray(i).Replace("STEP0", OriSTRDim)
                    End If
                Else
                    Str = Str & StrArray(i)
                End If
            Next

            If Str.Trim = "" Then
                GetUndercutDimValuesFromMultipleParameter = InValue
                Exit Function
            Else
                GetUndercutDimValuesFromMultipleParameter = Str
            End If

        Else
            GetUndercutDimValuesFromMultipleParameter = InValue
            Exit Function
        End If

        Exit Function
    End Function

    ''' <summary>
    ''' The undercut height is held in the Circle0Angle field and may be written as a fraction,
    ''' which EvaluateToDoubleT accepts.
    ''' </summary>
    Private Function GetUndercutHeight(ByVal UCData As VESTReadCavityData965.Extensions.classes.CavityData) As Double
        GetUndercutHeight = EvaluateToDoubleT(UCData.Circle0Angle)
    End Function

    ''' <summary>
    ''' The pocket depth comes from Circle0Depth, parsed the same way, so "1-1/4" reads as 1.25.
    ''' </summary>
    Private Function GetUndercutDepth(ByVal UCData As VESTReadCavityData965.Extensions.classes.CavityData) As Double
        GetUndercutDepth = EvaluateToDoubleT(UCData.Circle0Depth)
    End Function

    ''' <summary>
    ''' Returns an undercut's centre offset. The feature's first sub-feature is taken as its sketch,
    ''' and the second must be an attribute, otherwise the result is 0. Virtual undercuts return
    ''' Free5. Otherwise "Centeroffset" holds "name;value": the named dimension is converted to
    ''' LengthUnit, and if twice it equals the stored value within 0.0001, the stored value is
    ''' returned; otherwise the dimension is.
    ''' </summary>
    Function GetUnderOffset(ByVal UCData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal LengthUnit As swLengthUnit_e) As Double
        Dim UCFtr As SolidWorks.Interop.sldworks.Feature = UCData.swFeature
        Dim UCUI As New VESTReadCavityData965.Extensions.classes.Utility
        Dim CenterOfssetParam As SolidWorks.Interop.sldworks.Parameter
        Dim attr As SolidWorks.Interop.sldworks.Attribute
        Dim i As Int16
        Dim FeatureObj As Feature = UCFtr.GetFirstSubFeature
        Dim SketchObj As SolidWorks.Interop.sldworks.Sketch = FeatureObj.GetSpecificFeature2
        Dim CenterOfssetParamName As String
        Dim CenterOfssetParamValue As String


        FeatureObj = FeatureObj.GetNextSubFeature
        If Not FeatureObj Is Nothing Then
            If FeatureObj.GetTypeName <> "Attribute" Then Exit Function
            attr = FeatureObj.GetSpecificFeature2
        End If
        If UCData.IsVirtual Then
            GetUnderOffset = CDbl(UCData.Free5)
            Exit Function
        End If
        If attr Is Nothing Then Exit Function
        CenterOfssetParam = attr.GetParameter("Centeroffset")
        CenterOfssetParamName = Trim(CenterOfssetParam.GetStringValue)
        If CenterOfssetParamName <> "" Then
            If Len(CenterOfssetParamName) > 1 Then
                i = InStr(1, CenterOfssetParamName, ";")
                ' For example, "D1;0.5" splits at the first ";" into "D1" and "0.5". A dimension
                ' of 0.25 doubles to 0.5, so 0.5 is returned; a dimension of 0.3 returns 0.3.
                CenterOfssetParamValue = Right(CenterOfssetParamName, Len(CenterOfssetParamName) - i)
                CenterOfssetParamName = Left(CenterOfssetParamName, i - 1)
                If CenterOfssetParamName <> "" Then
                    ' When GetSelectionSketch finds the cavity's profile sketch, it replaces
                    ' SketchObj. The dimension is then looked up on that sketch as a feature.
                    If GetSelectionSketch(UCData, SketchObj) Then
                        Dim FtrObj As Feature = SketchObj
                        Dim DimensionObj As SolidWorks.Interop.sldworks.Dimension = FtrObj.Parameter(CenterOfssetParamName)
                        If Math.Abs(CDbl(2 * UCUI.GetValueFromInternalUnit(DimensionObj.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")(0), LengthUnit) - EvaluateToDoubleT(CenterOfssetParamValue))) < 0.0001 Then
                            GetUnderOffset = CDbl(CenterOfssetParamValue)
                        Else
                            GetUnderOffset = CDbl(UCUI.GetValueFromInternalUnit(DimensionObj.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")(0), LengthUnit))
                        End If
                        DimensionObj = Nothing
                        FtrObj = Nothing
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the profile sketch tied to a cavity by walking two levels of parents of the cavity
    ''' feature. A candidate must be a ProfileFeature whose first sub-feature's name starts with
    ''' "Cavity-ID" and whose attribute's REFFEATUREID equals the cavity's ID. A match is returned
    ''' through oSketch with True. Otherwise the result is False and oSketch is left untouched.
    ''' </summary>
    Function GetSelectionSketch(ByVal oCavity As VESTReadCavityData965.Extensions.classes.CavityData, ByRef oSketch As SolidWorks.Interop.sldworks.Sketch) As Boolean
        Dim vPRtnVal As Object, j As Short, CavityID As String
        Dim vSubParents As Object
        Dim i As Short
        Dim CVFeat, SketchFeat As Feature
        Dim SkParam As Parameter
        Dim RFobj As Object
        Dim swSketch As SolidWorks.Interop.sldworks.Sketch
        Dim sketchatt As SolidWorks.Interop.sldworks.Attribute
        Dim SketchName, CvID As String
        Dim ValidFId As Boolean
        CavityID = oCavity.CavityID
        SketchName = "Cavity-ID"
        CVFeat = oCavity.swFeature
        vPRtnVal = CVFeat.GetParents
        ValidFId = True

        If Not IsNothing(vPRtnVal) Then
            For j = LBound(vPRtnVal) To UBound(vPRtnVal) And ValidFId
                SketchFeat = vPRtnVal(j)
                vSubParents = SketchFeat.GetParents
                If Not IsNothing(vSubParents) Then
                    For i = LBound(vSubParents) To UBound(vSubParents) And ValidFId
                        SketchFeat = vSubParents(i)
                        If SketchFeat.GetTypeName = "ProfileFeature" Then
                            RFobj = SketchFeat.GetFirstSubFeature
                            If Not RFobj Is Nothing Then
                                sketchatt = RFobj.GetSpecificFeature2
                                If Not sketchatt Is Nothing Then
                                    SkParam = sketchatt.GetParameter("REFFEATUREID")
                                    If Not SkParam Is Nothing Then
                                        ' Nine characters is exactly the length of "Cavity-ID", so
                                        ' any sub-feature name beginning with that text qualifies.
                                        CvID = Left(RFobj.Name, 9)
                                        'get the parameter value
                                        If SkParam.GetStringValue = CavityID And CvID = SketchName Then
                                            ValidFId = False
                                            oSketch = SketchFeat.GetSpecificFeature2
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

            Next
        End If

        If ValidFId = True Then
            GetSelectionSketch = False
        Else
            GetSelectionSketch = True
        End If
        CVFeat = Nothing
        sketchatt = Nothing
        SkParam = Nothing
        RFobj = Nothing
        swSketch = Nothing

    End Function


    ''' <summary>
    ''' Parses a decimal, "a-b/c" or "b/c" into a Double: "1-1/2" gives 1 + 1/2 = 1.5, "3/8" gives
    ''' 0.375, and "" gives 0. Unlike CDouble, non-numeric text containing no "/" makes the indexing
    ''' of the second split piece throw, so the caller receives an exception rather than 0.
    ''' </summary>
    Function EvaluateToDoubleT(ByVal CDia As String) As Double
        Dim a As String
        Dim B() As String
        Dim C As String, D As String
        Select Case CDia
            Case ""
                EvaluateToDoubleT = 0
            Case Else
                If IsNumeric(CDia) Then
                    EvaluateToDoubleT = CDbl(CDia)
                ElseIf Not IsNumeric(CDia) Then
                    B = Split(CDia, "-")
                    If UBound(B) = 1 Then
                        a = B(0)
                        B = Split(B(1), "/")
                        C = B(0)
                        D = B(1)
                        ' C / D divides two strings, which VB converts to numbers before dividing.
                        EvaluateToDoubleT = CDbl(a) + C / D
                    Else
                        B = Split(CDia, "/")
                        C = B(0)
                        D = B(1)
                        EvaluateToDoubleT = C / D
                    End If
                End If
        End Select

    End Function
    ''' <summary>
    ''' Finds an orifice's parent cavity through the GUID in Free1 and copies the parent's
    ''' bottom-port flow, type and net name into the three ByRef outputs. With no parent ID, or no
    ''' parent found, the outputs keep their incoming values.
    ''' </summary>
    Sub GetOrificeParentCavBottomPortInfo(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal OrificeCavData As VESTReadCavityData965.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        If Not OrificeCavData Is Nothing Then
            Dim ParentCavID As String = OrificeCavData.Free1
            If ParentCavID.Trim = "" Then
                Exit Sub
            End If
            Dim oLayout As New VESTReadCavityData965.Extensions.classes.LayoutVariables
            Dim ParentCavData As VESTReadCavityData965.Extensions.classes.CavityData = oLayout.GetCavityDataWithGUID(swApp, swModel, ParentCavID)
            If Not ParentCavData Is Nothing Then
                GetBottomPortInfo(ParentCavData, NetFlow, NetType, NetName)
            End If
        End If


    End Sub
    ''' <summary>
    ''' For any cavity other than a CV, the bottom port is port 1. For a CV, it is the first port
    ''' whose diameter is 0; if there is none, the outputs stay unchanged.
    ''' </summary>
    Private Sub GetBottomPortInfo(ByVal Cavity As VESTReadCavityData965.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        If UCaseN(Cavity.CavityType) <> "CV" Then
            NetFlow = Cavity.GetPortFlow(1)
            NetType = Cavity.GetPortType(1)
            NetName = Cavity.GetPortNetName(1)
        Else
            Dim i As Integer
            For i = 1 To CInt(Cavity.NumberOfPorts)
                If EvaluateToDoubleT(Cavity.GetPortDiameter(CShort(i))) = 0 Then
                    NetFlow = Cavity.GetPortFlow(CShort(i))
                    NetType = Cavity.GetPortType(CShort(i))
                    NetName = Cavity.GetPortNetName(CShort(i))
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Checks the model's FeatureManager tab names for one equal to ProductName, ignoring case. A
    ''' Nothing model or name, or any API failure, gives False.
    ''' </summary>
    Function IsMDToolsBrowserTabExists(ByVal ProductName As String, ByVal swModel As ModelDoc2) As Boolean
        If swModel Is Nothing Or ProductName Is Nothing Then
            Return False
        End If
        Dim Status As Boolean = False
        Dim itemCount As Integer = 0
        Dim i As Integer
        Try
            Dim swModelView As ModelViewManager = swModel.ModelViewManager
            Dim FcTabs() As Object = swModelView.GetFeatureManagerTabs()
            itemCount = UBound(FcTabs) + 1
            For i = 0 To UBound(FcTabs)
                If ProductName.ToUpper = FcTabs(i).ToString.ToUpper Then
                    Status = True
                    GoTo FinishingBlock
                End If
            Next
        Catch ex As Exception
        End Try
FinishingBlock:
        Return Status
    End Function

    ''' <summary>
    ''' Makes a number typed with either "." or "," use the current culture's separator, taken from
    ''' CurrencyDecimalSeparator, so "1.5" becomes "1,5" under a comma culture. Text holding both
    ''' characters, such as "1,000.5", or neither, is returned unchanged. Nothing becomes "".
    ''' </summary>
    Friend Function ConvertToCurrentDecimalSeperator(ByVal InputStr As String) As String
        If InputStr Is Nothing Then
            Return String.Empty
        ElseIf InputStr.Contains(".") Xor InputStr.Contains(",") Then
            If InputStr.Contains(".") Then
                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator <> "." Then
                    InputStr = InputStr.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                End If
            End If
            If InputStr.Contains(",") Then
                If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator <> "," Then
                    InputStr = InputStr.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)
                End If
            End If
            Return InputStr
        End If
        Return InputStr
    End Function

    '***********************************************************************************************
    '***********************************************************************************************
    'marker file creation
    Sub WriteToLog(ByVal txtToWrite As String)
        ' Appends one line to a log file at a fixed path, creating the file when absent. Any I/O
        ' failure, such as a missing folder, is ignored, so logging never interrupts the caller.
        Try
            Using sw As System.IO.StreamWriter = New System.IO.StreamWriter("C:\VEST\MChart.log", True)
                sw.WriteLine(txtToWrite)
            End Using
        Catch ex As Exception

        End Try

    End Sub
    '***********************************************************************************************
    '***********************************************************************************************

End Module
