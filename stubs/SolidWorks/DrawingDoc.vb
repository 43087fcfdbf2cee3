' Stand-in for the CAD system's API: the drawing (DrawingDoc, Sheet, View, Annotation). Views project the part
' with their ModelToViewTransform (p·R·scale + T, sheet metres); picks by sheet coordinates hit the block's
' box edges and corners and the points of the part's sketches that are not hidden in the view; ordinate and
' linear dimensions become annotations on the current layer. DimensionReport lists them.

Namespace SolidWorks.Interop.sldworks

    Public Class DrawingDoc
        Inherits ModelDoc2

        ' Hit distance on the sheet, metres.
        Friend Const PickTolerance As Double = 0.00001

        Friend CurrentSheet As Sheet
        Friend ReadOnly Views As New List(Of View)
        Friend SheetView As View
        ' The views of the sheets that are not current, each sheet's sheet view first.
        Friend ReadOnly OtherSheets As New List(Of Object())

        Friend Sub New(ByVal app As SldWorks)
            MyBase.New(app, swDocumentTypes_e.swDocDRAWING)
        End Sub

        Public Property ActiveDrawingView As View
        Public Property DrawingDepth As Integer

        Public Function GetCurrentSheet() As Sheet
            Return CurrentSheet
        End Function

        ' The sheet itself, as a view; its GetNextView is the first drawing view.
        Public Function GetFirstView() As Object
            Return SheetView
        End Function

        ' Every sheet's views, the current sheet first; each list begins with the sheet's own view.
        Public Function GetViews() As Object
            Dim sheets As New List(Of Object) From {New Object() {SheetView}.Concat(Views).ToArray()}
            sheets.AddRange(OtherSheets)
            Return sheets.ToArray()
        End Function

        Public Overrides Function ActivateView(ByVal viewName As String) As Boolean
            Dim v As View = Views.Find(Function(w) String.Equals(w.Name, viewName, StringComparison.OrdinalIgnoreCase))
            If v Is Nothing Then Return False
            ActiveDrawingView = v
            Return True
        End Function

        ''' <summary>
        ''' Only the name is used in this stub: description, colour, style, width and visibility are
        ''' ignored, whereas SolidWorks gives the new layer those properties.
        ''' </summary>
        Public Function CreateLayer(ByVal name As String, ByVal description As String, ByVal color As Integer, ByVal style As Integer, ByVal width As Integer, ByVal visible As Boolean) As Boolean
            Dim mgr As LayerMgr = GetLayerManager()
            If mgr.GetLayer(name) IsNot Nothing Then Return False
            mgr.Layers.Add(New Layer(name))
            Return True
        End Function

        Public Sub StartDrawing()
            DrawingDepth += 1
        End Sub

        Public Sub EndDrawing()
            If DrawingDepth > 0 Then DrawingDepth -= 1
        End Sub

        ' "Sketch@Part-N@View", N = 1-based position of the view after the sheet.
        Friend Function FindSketch(ByVal name As String) As SelItem
            Dim parts As String() = name.Split("@"c)
            If parts.Length <> 3 Then Return Nothing
            Dim v As View = Views.Find(Function(w) String.Equals(w.Name, parts(2), StringComparison.OrdinalIgnoreCase))
            Dim dash As Integer = parts(1).LastIndexOf("-"c)
            If v Is Nothing OrElse v.Part Is Nothing OrElse dash < 0 Then Return Nothing
            If parts(1).Substring(dash + 1) <> CStr(v.Index) Then Return Nothing
            If Not String.Equals(parts(1).Substring(0, dash), v.Part.InstanceName(), StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Dim sk As Sketch = TryCast(v.Part.FeatureByName(parts(0)), Sketch)
            If sk Is Nothing Then Return Nothing
            Return New SelItem("SKETCH", sk, v, 0, 0, Nothing)
        End Function

        ' A pick in the active view; with no active view every view is tried and the one hit becomes active.
        Friend Function Pick(ByVal kind As String, ByVal x As Double, ByVal y As Double) As SelItem
            Dim candidates As IEnumerable(Of View) = If(ActiveDrawingView IsNot Nothing, {ActiveDrawingView}, Views)
            For Each v As View In candidates.ToList()
                Dim hit As SelItem = v.Pick(kind, x, y, PickTolerance)
                If hit IsNot Nothing Then
                    ActiveDrawingView = v
                    Return hit
                End If
            Next
            Return Nothing
        End Function

        ' One line per dimension: view, kind, value in the part's unit, layer.
        Public Function DimensionReport() As String
            Dim sb As New System.Text.StringBuilder()
            For Each v As View In Views
                Dim unit As swLengthUnit_e = If(v.Part IsNot Nothing, v.Part.LengthUnit, LengthUnit)
                If v.Annotations.Count = 0 Then sb.AppendLine(v.Name & ": no dimensions")
                For Each a As Annotation In v.Annotations
                    sb.AppendLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0}: {1} {2:0.###} {3}, layer {4}",
                        v.Name, a.DimensionKind, FromMetres(a.Value, unit), UnitLabel(unit), If(a.Layer = "", "-", a.Layer)))
                Next
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function FromMetres(ByVal value As Double, ByVal unit As swLengthUnit_e) As Double
            Select Case unit
                Case swLengthUnit_e.swMM : Return value * 1000
                Case swLengthUnit_e.swINCHES : Return value / 0.0254
                Case Else : Return value
            End Select
        End Function

        Friend Shared Function UnitLabel(ByVal unit As swLengthUnit_e) As String
            Select Case unit
                Case swLengthUnit_e.swMM : Return "mm"
                Case swLengthUnit_e.swINCHES : Return "in"
                Case Else : Return "m"
            End Select
        End Function

    End Class

    Public Class Sheet
        Friend ReadOnly Width As Double
        Friend ReadOnly Height As Double

        Friend Sub New(ByVal name As String, ByVal width As Double, ByVal height As Double)
            Me.Name = name : Me.Width = width : Me.Height = height
        End Sub

        Public ReadOnly Property Name As String
    End Class

    Public Class View

        Friend ReadOnly Drawing As DrawingDoc
        Friend ReadOnly Part As ModelDoc2
        Friend ReadOnly Index As Integer
        Friend ReadOnly Rotation As Double()
        Friend ReadOnly ScaleValue As Double
        Friend ReadOnly Position As Double()
        Friend ReadOnly Annotations As New List(Of Annotation)

        ' Index 0 is the sheet; drawing views count from 1. Position: where the model origin lands (metres).
        Friend Sub New(ByVal drawing As DrawingDoc, ByVal name As String, ByVal index As Integer, ByVal part As ModelDoc2,
                       ByVal rotation As Double(), ByVal scale As Double, ByVal x As Double, ByVal y As Double)
            Me.Drawing = drawing : Me.Name = name : Me.Index = index : Me.Part = part
            Me.Rotation = rotation : ScaleValue = scale : Position = New Double() {x, y, 0}
        End Sub

        Public ReadOnly Property Name As String

        ' Names of the sketches blanked in this view.
        Public ReadOnly Property HiddenSketches As New List(Of String)

        Friend Function IsSketchHidden(ByVal sketchName As String) As Boolean
            Return HiddenSketches.Exists(Function(n) String.Equals(n, sketchName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetName2() As String
            Return Name
        End Function

        Public ReadOnly Property ReferencedDocument As ModelDoc2
            Get
                Return Part
            End Get
        End Property

        Public ReadOnly Property ModelToViewTransform As MathTransform
            Get
                Return New MathTransform(Rotation, Position, ScaleValue)
            End Get
        End Property

        Public Function GetNextView() As View
            Return If(Index < Drawing.Views.Count, Drawing.Views(Index), Nothing)
        End Function

        Friend Function ToSheet(ByVal p As Double()) As Double()
            Return ModelToViewTransform.Map(p, True)
        End Function

        Private Function Bodies() As List(Of Body2)
            Dim list As New List(Of Body2)
            If Part Is Nothing Then Return list
            For Each f As Feature In Part.AllFeatures()
                If TypeOf f.Specific Is BodyFolder AndAlso Not f.IsSuppressedInTree() Then list.AddRange(CType(f.Specific, BodyFolder).Bodies)
            Next
            Return list
        End Function

        Private Shared Function Corners(ByVal box As Double()) As Double()()
            Dim c(7)() As Double
            For k As Integer = 0 To 7
                c(k) = New Double() {box(If((k And 1) <> 0, 3, 0)), box(If((k And 2) <> 0, 4, 1)), box(If((k And 4) <> 0, 5, 2))}
            Next
            Return c
        End Function

        ' xmin, ymin, xmax, ymax on the sheet: the projected body box (the sheet's own size for the sheet).
        Public Function GetOutline() As Object
            If Index = 0 Then Return New Double() {0, 0, Drawing.CurrentSheet.Width, Drawing.CurrentSheet.Height}
            Dim r As Double() = {Position(0), Position(1), Position(0), Position(1)}
            Dim first As Boolean = True
            For Each b As Body2 In Bodies()
                For Each c As Double() In Corners(b.Box)
                    Dim s As Double() = ToSheet(c)
                    If first Then
                        r = New Double() {s(0), s(1), s(0), s(1)}
                        first = False
                    End If
                    r(0) = Math.Min(r(0), s(0)) : r(1) = Math.Min(r(1), s(1))
                    r(2) = Math.Max(r(2), s(0)) : r(3) = Math.Max(r(3), s(1))
                Next
            Next
            Return r
        End Function

        Public Function GetAnnotationCount() As Integer
            Return Annotations.Count
        End Function

        Public Function GetAnnotations() As Object
            Return Annotations.Cast(Of Object).ToArray()
        End Function

        ' Nearest entity of the kind within tol of (x, y) on the sheet; among equally near ones the one nearest
        ' the viewer (largest view Z).
        Friend Function Pick(ByVal kind As String, ByVal x As Double, ByVal y As Double, ByVal tol As Double) As SelItem
            Dim best As SelItem = Nothing
            Dim bestD As Double = tol, bestZ As Double = Double.NegativeInfinity
            Dim consider = Sub(item As SelItem, z As Double)
                               Dim d As Double = Math.Sqrt((item.SheetX - x) ^ 2 + (item.SheetY - y) ^ 2)
                               If d < bestD - 0.000000000001 OrElse (d <= bestD + 0.000000000001 AndAlso z > bestZ) Then
                                   best = item : bestD = Math.Min(d, bestD) : bestZ = z
                               End If
                           End Sub
            If kind = "EXTSKETCHPOINT" Then
                If Part Is Nothing Then Return Nothing
                For Each f As Feature In Part.AllFeatures()
                    Dim sk As Sketch = TryCast(f, Sketch)
                    If sk Is Nothing OrElse sk.IsSuppressedInTree() OrElse IsSketchHidden(sk.Name) Then Continue For
                    For Each p As SketchPoint In sk.Points
                        Dim m As Double() = {p.X, p.Y, p.Z}
                        Dim s As Double() = ToSheet(m)
                        consider(New SelItem(kind, p, Me, s(0), s(1), m), s(2))
                    Next
                Next
                Return best
            End If
            Dim bodyList As List(Of Body2) = Bodies()
            For b As Integer = 0 To bodyList.Count - 1
                Dim c As Double()() = Corners(bodyList(b).Box)
                For k As Integer = 0 To 7
                    If kind = "VERTEX" Then
                        Dim s As Double() = ToSheet(c(k))
                        consider(New SelItem(kind, "V" & b & "." & k, Me, s(0), s(1), c(k)), s(2))
                        Continue For
                    End If
                    For Each bit As Integer In {1, 2, 4}
                        If (k And bit) <> 0 Then Continue For
                        Dim a As Double() = c(k), e As Double() = c(k Or bit)
                        Dim sa As Double() = ToSheet(a), se As Double() = ToSheet(e)
                        Dim dx As Double = se(0) - sa(0), dy As Double = se(1) - sa(1)
                        Dim len2 As Double = dx * dx + dy * dy
                        Dim t As Double
                        If len2 < 1.0E-24 Then
                            t = If(se(2) > sa(2), 1, 0)
                        Else
                            t = Math.Max(0, Math.Min(1, ((x - sa(0)) * dx + (y - sa(1)) * dy) / len2))
                        End If
                        Dim m As Double() = {a(0) + t * (e(0) - a(0)), a(1) + t * (e(1) - a(1)), a(2) + t * (e(2) - a(2))}
                        Dim item As New SelItem(kind, "E" & b & "." & k & "." & bit, Me, sa(0) + t * dx, sa(1) + t * dy, m) With {.LineStart = a, .LineEnd = e}
                        consider(item, sa(2) + t * (se(2) - sa(2)))
                    Next
                Next
            Next
            Return best
        End Function

    End Class

    ' A dimension shown in a drawing view. Value is in model metres; TextX/TextY on the sheet.
    Public Class Annotation
        Friend ReadOnly View As View

        Friend Sub New(ByVal kind As String, ByVal value As Double, ByVal layer As String, ByVal textX As Double, ByVal textY As Double, ByVal view As View)
            DimensionKind = kind : Me.Value = value : Me.Layer = layer
            Me.TextX = textX : Me.TextY = textY : Me.View = view
        End Sub

        Public ReadOnly Property DimensionKind As String
        Public ReadOnly Property Value As Double
        Public ReadOnly Property TextX As Double
        Public ReadOnly Property TextY As Double
        Public Property Layer As String
        Public Property Jogged As Boolean

        ''' <summary>
        ''' The data argument is ignored in this stub, so the selection carries no mark, unlike
        ''' SolidWorks, where a SelectData object passed here supplies the mark.
        ''' </summary>
        Public Function Select3(ByVal append As Boolean, ByVal data As Object) As Boolean
            Dim doc As DrawingDoc = View.Drawing
            If Not append Then doc.ClearSelection2(True)
            If Not doc.Selection.Exists(Function(s) s.Key Is Me) Then doc.Selection.Add(New SelItem("ANNOTATION", Me, View, TextX, TextY, Nothing))
            Return True
        End Function
    End Class

    ' An ordinate set: the base entity and the view; every further selected entity gets a dimension.
    Friend Class OrdinateSet
        Friend ReadOnly Drawing As DrawingDoc
        Friend ReadOnly DimType As Integer
        Friend ReadOnly Base As SelItem
        Friend ReadOnly View As View
        Private ReadOnly x As Double, y As Double

        Friend Sub New(ByVal drawing As DrawingDoc, ByVal dimType As Integer, ByVal base As SelItem, ByVal x As Double, ByVal y As Double)
            Me.Drawing = drawing : Me.DimType = dimType : Me.Base = base : View = base.View
            Me.x = x : Me.y = y
        End Sub

        Friend Sub Add(ByVal item As SelItem)
            If item Is Base Then Exit Sub
            Dim horizontal As Boolean = (DimType = 3)
            Dim along As Double = If(horizontal, item.SheetX - Base.SheetX, item.SheetY - Base.SheetY)
            View.Annotations.Add(New Annotation(If(horizontal, "ordinate horizontal", "ordinate vertical"), Math.Abs(along) / View.ScaleValue,
                                                Drawing.GetLayerManager().GetCurrentLayer(), If(horizontal, item.SheetX, x), If(horizontal, y, item.SheetY), View))
        End Sub
    End Class

End Namespace
