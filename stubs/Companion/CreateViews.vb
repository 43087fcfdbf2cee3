' Stand-in for the companion view-creation library (VESTCreateViews965): CreateViews.DimensionBlock puts the
' block's overall sizes on each face view of the drawing, measured from the view's default origin corner,
' through the CAD calls (SelectByID2 of the two opposite outline edges + AddDimension2).
Namespace VESTCreateViews965

    Public Module CommonFunctions
    End Module

    Public Class CreateViews
        Private ReadOnly app As SldWorks
        Private ReadOnly drawing As ModelDoc2
        Private ReadOnly accessCode As String

        Public Sub New(ByVal swApp As SldWorks, ByVal oDrawingDoc As ModelDoc2, ByVal strAccessCode As String)
            app = swApp : drawing = oDrawingDoc : accessCode = strAccessCode
        End Sub

        ' Block corner code per face (A..F) and per-view origin code "1".."4", as the add-in's face routines map them.
        Private Shared ReadOnly CornerOf As New Dictionary(Of String, String()) From {
            {"A", {"1", "2", "3", "4"}}, {"B", {"5", "6", "2", "1"}}, {"C", {"8", "7", "6", "5"}},
            {"D", {"8", "5", "1", "4"}}, {"E", {"6", "7", "3", "2"}}, {"F", {"7", "8", "4", "3"}}}

        ''' <summary>Dimensions the block's two in-plane sizes in every face view that shows the part, each placed
        ''' offset (metres on the sheet) outside the view outline on the origin corner's side. Returns the count made.</summary>
        Public Function DimensionBlock(ByVal oPartDoc As ModelDoc2, ByVal oDrawingDoc As ModelDoc2, ByVal offset As Double) As Integer
            Dim box() As Double = BlockBox(oPartDoc)
            If box Is Nothing OrElse oDrawingDoc Is Nothing Then Return 0
            Dim drw As DrawingDoc = oDrawingDoc
            Dim ext As ModelDocExtension = oDrawingDoc.Extension
            Dim mu As MathUtility = app.GetMathUtility
            Dim lv As New VESTReadCavityData965.Extensions.classes.LayoutVariables(app, oPartDoc)
            Dim made As Integer = 0
            Dim v As SolidWorks.Interop.sldworks.View = drw.GetFirstView
            If v IsNot Nothing Then v = v.GetNextView
            Do While v IsNot Nothing
                Dim tr As MathTransform = v.ModelToViewTransform
                Dim face As String = FaceOf(tr.ArrayData)
                If face <> "" Then
                    ' sheet rectangle of the block and the origin corner in it
                    Dim xs As New List(Of Double), ys As New List(Of Double)
                    For k As Integer = 0 To 7
                        Dim p() As Double = ToSheet(mu, tr, box((k And 1) * 3), box(1 + ((k >> 1) And 1) * 3), box(2 + ((k >> 2) And 1) * 3))
                        xs.Add(p(0)) : ys.Add(p(1))
                    Next
                    Dim code As String = OriginCode(lv, face)
                    Dim c() As Double = Corner(CornerOf(face)(CInt(code) - 1), box)
                    Dim o() As Double = ToSheet(mu, tr, c(0), c(1), c(2))
                    Dim x0 As Double = xs.Min, x1 As Double = xs.Max, y0 As Double = ys.Min, y1 As Double = ys.Max
                    Dim leftO As Boolean = Math.Abs(o(0) - x0) <= Math.Abs(o(0) - x1)
                    Dim lowO As Boolean = Math.Abs(o(1) - y0) <= Math.Abs(o(1) - y1)
                    drw.ActivateView(v.Name)
                    ' size along view X: the two vertical outline edges, text below/above the view
                    If Linear(oDrawingDoc, ext, If(leftO, x0, x1), (y0 + y1) / 2, If(leftO, x1, x0), (y0 + y1) / 2,
                              (x0 + x1) / 2, If(lowO, y0 - offset, y1 + offset)) Then made += 1
                    ' size along view Y: the two horizontal outline edges, text left/right of the view
                    If Linear(oDrawingDoc, ext, (x0 + x1) / 2, If(lowO, y0, y1), (x0 + x1) / 2, If(lowO, y1, y0),
                              If(leftO, x0 - offset, x1 + offset), (y0 + y1) / 2) Then made += 1
                End If
                v = v.GetNextView
            Loop
            oDrawingDoc.ClearSelection2(True)
            Return made
        End Function

        Private Shared Function Linear(ByVal doc As ModelDoc2, ByVal ext As ModelDocExtension, ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal tx As Double, ByVal ty As Double) As Boolean
            doc.ClearSelection2(True)
            If Not ext.SelectByID2("", "EDGE", ax, ay, 0, False, 0, Nothing, 0) Then Return False
            If Not ext.SelectByID2("", "EDGE", bx, by, 0, True, 0, Nothing, 0) Then Return False
            Dim d As Object = doc.AddDimension2(tx, ty, 0)
            doc.ClearSelection2(True)
            Return d IsNot Nothing
        End Function

        ''' <summary>Overall box (xmin, ymin, zmin, xmax, ymax, zmax) of the part's solid bodies, or Nothing.</summary>
        Private Shared Function BlockBox(ByVal part As ModelDoc2) As Double()
            If part Is Nothing Then Return Nothing
            Dim box() As Double = Nothing
            Dim f As Feature = part.FirstFeature
            Do While f IsNot Nothing
                If f.GetTypeName = "SolidBodyFolder" Then
                    Dim folder As BodyFolder = f.GetSpecificFeature2
                    Dim bodies As Object = folder.GetBodies
                    If bodies IsNot Nothing Then
                        For Each b As Body2 In bodies
                            Dim bb As Object = b.GetBodyBox
                            If box Is Nothing Then
                                box = New Double(5) {}
                                For k As Integer = 0 To 5 : box(k) = bb(k) : Next
                            Else
                                For k As Integer = 0 To 2
                                    box(k) = Math.Min(box(k), bb(k)) : box(k + 3) = Math.Max(box(k + 3), bb(k + 3))
                                Next
                            End If
                        Next
                    End If
                End If
                f = f.GetNextFeature
            Loop
            Return box
        End Function

        ''' <summary>Face letter from the model direction that points out of the view (third column of the rotation).</summary>
        Private Shared Function FaceOf(ByVal a As Object) As String
            Dim n() As Double = {a(2), a(5), a(8)}
            If Math.Abs(n(1)) > 0.9 Then Return If(n(1) > 0, "A", "C")
            If Math.Abs(n(2)) > 0.9 Then Return If(n(2) > 0, "B", "F")
            If Math.Abs(n(0)) > 0.9 Then Return If(n(0) > 0, "E", "D")
            Return ""
        End Function

        Private Shared Function OriginCode(ByVal lv As VESTReadCavityData965.Extensions.classes.LayoutVariables, ByVal face As String) As String
            Dim s As String
            Select Case face
                Case "A" : s = lv.ManifoldOriginTopView
                Case "B" : s = lv.ManifoldOriginFrontView
                Case "C" : s = lv.ManifoldOriginBottomView
                Case "D" : s = lv.ManifoldOriginLeftView
                Case "E" : s = lv.ManifoldOriginRightView
                Case Else : s = lv.ManifoldOriginRearView
            End Select
            Return If(s = "1" OrElse s = "2" OrElse s = "3" OrElse s = "4", s, "1")
        End Function

        ''' <summary>Block corner for a corner code "1".."8" (x: 1,4,5,8 min; y: 1-4 max; z: 1,2,5,6 max).</summary>
        Private Shared Function Corner(ByVal code As String, ByVal b() As Double) As Double()
            Dim n As Integer = CInt(code)
            Return {If(n = 1 OrElse n = 4 OrElse n = 5 OrElse n = 8, b(0), b(3)), If(n <= 4, b(4), b(1)), If(n = 1 OrElse n = 2 OrElse n = 5 OrElse n = 6, b(5), b(2))}
        End Function

        Private Shared Function ToSheet(ByVal mu As MathUtility, ByVal tr As MathTransform, ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double()
            Dim p As MathPoint = mu.CreatePoint(New Double() {x, y, z})
            p = p.MultiplyTransform(tr)
            Dim a As Object = p.ArrayData
            Return {a(0), a(1), a(2)}
        End Function
    End Class

End Namespace
