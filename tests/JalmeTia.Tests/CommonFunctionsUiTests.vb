' Jobs 6 to 9: CommonFunctions called by another add-in for selection filters, edge highlighting, dialog
' position and key filters, against the CAD stand-in.
<Collection("UI")>
Public Class CommonFunctionsUiTests

    ''' <summary>
    ''' Short name for the selection-through-transparency toggle, which is read back after each Set
    ''' and Reset call.
    ''' </summary>
    Private Const Transparency As Integer = swUserPreferenceToggle_e.swSelectionThruTransparency

    ''' <summary>
    ''' Sorts the active filter types in ascending order, so assertions compare sets and do not
    ''' depend on the order a Set variant passed them in; the expected arrays below are written in
    ''' ascending order for that reason.
    ''' </summary>
    Private Shared Function Filters(ByVal app As SldWorks) As Integer()
        Return CType(app.GetSelectionFilters, Integer()).OrderBy(Function(t) t).ToArray()
    End Function

    ' An application whose user picks edges and sketches, filter not applied, transparency selection off.
    Private Shared Function UserApp() As SldWorks
        Dim app As New SldWorks()
        app.SetSelectionFilters(New Integer() {1, 9}, True)
        Return app
    End Function

    <Fact>
    Public Sub Job6_CavityFiltersRestrictToFacesAndResetRestoresTheUsersFilters()
        Dim app As SldWorks = UserApp()
        ' The cavity variant replaces the user's {1, 9} with {2} alone and turns both the apply
        ' flag and the transparency toggle on.
        CommonFunctions.SetCavitySelectionFilters(app)
        Assert.Equal(New Integer() {2}, Filters(app))
        Assert.True(app.GetApplySelectionFilter)
        Assert.True(app.GetUserPreferenceToggle(Transparency))

        ' Reset puts back what the Set call found, as UserApp left it: types 1 and 9, the apply
        ' flag off and transparency off.
        CommonFunctions.ResetSelectionFilters(app)
        Assert.Equal(New Integer() {1, 9}, Filters(app))
        Assert.False(app.GetApplySelectionFilter)
        Assert.False(app.GetUserPreferenceToggle(Transparency))
    End Sub

    <Fact>
    Public Sub EachSetVariantAllowsItsOwnTypesAndTransparency()
        ' Each row holds a Set variant, its expected filter types in ascending order and its
        ' expected transparency toggle; the face variant appears twice, and its True argument adds
        ' 9 to its 2.
        Dim cases As New List(Of Tuple(Of Action(Of SldWorks), Integer(), Boolean)) From {
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetVertexSelectionFilters(a), {3}, True),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetFeatureSelectionFilters(a), {2, 22}, True),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetTempCavitySelectionFilters(a), {2}, True),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetEdgeSelectionFilters(a), {1}, False),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetFaceEdgeSelectionFilters(a), {1, 2}, True),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetFaceSelectionFilters(a), {2}, False),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetFaceSelectionFilters(a, True), {2, 9}, False),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetSketchSelectionFilters(a), {9}, True),
            Tuple.Create(Of Action(Of SldWorks), Integer(), Boolean)(Sub(a) CommonFunctions.SetCavityAndSketchSelectionFilters(a), {2, 9}, True)}
        For Each c In cases
            ' A fresh application for each row keeps one variant's saved state from leaking into
            ' the next row.
            Dim app As SldWorks = UserApp()
            ' The toggle starts at the opposite of the expected value, so a variant that left it
            ' untouched would fail the last assertion.
            app.SetUserPreferenceToggle(Transparency, Not c.Item3)
            c.Item1.Invoke(app)
            Assert.Equal(c.Item2, Filters(app))
            ' Every variant switches the apply flag on, whatever its transparency result.
            Assert.True(app.GetApplySelectionFilter)
            Assert.Equal(c.Item3, app.GetUserPreferenceToggle(Transparency))
        Next
    End Sub

    <Fact>
    Public Sub ResetAfterAnAppliedFilterAndAfterTheTempVariantRestoresTheSavedState()
        Dim app As SldWorks = UserApp()
        ' The apply flag is on before any Set call here, unlike in UserApp, so the reset must
        ' bring back True rather than the False seen in the Job 6 test.
        app.SetApplySelectionFilter(True)
        CommonFunctions.SetFaceSelectionFilters(app, True)
        ' The temp variant saves nothing: the reset goes back to the state saved before the face variant.
        CommonFunctions.SetTempCavitySelectionFilters(app)
        ' Reset after two Set calls returns to the state saved by the first call; the temp
        ' variant's {2} is dropped.
        CommonFunctions.ResetSelectionFilters(app)
        Assert.Equal(New Integer() {1, 9}, Filters(app))
        Assert.True(app.GetApplySelectionFilter)
    End Sub

    <Fact>
    Public Sub Job7_FaceEdgesTakeTheSelectionColourAndLoseIt()
        Dim app As SldWorks = Nothing
        ' Open fills the Nothing app through its ByRef parameter and returns a part with one
        ' cavity feature, P1, whose single face has three edges.
        Dim part As PartDoc = PartModel.Open(app, PartModel.Cavity("P1", "", "<face normal='0 1 0' edges='3'/>"))
        Dim feature As Feature = part.FeatureByName("P1")
        Dim face As Face2 = feature.GetFaces()(0)
        Dim edges As Edge() = CType(face.GetEdges, Object()).Cast(Of Edge).ToArray()
        ' The expected colour channels below are the bytes of this value from low to high, each
        ' divided by 255: FF gives 1.0, 66 gives 0.4 and 33 gives 0.2.
        app.SetUserPreferenceIntegerValue(104, &H3366FF)

        CommonFunctions.HighLightFace(app, face)
        ' Highlighting a face marks each of its edges.
        For Each e As Edge In edges
            Assert.True(e.IsHighlighted)
            Assert.Equal(New Double() {1.0, 0.4, 0.2}, e.HighlightColor)
        Next
        ' The highlight causes exactly one redraw of the part, and graphics updating is back on
        ' when it ends.
        Assert.Equal(1, part.RedrawCount)
        Assert.True(part.ActiveView.EnableGraphicsUpdate)

        ' The third argument, True, takes the highlight off the same edges.
        CommonFunctions.HighLightFace(app, face, True)
        Assert.All(edges, Sub(e) Assert.False(e.IsHighlighted))

        ' A cavity feature in a collection (with an item that is no feature) loses its highlight too.
        CommonFunctions.HighLightFace(app, face)
        Dim cavities As New Collection()
        cavities.Add("not a feature")
        cavities.Add(feature)
        ' The string item is passed over without an error, and the feature's face edges are still
        ' cleared.
        CommonFunctions.RemoveHighLightFromCavities(cavities)
        Assert.All(edges, Sub(e) Assert.False(e.IsHighlighted))

        ' A failure (no face) leaves graphics updates on.
        CommonFunctions.HighLightFace(app, Nothing)
        Assert.True(part.ActiveView.EnableGraphicsUpdate)
    End Sub

    <Fact>
    Public Sub Job8_DialogGoesBesideTheGraphicsArea()
        Dim app As SldWorks = Nothing
        PartModel.Open(app, "")
        ' The frame sits at left 200 and top 120 in its default, restored state.
        app.FrameLeft = 200 : app.FrameTop = 120
        Using form As New Form()
            CommonFunctions.SetDialogPosition(form, app)
            ' The form goes 10 pixels left of the frame's left edge and level with its top: 200 -
            ' 10 = 190.
            Assert.Equal(190, form.Left)
            Assert.Equal(120, form.Top)
        End Using
        Dim x, y As Integer
        CommonFunctions.GetDialogPosition(x, y, app)
        Assert.Equal(200, x) ' the box's left less 10 lies left of the restored frame: the frame's left
        Assert.Equal(120, y)
    End Sub

    <Fact>
    Public Sub DialogPositionBranches()
        Dim app As SldWorks = Nothing
        PartModel.Open(app, "")
        app.FrameLeft = 200 : app.FrameTop = 120
        Dim x, y As Integer
        ' With the fourth argument True, the frame's own corner is returned: 200, 120.
        CommonFunctions.GetDialogPosition(x, y, app, True)
        Assert.Equal({200, 120}, {x, y})
        ' With the fifth argument True, the top moves 30 pixels down: 120 + 30 = 150.
        CommonFunctions.GetDialogPosition(x, y, app, False, True)
        Assert.Equal({200, 150}, {x, y})
        ' Once the frame is maximized, the box's left less 10 (190) is kept rather than replaced
        ' by the frame's left.
        app.FrameState = swWindowState_e.swWindowMaximized
        CommonFunctions.GetDialogPosition(x, y, app)
        Assert.Equal({190, 120}, {x, y})
        ' Maximized with the fifth argument True gives 0, 30 instead of a position taken from the
        ' frame.
        CommonFunctions.GetDialogPosition(x, y, app, False, True)
        Assert.Equal({0, 30}, {x, y})
        ' A missing application gives the same 0, 30.
        CommonFunctions.GetDialogPosition(x, y, Nothing)
        Assert.Equal({0, 30}, {x, y})
        Using form As New Form()
            form.Left = 500
            ' With True, the top still follows the frame (120); only the top is asserted.
            CommonFunctions.SetDialogPosition(form, app, True)
            Assert.Equal(120, form.Top)
            ' A missing application puts the form at 0, 30.
            CommonFunctions.SetDialogPosition(form, Nothing)
            Assert.Equal({0, 30}, {form.Left, form.Top})
        End Using
    End Sub

    ''' <summary>
    ''' Runs a key filter on a fresh KeyPressEventArgs and reports whether the key got through: not
    ''' marked handled, and its character left unchanged.
    ''' </summary>
    Private Shared Function Typed(ByVal filter As Action(Of KeyPressEventArgs), ByVal key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        filter(e)
        Return Not e.Handled AndAlso e.KeyChar = key
    End Function

    <Fact>
    Public Sub Job9_NumericKeyFiltersOnTextAndComboBoxes()
        Using box As New TextBox With {.Text = "1.5"}, combo As New ComboBox With {.Text = "12"}
            Dim numeric As Action(Of KeyPressEventArgs) = Sub(e) CommonFunctions.ProcessTextBoxForNumericValue(box, e)
            ' A digit and backspace (character 8) pass; with "1.5" already in the box, a point is
            ' refused, as are letters (including e) and, without the third argument, a minus sign.
            Assert.True(Typed(numeric, "7"c))
            Assert.True(Typed(numeric, ChrW(8)))
            Assert.False(Typed(numeric, "."c))
            Assert.False(Typed(numeric, "x"c))
            Assert.False(Typed(numeric, "e"c))
            Assert.False(Typed(numeric, "-"c))

            ' The combo variant with True accepts a point in "12" and refuses a letter; it takes a
            ' minus sign with the caret at position 0.
            Dim comboFilter As Action(Of KeyPressEventArgs) = Sub(e) CommonFunctions.ProcessComboBoxForNumericValue(combo, e, True)
            Assert.True(Typed(comboFilter, "."c))
            Assert.False(Typed(comboFilter, "a"c))
            combo.SelectionStart = 0
            Assert.True(Typed(comboFilter, "-"c))
        End Using
    End Sub

    <Fact>
    Public Sub KeyFilterRulesForMinusPointAndIntegers()
        Using box As New TextBox With {.Text = "15"}
            ' With True, a minus sign is accepted at position 0 of "15" and refused at position 2,
            ' the end of the text.
            box.SelectionStart = 0
            Assert.True(Typed(Sub(e) CommonFunctions.ProcessTextBoxForNumericValue(box, e, True), "-"c))
            box.SelectionStart = 2
            Assert.False(Typed(Sub(e) CommonFunctions.ProcessTextBoxForNumericValue(box, e, True), "-"c))
            box.Text = "1.5"
            ' The New variant, given 2, lets a point through although "1.5" already holds one, and
            ' still refuses e.
            Assert.True(Typed(Sub(e) CommonFunctions.ProcessTextBoxForNumericValueNew(box, e, 2), "."c))
            Assert.False(Typed(Sub(e) CommonFunctions.ProcessTextBoxForNumericValueNew(box, e, 2), "e"c))
            ' The integer filter takes digits and refuses a point.
            Assert.True(Typed(Sub(e) CommonFunctions.ProcessTextBoxForIntegerValue(box, e), "4"c))
            Assert.False(Typed(Sub(e) CommonFunctions.ProcessTextBoxForIntegerValue(box, e), "."c))
        End Using
    End Sub

End Class
