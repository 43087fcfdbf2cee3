' Jobs 1, 3, 4 and 5: the Auto Dimensioning dialog as the CAD system opens it
' (FAutoDimension.GetInstance(app, drawing, code), then ShowForm()), behind the trial check.
<Collection("UI")>
Public Class DialogTests

    ' Saves the drawing settings that the dialog reads, in a fresh settings folder.
    Private Shared Sub SaveSettings(ByVal change As Action(Of SettingFields))
        ' A fresh settings folder comes first, so values saved by an earlier test cannot reach
        ' this one; the SettingFields defaults are then changed only where the caller asks.
        Sample.FreshSettings()
        Dim s As New SettingFields
        change(s)
        ' Writes the settings to where the dialog reads them when it is opened.
        Call New Settings().SaveSettings(s)
    End Sub

    ' Opens the dialog as the CAD system does; Nothing when GetInstance refuses.
    Private Shared Function Show(ByVal app As SldWorks, ByVal doc As ModelDoc2, Optional ByVal code As String = "1000") As FAutoDimension
        Dim dlg As FAutoDimension = FAutoDimension.GetInstance(app, doc, code)
        If dlg Is Nothing Then Return Nothing
        dlg.ShowForm()
        ' Lets the form's load and show handlers run before the caller inspects it.
        Pump()
        Return dlg
    End Function

    Private Shared Sub Pump()
        ' Ten rounds of DoEvents with a 10 ms pause, about 100 ms, so queued window messages such
        ' as load, close and timer ticks are handled on this thread.
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        ' Find also searches nested containers; Single throws when the name matches no control or
        ' more than one, so a renamed control fails loudly.
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function DimensionCount(ByVal drw As DrawingDoc) As Integer
        Dim n As Integer = 0
        ' Skips the view that GetFirstView returns and adds up the annotation count of each view
        ' after it.
        Dim v As SolidWorks.Interop.sldworks.View = CType(drw.GetFirstView, SolidWorks.Interop.sldworks.View).GetNextView
        Do While v IsNot Nothing
            n += v.GetAnnotationCount
            v = v.GetNextView
        Loop
        Return n
    End Function

    Private Shared Function PartOf(ByVal drw As DrawingDoc) As ModelDoc2
        ' The part is the document referenced by the first view after the one GetFirstView
        ' returns.
        Return CType(drw.GetFirstView, SolidWorks.Interop.sldworks.View).GetNextView.ReferencedDocument
    End Function

    ' (Mono keeps a form closed during its Load in OpenForms, disposed.)
    Private Shared Function IsOpen(ByVal dlg As Form) As Boolean
        Return dlg.Visible AndAlso Not dlg.IsDisposed
    End Function

    ' Closes the dialog a test left open, so the single-instance guard is clear for the next one.
    Private Shared Sub CloseAll()
        ' ToList copies the open forms first, since closing one changes Application.OpenForms
        ' while it is being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form).OfType(Of FAutoDimension).ToList()
            f.Close()
        Next
        Pump()
    End Sub

    ' A key as WinForms delivers it to the focused control: its PreProcessMessage runs ProcessCmdKey and
    ' then the form's ProcessDialogKey (AcceptButton, CancelButton, the focused button, tab order).
    ' (SendKeys reached no control under Xvfb here.)
    Private Shared Function Press(ByVal dlg As Form, ByVal key As Keys) As Boolean
        Dim target As Control = dlg.ActiveControl
        ' &H100 is the Windows key-down message, with the key code as its wParam; the result tells
        ' whether the dialog's key handling consumed the key.
        Dim handled As Boolean = target.PreProcessMessage(Message.Create(target.Handle, &H100, New IntPtr(CInt(key)), IntPtr.Zero))
        Pump()
        Return handled
    End Function

    <Fact>
    Public Sub OpensWithSavedSettingsBesideTheGraphicsArea()
        Try
            SaveSettings(Sub(s)
                             ' The offset is stored both as millimetres (7.5) and as the inch
                             ' value (0.3); the part's unit decides which one the box shows.
                             s.DimTextOffsetMM = 7.5 : s.DimTextOffset = 0.3 : s.DimAllCavity = True
                             s.FaceTop_Xdim = CommonEnumsAndFunctions.VerticalDimPositionEnum.Top : s.FaceFront_Ydim = CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
                             s.FaceLeft_Xdim = CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom : s.FaceBack_Ydim = CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
                         End Sub)
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            app.FrameLeft = 300 : app.FrameTop = 120
            Dim dlg As FAutoDimension = Show(app, drw)
            Assert.True(IsOpen(dlg))
            ' The sample part is in millimetres, so the box shows the 7.5 mm value, not 0.3.
            Assert.Equal("7.5", Ctl(Of TextBox)(dlg, "TextOffSet").Text)
            Assert.True(Ctl(Of CheckBox)(dlg, "CheckDimAllCavities").Checked)
            Assert.True(Ctl(Of RadioButton)(dlg, "OptAXTop").Checked)
            ' No A-Y position was saved above, yet Both sides is checked.
            Assert.True(Ctl(Of RadioButton)(dlg, "OptAYBothsides").Checked)
            Assert.True(Ctl(Of RadioButton)(dlg, "OptBYRight").Checked)
            Assert.True(Ctl(Of RadioButton)(dlg, "OptDXBottom").Checked)
            Assert.True(Ctl(Of RadioButton)(dlg, "OptFYLeft").Checked)
            ' beside the graphics area: 10 pixels left of its left edge, level with its top (GetWindowRect ran,
            ' through JalmeTia.dll.config's dllmap)
            Assert.Equal(New Drawing.Point(290, 120), dlg.Location)
            ' While this dialog is open, a second GetInstance returns Nothing, so only one dialog
            ' exists at a time.
            Assert.Null(FAutoDimension.GetInstance(app, drw, "1000"))
            dlg.Close()
            Pump()
            Assert.False(IsOpen(dlg))

            ' an inch part shows the inch offset
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".model.xml")
            ' A copy of the sample model with its unit switched from mm to inch, written under a
            ' unique temp name.
            IO.File.WriteAllText(path, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Block.model.xml")).Replace("unit=""mm""", "unit=""inch"""))
            Dim app2 As New SldWorks()
            dlg = Show(app2, app2.OpenModelFile(path))
            ' The same saved settings now show the inch value, 0.3.
            Assert.Equal("0.3", Ctl(Of TextBox)(dlg, "TextOffSet").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PartDocumentRefusedCheckAndVirtualPartCloseIt()
        Try
            Sample.FreshSettings()
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            Dim part As ModelDoc2 = PartOf(drw)

            ' Opened on the part instead of its drawing, GetInstance still returns a dialog, since
            ' IsOpen would throw on Nothing, but the dialog does not stay open.
            Dim dlg As FAutoDimension = Show(app, part)
            Assert.False(IsOpen(dlg))
            ' With code "4711" instead of the default "1000", the dialog does not stay open
            ' either.
            dlg = Show(app, drw, "4711")
            Assert.False(IsOpen(dlg))

            ' a drawing whose part cannot be found
            Dim noPart As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".model.xml")
            ' The drawing's single view names no part, so no referenced document can be found for
            ' it.
            IO.File.WriteAllText(noPart, "<model><drawing path=""C:\M\Lost.SLDDRW""><sheet name=""Sheet1""><view name=""B"" orientation=""front""/></sheet></drawing></model>")
            Dim app2 As New SldWorks()
            dlg = Show(app2, app2.OpenModelFile(noPart))
            Assert.False(IsOpen(dlg))

            ' a virtual-cavity part, with the texts of a manager handed over by SetResourceManager
            CommonFunctions.StoreVirtualPartAttribute(app, part)
            Dim strings As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
            IO.File.WriteAllText(strings, "<strings><string key=""ThisCommandDoesNotSupportVirtualCavityDesign"">Nicht virtuell.</string></strings>")
            ' The message text comes from this manager by key; the dialog adds its "MDTools 965: "
            ' prefix.
            FAutoDimension.SetResourceManager(New VestLocalization.ResManager(strings))
            ' Answering collects the text of each message box shown during the action, without
            ' waiting for a user.
            Dim seen As List(Of String) = MessageBoxes.Answering(Sub() dlg = Show(app, drw))
            Assert.Equal({"MDTools 965: Nicht virtuell."}, seen)
            Assert.False(IsOpen(dlg))
            ' the guard is clear again
            dlg = FAutoDimension.GetInstance(app, drw, "4711")
            Assert.NotNull(dlg)
            ' Not asserted open; CloseAll in the Finally block closes it for the next test.
            dlg.ShowForm()
            Pump()
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CreateDimensionsTheBlockFromItsDefaultOrigin()
        Try
            SaveSettings(Sub(s)
                             ' Dimensions from the default origin, with a 10 mm text offset.
                             s.DimensioningOption = CommonEnumsAndFunctions.DimensionTypeEnum.DimensionFromDefaultOrigin : s.DimTextOffsetMM = 10
                         End Sub)
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            ' Both toggles are switched on before creating, and the assertions below find them
            ' still on afterwards.
            app.SetUserPreferenceToggle(SolidWorks.Interop.swconst.swUserPreferenceToggle_e.swInputDimValOnCreate, True)
            drw.SetUserPreferenceToggle(198, True)
            Dim dlg As FAutoDimension = Show(app, drw)
            Ctl(Of Button)(dlg, "CmdStartAutoDimensioning").PerformClick()
            Pump()
            Assert.False(IsOpen(dlg))
            ' Twelve annotations over all views, two of them in view A.
            Assert.Equal(12, DimensionCount(drw))
            Dim a As SolidWorks.Interop.sldworks.View = CType(drw.GetFirstView, SolidWorks.Interop.sldworks.View).GetNextView
            Dim outline As Object = a.GetOutline
            Dim dims = CType(a.GetAnnotations, Object()).Cast(Of Annotation).ToList()
            Assert.Equal(2, dims.Count)
            ' the offset, 10 mm, is 0.01 m below and left of the view outline
            Assert.Equal(outline(1) - 0.01, dims(0).TextY, 9)
            Assert.Equal(outline(0) - 0.01, dims(1).TextX, 9)
            ' The whole run is recorded as a single undo step.
            Assert.Equal({"Auto Dimension"}, drw.UndoSteps)
            Assert.True(app.GetUserPreferenceToggle(SolidWorks.Interop.swconst.swUserPreferenceToggle_e.swInputDimValOnCreate))
            Assert.True(drw.GetUserPreferenceToggle(198))
            ' After the run, the drawing has display-when-added on, add-to-database off and a
            ' depth of 0.
            Assert.True(drw.DisplayWhenAdded)
            Assert.False(drw.AddToDB)
            Assert.Equal(0, drw.DrawingDepth)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CreateSavesAndUsesTheChoicesOnTheForm()
        Try
            Sample.FreshSettings()
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            Dim dlg As FAutoDimension = Show(app, drw)
            ' 8 mm is typed and view A's X position is set to Top on the form; clicking Create
            ' must save both before dimensioning.
            Ctl(Of TextBox)(dlg, "TextOffSet").Text = "8"
            Ctl(Of RadioButton)(dlg, "OptAXTop").Checked = True
            ' An 8 mm offset raises no message box.
            Assert.Empty(MessageBoxes.Answering(Sub() Ctl(Of Button)(dlg, "CmdStartAutoDimensioning").PerformClick()))
            Dim saved As SettingFields = New Settings().GetSettings()
            ' Only the millimetre value takes the typed 8; the inch value is 0.2.
            Assert.Equal({8.0, 0.2}, {saved.DimTextOffsetMM, saved.DimTextOffset})
            Assert.Equal(CommonEnumsAndFunctions.VerticalDimPositionEnum.Top, saved.FaceTop_Xdim)
            ' view A's X ordinates sit above the view, as the form asked
            Dim a As SolidWorks.Interop.sldworks.View = CType(drw.GetFirstView, SolidWorks.Interop.sldworks.View).GetNextView
            ' Entry 3 of the outline is the view's top edge.
            Dim top As Double = CType(a.GetOutline, Double())(3)
            Dim xs = CType(a.GetAnnotations, Object()).Cast(Of Annotation).Where(Function(d) d.DimensionKind = "ordinate horizontal").ToList()
            Assert.True(xs.Count > 0 AndAlso xs.All(Function(d) d.TextY > top))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub OptionsDialogSavesWhatTheNextCreateUses()
        Try
            Sample.FreshSettings()
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            Dim dlg As FAutoDimension = Show(app, drw)
            Dim owner As Form = Nothing
            ' PerformClick on the Options button returns only after the options dialog closes, so
            ' a 20 ms timer on this thread, ticking during that wait, fills in the dialog and
            ' accepts it.
            Dim timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick, Sub()
                                       Dim opts As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "DrawingOptions")
                                       ' Ticks do nothing until the options form exists and is
                                       ' visible.
                                       If opts Is Nothing OrElse Not opts.Visible Then Exit Sub
                                       ' Stopped first, so a later tick cannot act again while the
                                       ' options form is being handled.
                                       timer.Stop()
                                       Try
                                           owner = opts.Owner
                                           Ctl(Of TextBox)(opts, "txtDimTextOffset").Text = "3"
                                           Ctl(Of Button)(opts, "btnOK").PerformClick()
                                       Finally
                                           If opts.Visible Then opts.Close() ' never left waiting
                                       End Try
                                   End Sub
            timer.Start()
            ' (the click also runs SetForegroundWindow, through JalmeTia.dll.config's dllmap)
            Ctl(Of Button)(dlg, "btnConfigOptions").PerformClick()
            timer.Dispose()
            ' The options form was owned by the auto dimension dialog.
            Assert.Same(dlg, owner)
            ' The options dialog saved 3 mm, and the open dialog's offset box took the new value.
            Assert.Equal(3.0, New Settings().GetSettings().DimTextOffsetMM)
            Assert.Equal("3", Ctl(Of TextBox)(dlg, "TextOffSet").Text)

            Dim seen As List(Of String) = MessageBoxes.Answering(Sub() Ctl(Of Button)(dlg, "CmdStartAutoDimensioning").PerformClick())
            ' 3 mm is below the 5 mm limit, so Create shows this message and closes the dialog,
            ' adding no dimensions and no undo step.
            Assert.Equal({"MDTools 965: Dimension offset value cannot be less than 5 mm"}, seen)
            Pump()
            Assert.False(IsOpen(dlg))
            Assert.Equal(0, DimensionCount(drw))
            Assert.Empty(drw.UndoSteps)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub KeysCreateCancelAndMoveAndTheOffsetBoxChecksItsText()
        Try
            SaveSettings(Sub(s) s.DimensioningOption = CommonEnumsAndFunctions.DimensionTypeEnum.DimensionFromDefaultOrigin)
            Dim app As SldWorks = Nothing
            Dim drw As DrawingDoc = Sample.Open(app)
            Dim dlg As FAutoDimension = Show(app, drw)
            ' KeyPreview lets the form see keys before its controls do.
            Assert.True(dlg.KeyPreview)
            ' it opens on the Options button; Tab moves to Create Dimensions, Escape cancels
            Assert.Same(Ctl(Of Button)(dlg, "btnConfigOptions"), dlg.ActiveControl)
            Assert.True(Press(dlg, Keys.Tab))
            Assert.Same(Ctl(Of Button)(dlg, "CmdStartAutoDimensioning"), dlg.ActiveControl)
            Assert.True(Press(dlg, Keys.Escape))
            Assert.False(IsOpen(dlg))
            ' Cancelling leaves the drawing without an undo step.
            Assert.Empty(drw.UndoSteps)

            dlg = Show(app, drw)
            Dim box As TextBox = Ctl(Of TextBox)(dlg, "TextOffSet")
            ' Text that is not a number turns the box red; a valid number turns it black again.
            box.Text = "abc"
            Assert.Equal(Drawing.Color.Red, box.ForeColor)
            box.Text = "12.5"
            Assert.Equal(Drawing.Color.Black, box.ForeColor)
            ' entering the box selects its whole text
            box.Select(0, 0)
            dlg.ActiveControl = box
            Assert.Equal("12.5", box.SelectedText)
            ' Tab, then Enter creates
            dlg.ActiveControl = Ctl(Of Button)(dlg, "btnConfigOptions")
            Assert.True(Press(dlg, Keys.Tab))
            ' Enter acts on the focused Create Dimensions button, so the dialog closes after
            ' recording one undo step.
            Assert.True(Press(dlg, Keys.Enter))
            Assert.False(IsOpen(dlg))
            Assert.Equal({"Auto Dimension"}, drw.UndoSteps)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
