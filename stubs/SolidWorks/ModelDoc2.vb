' Stand-in for the CAD system's API: documents (ModelDoc2, PartDoc), the document extension, the graphics view
' (ModelView, reached late-bound through ActiveView), the FeatureManager tabs, and layers.
' Bookkeeping calls (zoom, redraw, rebuild, undo steps, pick mode, add-to-database flags) keep their state in
' public properties that hosts and tests can read.

Namespace SolidWorks.Interop.sldworks

    Public Class ModelDoc2
        Inherits UserPreferences

        Friend ReadOnly App As SldWorks
        Private ReadOnly docType As swDocumentTypes_e
        Friend PathName As String = ""
        Friend LengthUnit As swLengthUnit_e = swLengthUnit_e.swMM
        Friend ReadOnly Configurations As New List(Of String)
        Friend ReadOnly Features As New List(Of Feature)
        Friend ReadOnly FeatureTabs As New List(Of String)
        Friend ReadOnly Selection As New List(Of SelItem)
        Friend OpenOrdinate As OrdinateSet
        Friend LastFeatureId As Integer
        Private ReadOnly layers As New LayerMgr()
        Private ReadOnly ext As ModelDocExtension
        Private ReadOnly graphicsView As ModelView
        Private ReadOnly viewManager As ModelViewManager

        Friend Sub New(ByVal app As SldWorks, ByVal type As swDocumentTypes_e)
            Me.App = app
            docType = type
            ext = New ModelDocExtension(Me)
            graphicsView = New ModelView(Me)
            viewManager = New ModelViewManager(Me)
        End Sub

        ' Bookkeeping state.
        Public Property ZoomBox As Double()
        Public Property ZoomToFitCount As Integer
        Public Property RedrawCount As Integer
        Public Property RebuildCount As Integer
        Public Property PickModeCount As Integer
        Public Property DisplayWhenAdded As Boolean = True
        Public Property AddToDB As Boolean
        Public Property RecordingUndo As Boolean
        Public ReadOnly Property UndoSteps As New List(Of String)

        Public Shadows Function [GetType]() As swDocumentTypes_e
            Return docType
        End Function

        Public Function GetPathName() As String
            Return PathName
        End Function

        ' The file name without folder and extension, e.g. "Block" for "C:\Manifolds\Block.SLDPRT".
        Friend Function InstanceName() As String
            Dim n As String = PathName.Substring(PathName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            Dim dot As Integer = n.LastIndexOf("."c)
            Return If(dot > 0, n.Substring(0, dot), n)
        End Function

        ' Element 0 is the length unit (swLengthUnit_e).
        Public Function GetUnits() As Object
            ' Only the length unit is returned here, while the real GetUnits gives five values:
            ' the length unit, then the fraction base, fraction denominator, significant digits
            ' and round-to-fraction flag.
            Return New Object() {CInt(LengthUnit)}
        End Function

        Public Function GetConfigurationNames() As Object
            Return Configurations.ToArray()
        End Function

        Public Function FirstFeature() As Feature
            Return If(Features.Count > 0, Features(0), Nothing)
        End Function

        Friend Function AllFeatures() As List(Of Feature)
            Dim all As New List(Of Feature)
            Dim walk As Action(Of List(Of Feature)) = Nothing
            walk = Sub(list)
                       For Each f As Feature In list
                           all.Add(f)
                           walk(f.SubFeatures)
                       Next
                   End Sub
            walk(Features)
            Return all
        End Function

        Public Function GetFeatureCount() As Integer
            Return AllFeatures().Count
        End Function

        Public Function FeatureByName(ByVal name As String) As Feature
            Return AllFeatures().Find(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function NewFeatureId() As Integer
            LastFeatureId += 1
            Return LastFeatureId
        End Function

        Public ReadOnly Property ModelViewManager As ModelViewManager
            Get
                Return viewManager
            End Get
        End Property

        Public ReadOnly Property Extension As ModelDocExtension
            Get
                Return ext
            End Get
        End Property

        Public ReadOnly Property ActiveView As Object
            Get
                Return graphicsView
            End Get
        End Property

        Public Function GetLayerManager() As LayerMgr
            Return layers
        End Function

        Public Sub ClearSelection2(ByVal all As Boolean)
            Selection.Clear()
            OpenOrdinate = Nothing
        End Sub

        ' Only a drawing has views to activate.
        Public Overridable Function ActivateView(ByVal viewName As String) As Boolean
            Return False
        End Function

        ' Deletes the selected annotations from their views.
        Public Sub EditDelete()
            ' Only selected annotations are removed, and other selected kinds stay in Selection,
            ' whereas the real EditDelete deletes whatever is selected.
            For Each s As SelItem In Selection.Where(Function(i) i.Kind = "ANNOTATION")
                s.View.Annotations.Remove(CType(s.Key, Annotation))
            Next
            Selection.RemoveAll(Function(i) i.Kind = "ANNOTATION")
        End Sub

        ' Hides / shows the selected sketches in the view they were selected in.
        Public Sub BlankSketch()
            For Each s As SelItem In Selection.Where(Function(i) i.Kind = "SKETCH")
                If Not s.View.IsSketchHidden(CType(s.Key, Sketch).Name) Then s.View.HiddenSketches.Add(CType(s.Key, Sketch).Name)
            Next
        End Sub

        Public Sub UnblankSketch()
            For Each s As SelItem In Selection.Where(Function(i) i.Kind = "SKETCH")
                s.View.HiddenSketches.RemoveAll(Function(n) String.Equals(n, CType(s.Key, Sketch).Name, StringComparison.OrdinalIgnoreCase))
            Next
        End Sub

        ' A linear dimension between the first two selected entities; Nothing when it cannot be made.
        Public Function AddDimension2(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Object
            Dim pts As List(Of SelItem) = Selection.Where(Function(i) i.IsPoint).ToList()
            If pts.Count < 2 OrElse pts(0).View Is Nothing Then Return Nothing
            Dim a As SelItem = pts(0), b As SelItem = pts(1)
            Dim value As Double = Distance(a.Model, b.Model)
            If a.Kind = "EDGE" AndAlso b.Kind = "EDGE" Then
                Dim u As Double() = Minus(a.LineEnd, a.LineStart)
                Dim w As Double() = Minus(b.LineEnd, b.LineStart)
                If Norm(u) > 0 AndAlso Norm(w) > 0 AndAlso Norm(Cross(u, w)) <= 0.000000001 * Norm(u) * Norm(w) Then
                    value = Norm(Cross(Minus(b.Model, a.Model), u)) / Norm(u)
                End If
            End If
            Dim ann As New Annotation("linear", value, layers.GetCurrentLayer(), x, y, a.View)
            a.View.Annotations.Add(ann)
            Return ann
        End Function

        Private Shared Function Minus(ByVal a As Double(), ByVal b As Double()) As Double()
            Return New Double() {a(0) - b(0), a(1) - b(1), a(2) - b(2)}
        End Function

        Private Shared Function Norm(ByVal a As Double()) As Double
            Return Math.Sqrt(a(0) * a(0) + a(1) * a(1) + a(2) * a(2))
        End Function

        Private Shared Function Distance(ByVal a As Double(), ByVal b As Double()) As Double
            Return Norm(Minus(a, b))
        End Function

        Private Shared Function Cross(ByVal a As Double(), ByVal b As Double()) As Double()
            Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Public Sub GraphicsRedraw2()
            RedrawCount += 1
        End Sub

        Public Sub ViewZoomTo2(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
            ZoomBox = New Double() {x1, y1, z1, x2, y2, z2}
        End Sub

        Public Sub ViewZoomtofit2()
            ZoomBox = Nothing
            ZoomToFitCount += 1
        End Sub

        ' Back to selection mode: ends an ordinate set that is still taking selections.
        Public Sub SetPickMode()
            OpenOrdinate = Nothing
            PickModeCount += 1
        End Sub

        Public Sub SetDisplayWhenAdded(ByVal display As Boolean)
            DisplayWhenAdded = display
        End Sub

        Public Sub SetAddToDB(ByVal addToDB As Boolean)
            Me.AddToDB = addToDB
        End Sub

        Public Sub EditRebuild()
            RebuildCount += 1
        End Sub

        Public Function EditRebuild3() As Boolean
            ' Only the counter changes and no rebuild happens, so this always returns True, while
            ' the real EditRebuild3 reports whether the rebuild succeeded.
            RebuildCount += 1
            Return True
        End Function

    End Class

    Public Class PartDoc
        Inherits ModelDoc2

        Friend Sub New(ByVal app As SldWorks)
            MyBase.New(app, swDocumentTypes_e.swDocPART)
        End Sub

        Public Function FeatureById(ByVal id As Object) As Feature
            Dim n As Integer
            If Not Integer.TryParse(CStr(id), n) Then Return Nothing
            Return AllFeatures().Find(Function(f) f.Id = n)
        End Function
    End Class

    Public Class ModelDocExtension
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        ' By name for "SKETCH" ("Sketch@Part-N@View"); by sheet coordinates for "EDGE", "VERTEX" and
        ' "EXTSKETCHPOINT" in the active drawing view. Append False clears the selection first.
        Public Function SelectByID2(ByVal name As String, ByVal type As String, ByVal x As Double, ByVal y As Double, ByVal z As Double,
                                    ByVal append As Boolean, ByVal mark As Integer, ByVal callout As Object, ByVal selectOption As Integer) As Boolean
            ' In a part, or for any type other than the four handled below, this returns False
            ' without selecting, while the real SelectByID2 also selects in parts and takes many
            ' more types. Mark, callout, selectOption and z are ignored here.
            If Not append Then doc.ClearSelection2(True)
            Dim drawing As DrawingDoc = TryCast(doc, DrawingDoc)
            If drawing Is Nothing Then Return False
            Dim item As SelItem
            Dim kind As String = UCase(type)
            If kind = "SKETCH" Then
                item = drawing.FindSketch(name)
            ElseIf kind = "EDGE" OrElse kind = "VERTEX" OrElse kind = "EXTSKETCHPOINT" Then
                item = drawing.Pick(kind, x, y)
            Else
                Return False
            End If
            If item Is Nothing Then Return False
            If doc.Selection.Exists(Function(s) s.Kind = item.Kind AndAlso Equals(s.Key, item.Key) AndAlso s.View Is item.View) Then Return True
            doc.Selection.Add(item)
            If doc.OpenOrdinate IsNot Nothing AndAlso item.IsPoint AndAlso doc.OpenOrdinate.View Is item.View Then doc.OpenOrdinate.Add(item)
            Return True
        End Function

        ' 0 on success. Type 2 measures along view Y, type 3 along view X, from the first selected entity.
        Public Function AddOrdinateDimension(ByVal dimType As Integer, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Integer
            Dim drawing As DrawingDoc = TryCast(doc, DrawingDoc)
            If drawing Is Nothing OrElse drawing.ActiveDrawingView Is Nothing Then Return 1
            If dimType <> 2 AndAlso dimType <> 3 Then Return 2
            Dim pts As List(Of SelItem) = doc.Selection.Where(Function(i) i.IsPoint AndAlso i.View Is drawing.ActiveDrawingView).ToList()
            If pts.Count < 1 Then Return 3
            Dim ordSet As New OrdinateSet(drawing, dimType, pts(0), x, y)
            For Each p As SelItem In pts.Skip(1)
                ordSet.Add(p)
            Next
            doc.OpenOrdinate = ordSet
            Return 0
        End Function

        Public Function JogDimension(ByVal jogFlag As Boolean, ByVal options As Integer) As Boolean
            For Each s As SelItem In doc.Selection.Where(Function(i) i.Kind = "ANNOTATION")
                CType(s.Key, Annotation).Jogged = True
            Next
            Return True
        End Function

        Public Sub StartRecordingUndoObject()
            doc.RecordingUndo = True
        End Sub

        ' Closes the undo step opened by StartRecordingUndoObject and keeps its name in UndoSteps.
        Public Function FinishRecordingUndoObject(ByVal name As String) As Boolean
            If Not doc.RecordingUndo Then Return False
            doc.RecordingUndo = False
            doc.UndoSteps.Add(name)
            Return True
        End Function
    End Class

    ' The document's graphics area (late-bound ActiveView object).
    Public Class ModelView
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public Property EnableGraphicsUpdate As Boolean = True
        Public Property SuppressWaitCursorDuringRedraw As Boolean

        ' Left, top, right, bottom of the graphics area on screen: the application frame.
        Public Function GetVisibleBox() As Object
            If doc.App Is Nothing Then Return New Integer() {0, 0, 0, 0}
            Dim f As Frame = doc.App.FrameWindowObject
            Return New Integer() {f.Left, f.Top, f.Left + f.Width, f.Top + f.Height}
        End Function
    End Class

    Public Class ModelViewManager
        Private ReadOnly doc As ModelDoc2

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public Function GetFeatureManagerTabs() As Object
            Return doc.FeatureTabs.Cast(Of Object).ToArray()
        End Function
    End Class

    Public Class LayerMgr
        Friend ReadOnly Layers As New List(Of Layer)
        Private current As String = ""

        Friend Sub New()
        End Sub

        Public Function GetCurrentLayer() As String
            Return current
        End Function

        Public Function GetLayer(ByVal name As String) As Layer
            Return Layers.Find(Function(l) String.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' "" is the drawing's own (no) layer.
        Public Function SetCurrentLayer(ByVal name As String) As Boolean
            If name <> "" AndAlso GetLayer(name) Is Nothing Then Return False
            current = If(name = "", "", GetLayer(name).Name)
            Return True
        End Function
    End Class

    Public Class Layer
        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
    End Class

    ' One selected thing: its kind, identity (Key), view, the picked position on the sheet (metres) and in the
    ' model, and for an edge its model end points.
    Friend Class SelItem
        Friend ReadOnly Kind As String
        Friend ReadOnly Key As Object
        Friend ReadOnly View As View
        Friend ReadOnly SheetX As Double
        Friend ReadOnly SheetY As Double
        Friend ReadOnly Model As Double()
        Friend LineStart As Double()
        Friend LineEnd As Double()

        Friend Sub New(ByVal kind As String, ByVal key As Object, ByVal view As View, ByVal sheetX As Double, ByVal sheetY As Double, ByVal model As Double())
            Me.Kind = kind : Me.Key = key : Me.View = view
            Me.SheetX = sheetX : Me.SheetY = sheetY : Me.Model = model
        End Sub

        Friend ReadOnly Property IsPoint As Boolean
            Get
                Return Kind = "EDGE" OrElse Kind = "VERTEX" OrElse Kind = "EXTSKETCHPOINT"
            End Get
        End Property
    End Class

End Namespace
