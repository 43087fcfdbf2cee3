' Job 2: cavity dimensions by CAutoDimImpl (driven directly, as another add-in would) and its error paths
' (the no-view and no-body messages show only with the dialog, so those go through FAutoDimension).
<Collection("UI")>
Public Class AutoDimensionTests

    ' Each test starts from the default settings and origin corners, whatever the user has saved.
    Public Sub New()
        Sample.FreshSettings()
    End Sub

    ' Runs AutoDimension on the drawing with the settings; returns the message boxes it showed.
    Private Shared Function Run(ByVal app As SldWorks, ByVal drawing As DrawingDoc, ByVal settings As VESTDrawingGenerator965.SettingFields) As List(Of String)
        Dim part As ModelDoc2 = FirstView(drawing)?.ReferencedDocument
        Return MessageBoxes.Answering(Sub()
                                          Dim engine As New CAutoDimImpl(app, drawing, part, swLengthUnit_e.swMM, Nothing)
                                          engine.DrawingSetting = settings
                                          engine.AutoDimension()
                                      End Sub)
    End Function

    Private Shared Function FirstView(ByVal drawing As DrawingDoc) As View
        Return CType(drawing.GetFirstView(), View).GetNextView()
    End Function

    Private Shared Function Views(ByVal drawing As DrawingDoc) As List(Of View)
        Dim list As New List(Of View)
        Dim v As View = FirstView(drawing)
        Do While v IsNot Nothing
            list.Add(v) : v = v.GetNextView()
        Loop
        Return list
    End Function

    Private Shared Function Dims(ByVal v As View) As List(Of Annotation)
        Return CType(v.GetAnnotations(), Object()).Cast(Of Annotation).ToList()
    End Function

    ' The values (mm, sorted) of a view's ordinates of one kind: "horizontal" (along view X) or "vertical".
    Private Shared Function Values(ByVal v As View, ByVal kind As String) As String
        Return String.Join(" ", Dims(v).Where(Function(a) a.DimensionKind = "ordinate " & kind).Select(Function(a) Math.Round(a.Value * 1000, 3)).OrderBy(Function(x) x))
    End Function

    ' Every face's X and Y text side set to the same choice.
    Private Shared Function AllFaces(ByVal x As VerticalDimPositionEnum, ByVal y As HorizontalDimPositionEnum, ByVal dimAll As Boolean) As VESTDrawingGenerator965.SettingFields
        Dim s As New VESTDrawingGenerator965.SettingFields With {.DimAllCavity = dimAll}
        s.FaceTop_Xdim = x : s.FaceFront_Xdim = x : s.FaceBottom_Xdim = x : s.FaceLeft_Xdim = x : s.FaceRight_Xdim = x : s.FaceBack_Xdim = x
        s.FaceTop_Ydim = y : s.FaceFront_Ydim = y : s.FaceBottom_Ydim = y : s.FaceLeft_Ydim = y : s.FaceRight_Ydim = y : s.FaceBack_Ydim = y
        Return s
    End Function

    ' A small model file: a 120 x 80 x 60 mm block (unless body is False), the given cavities, and the views.
    Private Shared Function OpenModel(ByRef app As SldWorks, ByVal body As Boolean, ByVal cavities As String, ByVal views As String) As DrawingDoc
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "JalmeTia.Tests", Guid.NewGuid().ToString("N") & ".model.xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, "<model><part path=""C:\M\Blk.SLDPRT"" unit=""mm""><configuration name=""Default""/>" &
            If(body, "<feature type=""SolidBodyFolder"" name=""Solid Bodies""><body box=""0 0 0 120 80 60""/></feature>", "") &
            cavities & "</part><drawing path=""C:\M\Blk.SLDDRW""><sheet name=""Sheet1"">" & views & "</sheet></drawing></model>")
        app = New SldWorks()
        Return app.OpenModelFile(path)
    End Function

    Private Const FrontView As String = "<view name=""B"" orientation=""front"" scale=""0.5"" x=""150"" y=""150""/>"

    ' A flagged port centred at (x, y, z) on the face (by default at (x, y) on the front face B).
    Private Shared Function Cavity(ByVal name As String, ByVal version As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal sketchSuppressed As Boolean = False,
                                   Optional ByVal face As String = "B", Optional ByVal z As Integer = 60) As String
        Return "<feature type=""RevCut"" name=""" & name & """><feature type=""ProfileFeature"" name=""" & name & "-Sel"" suppressed=""" & LCase(CStr(sketchSuppressed)) & """>" &
            "<point x=""" & x & """ y=""" & y & """ z=""" & z & """/></feature><feature type=""Attribute"" name=""" & name & "-Data"">" &
            "<parameter name=""CavityVersion"" value=""" & version & """/><parameter name=""CavityType"" value=""Port""/>" &
            "<parameter name=""ComponentID"" value=""" & name & """/><parameter name=""FaceLocation"" value=""" & face & """/>" &
            "<parameter name=""IsDimensionedFromThisCav"" value=""1""/></feature></feature>"
    End Function

    <Fact>
    Public Sub CavityCentresAreDimensionedFromTheBlockOriginInEveryFaceView()
        Dim app As SldWorks = Nothing
        Dim drawing As DrawingDoc = Sample.Open(app)
        drawing.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, 3)
        Dim layerBefore As String = drawing.GetLayerManager().GetCurrentLayer()

        Assert.Empty(Run(app, drawing, New VESTDrawingGenerator965.SettingFields))

        ' The flagged centres (model mm), from each view's lower-left block corner along view X / view Y:
        ' A top (x, 60-z): A-P1 (30,_,20). B front (x, y): B-CV1 (60,40), B-P1 (20,60), length 120, height 80.
        ' C bottom (x, z): C-P1 (30,_,40), C-D1 (100,_,15). D left (z, y): D-P1 (_,50,30), width 60.
        ' E right (60-z, y): E-P1 (_,40,30), E-D1 (_,65,45). F back (120-x, y): F-P1 (60,40,_).
        Dim expected As New Dictionary(Of String, String()) From {
            {"A", {"30", "40"}}, {"B", {"20 60 120", "40 60 80"}}, {"C", {"30 100", "15 40"}},
            {"D", {"30 60", "50"}}, {"E", {"15 30", "40 65"}}, {"F", {"60", "40"}}}
        For Each v As View In Views(drawing)
            Assert.Equal(expected(v.Name)(0), Values(v, "horizontal"))
            Assert.Equal(expected(v.Name)(1), Values(v, "vertical"))
            Assert.All(Dims(v), Sub(a) Assert.Equal("CavityDimension", a.Layer))
            ' Selection, footprint and envelope sketches all end shown.
            Assert.Empty(v.HiddenSketches)
            ' The origin corner (code "1") is the view's lower-left corner: the block runs right and up.
            Dim xDir, yDir As Short
            Dim engine As New CAutoDimImpl(app, drawing, v.ReferencedDocument, swLengthUnit_e.swMM, Nothing)
            engine.GetManifoldAxisInDrawingView(app, v.ModelToViewTransform, v.Name, xDir, yDir)
            Assert.Equal({1S, 1S}, {xDir, yDir})
        Next
        ' Arrow style, sketch display and layer are put back.
        Assert.Equal(3, drawing.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions))
        Assert.False(drawing.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches))
        Assert.Equal(layerBefore, drawing.GetLayerManager().GetCurrentLayer())
    End Sub

    <Fact>
    Public Sub LayoutSettingsChooseTheOriginCornerOfEachFaceView()
        ' The per-user layout file: A and B from the upper-right corner ("3"), C and E from the lower-right ("2"), D and F
        ' from the upper-left ("4"); block corner code "7".
        Sample.FreshSettings("<LayoutSettings><ManifoldOrigin>7</ManifoldOrigin>" &
            "<ManifoldOriginTopView>3</ManifoldOriginTopView><ManifoldOriginFrontView>3</ManifoldOriginFrontView>" &
            "<ManifoldOriginBottomView>2</ManifoldOriginBottomView><ManifoldOriginLeftView>4</ManifoldOriginLeftView>" &
            "<ManifoldOriginRightView>2</ManifoldOriginRightView><ManifoldOriginRearView>4</ManifoldOriginRearView></LayoutSettings>")
        Try
            ' One port a face, off centre: in view coordinates from the lower-left corner A (30, 40), B (20, 60), C (30, 40),
            ' D (20, 50), E (45, 30), F (95, 15); views A, C 120 x 60, B, F 120 x 80, D, E 60 x 80.
            Dim cavities As String = Cavity("A-P1", "2", 30, 80, face:="A", z:=20) & Cavity("B-P1", "2", 20, 60) & Cavity("C-P1", "2", 30, 0, face:="C", z:=40) &
                Cavity("D-P1", "2", 0, 50, face:="D", z:=20) & Cavity("E-P1", "2", 120, 30, face:="E", z:=15) & Cavity("F-P1", "2", 25, 15, face:="F", z:=0)
            Dim sheet As String = ""
            For Each v In {"A top 150 230", "B front 150 150", "C bottom 150 100", "D left 100 150", "E right 260 150", "F back 350 150"}
                sheet &= String.Format("<view name=""{0}"" orientation=""{1}"" scale=""0.5"" x=""{2}"" y=""{3}""/>", v.Split(" "c))
            Next
            Dim create = Function(settings As VESTDrawingGenerator965.SettingFields) As DrawingDoc
                             Call New VESTDrawingGenerator965.Settings().SaveSettings(settings)
                             Dim app As SldWorks = Nothing
                             Dim drawing As DrawingDoc = OpenModel(app, True, cavities, sheet)
                             Dim dialog As FAutoDimension = FAutoDimension.GetInstance(app, drawing, "1000")
                             Assert.Empty(MessageBoxes.Answering(Sub()
                                                                     dialog.ShowForm()
                                                                     dialog.CmdStartAutoDimensioning.PerformClick()
                                                                 End Sub))
                             Return drawing
                         End Function

            ' Cavity centres from the chosen corners; the block length and height (B) and width (D) close their chains.
            Dim expected As New Dictionary(Of String, String()) From {
                {"A", {"90", "20"}}, {"B", {"100 120", "20 80"}}, {"C", {"90", "40"}},
                {"D", {"20 60", "30"}}, {"E", {"15", "30"}}, {"F", {"95", "65"}}}
            For Each v As View In Views(create(New VESTDrawingGenerator965.SettingFields))
                Assert.Equal(expected(v.Name)(0) & " / " & expected(v.Name)(1), Values(v, "horizontal") & " / " & Values(v, "vertical"))
            Next

            ' From the default origin, each view's block sizes are written on its corner's side.
            Dim sides As New Dictionary(Of String, String) From {
                {"A", "above right"}, {"B", "above right"}, {"C", "below right"}, {"D", "above left"}, {"E", "below right"}, {"F", "above left"}}
            For Each v As View In Views(create(New VESTDrawingGenerator965.SettingFields With {.DimensioningOption = DimensionTypeEnum.DimensionFromDefaultOrigin}))
                Dim box As Double() = CType(v.GetOutline(), Double())
                Assert.Equal(v.Name & " " & sides(v.Name), v.Name & " " & String.Join(" ", Dims(v).Select(Function(a) If(a.TextY > box(3), "above", If(a.TextY < box(1), "below", If(a.TextX > box(2), "right", "left")))).OrderBy(Function(t) t)))
            Next
        Finally
            Sample.FreshSettings()    ' the other tests use the default corners
        End Try
    End Sub

    <Fact>
    Public Sub CreateDimensionsInTheDialogDimensionsTheCavitiesAsOneUndoStep()
        Dim app As SldWorks = Nothing
        Dim drawing As DrawingDoc = Sample.Open(app)
        Dim dialog As FAutoDimension = FAutoDimension.GetInstance(app, drawing, "1000")
        Assert.Empty(MessageBoxes.Answering(Sub()
                                                dialog.ShowForm()
                                                dialog.CmdStartAutoDimensioning.PerformClick()
                                            End Sub))
        Assert.False(dialog.Visible)
        Assert.Equal({"Auto Dimension"}, drawing.UndoSteps)
        Assert.Equal("30", Values(FirstView(drawing), "horizontal"))
    End Sub

    <Fact>
    Public Sub FaceSettingsChooseTheTextSideAndDimensionAllCavitiesAddsTheUnflagged()
        For Each choice In {Tuple.Create(VerticalDimPositionEnum.Top, HorizontalDimPositionEnum.Left, "above", "left"),
                            Tuple.Create(VerticalDimPositionEnum.Bottom, HorizontalDimPositionEnum.Right, "below", "right"),
                            Tuple.Create(VerticalDimPositionEnum.BothSides, HorizontalDimPositionEnum.BothSides, "above below", "left right")}
            Dim app As SldWorks = Nothing
            Dim drawing As DrawingDoc = Sample.Open(app)
            Run(app, drawing, AllFaces(choice.Item1, choice.Item2, True))
            For Each v As View In Views(drawing)
                Dim box As Double() = CType(v.GetOutline(), Double())
                Dim ds As List(Of Annotation) = Dims(v)
                Dim xSides As String = String.Join(" ", ds.Where(Function(a) a.DimensionKind = "ordinate horizontal").Select(Function(a) If(a.TextY > box(3), "above", If(a.TextY < box(1), "below", "on"))).Distinct().OrderBy(Function(t) t))
                Dim ySides As String = String.Join(" ", ds.Where(Function(a) a.DimensionKind = "ordinate vertical").Select(Function(a) If(a.TextX > box(2), "right", If(a.TextX < box(0), "left", "on"))).Distinct().OrderBy(Function(t) t))
                ' One-sided choices hold in every view; both sides show where a face has near and far centres (A).
                If choice.Item1 <> VerticalDimPositionEnum.BothSides OrElse v.Name = "A" Then
                    Assert.Equal(choice.Item3 & " / " & choice.Item4 & " in " & v.Name, xSides & " / " & ySides & " in " & v.Name)
                End If
            Next
            ' Unflagged A-D1 (90,_,40) joins A-P1 (30,_,20); the side choice leaves the values alone.
            Assert.Equal("30 90", Values(Views(drawing)(0), "horizontal"))
            Assert.Equal("20 40", Values(Views(drawing)(0), "vertical"))
        Next
    End Sub

    <Fact>
    Public Sub ASecondRunReplacesTheEarlierCavityDimensions()
        Dim app As SldWorks = Nothing
        Dim drawing As DrawingDoc = Sample.Open(app)
        Run(app, drawing, New VESTDrawingGenerator965.SettingFields)
        Dim first As String = drawing.DimensionReport()
        Run(app, drawing, New VESTDrawingGenerator965.SettingFields)
        Assert.Equal(first, drawing.DimensionReport())
    End Sub

    <Fact>
    Public Sub ACentreThatCannotBeSelectedIsReportedForItsFace()
        Dim app As SldWorks = Nothing
        ' B-P2's selection sketch is suppressed, so its centre cannot be picked in view B.
        Dim drawing As DrawingDoc = OpenModel(app, True, Cavity("B-P1", "2", 20, 60) & Cavity("B-P2", "2", 90, 30, True), FrontView)
        Dim shown As List(Of String) = Run(app, drawing, New VESTDrawingGenerator965.SettingFields)
        Assert.Equal(1, shown.Count)
        Assert.StartsWith("Auto Dimension: The program failed to select center point of 1 cavity and is not dimensioned.", shown(0))
        Assert.Contains("Front Face : 1 cavity", shown(0))
        Assert.Equal("20 120", Values(FirstView(drawing), "horizontal"))
    End Sub

    <Fact>
    Public Sub FarSideCentresOnBothSidesMakeOneChain()
        ' Face C (bottom, view Y is z): three centres in the far half of the block, each its own group.
        Dim app As SldWorks = Nothing
        Dim drawing As DrawingDoc = OpenModel(app, True, Cavity("C-P1", "2", 30, 0, face:="C", z:=40) & Cavity("C-P2", "2", 60, 0, face:="C", z:=45) &
            Cavity("C-P3", "2", 90, 0, face:="C", z:=50), "<view name=""C"" orientation=""bottom"" scale=""0.5"" x=""150"" y=""100""/>")
        Run(app, drawing, New VESTDrawingGenerator965.SettingFields)
        Assert.Equal("40 45 50 60", Values(FirstView(drawing), "vertical"))
    End Sub

    <Fact>
    Public Sub AnOldVersionCavityStopsTheRunWithItsMessage()
        Dim app As SldWorks = Nothing
        Dim drawing As DrawingDoc = OpenModel(app, True, Cavity("B-P1", "1", 20, 60), FrontView)
        drawing.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, 3)
        Assert.Equal({"MDTools 965: Old version cavity." & vbCrLf & "Update the cavities before running this command."},
                     Run(app, drawing, New VESTDrawingGenerator965.SettingFields))
        Assert.Equal(0, FirstView(drawing).GetAnnotationCount())
        ' Arrow style and sketch display are put back.
        Assert.Equal(3, drawing.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions))
        Assert.False(drawing.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches))
    End Sub

    <Fact>
    Public Sub NoViewAndNoSolidBodyEndTheRunWithTheirMessagesInTheDialog()
        ' The no-view drawing has its view on a second sheet: the current sheet has none.
        For Each c In {Tuple.Create(True, "</sheet><sheet name=""Sheet2"">" & FrontView, "No view exists on this sheet."),
                       Tuple.Create(False, FrontView, "No solid body exists in the part.")}
            Dim app As SldWorks = Nothing
            Dim drawing As DrawingDoc = OpenModel(app, c.Item1, Cavity("B-P1", "2", 20, 60), c.Item2)
            ' Without the dialog the run ends silently; on a thread so that an endless loop fails the test.
            Dim shown As List(Of String) = Nothing
            Dim worker As New Threading.Thread(Sub() shown = Run(app, drawing, New VESTDrawingGenerator965.SettingFields)) With {.IsBackground = True}
            worker.SetApartmentState(Threading.ApartmentState.STA)
            worker.Start()
            Assert.True(worker.Join(20000), c.Item3 & " run did not end")
            Assert.Empty(shown)
            ' Through the dialog's Create button the message shows.
            Dim dialog As FAutoDimension = Nothing
            shown = MessageBoxes.Answering(Sub()
                                               dialog = FAutoDimension.GetInstance(app, drawing, "1000")
                                               dialog.ShowForm()
                                               dialog.CmdStartAutoDimensioning.PerformClick()
                                           End Sub)
            If Not dialog.IsDisposed Then dialog.Close()
            Assert.Equal({"Auto Dimensioning: " & c.Item3}, shown)
            Assert.Empty(Views(drawing).Where(Function(v) v.GetAnnotationCount() > 0))
        Next
    End Sub

End Class
