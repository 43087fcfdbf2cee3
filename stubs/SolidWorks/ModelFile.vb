' Stand-in for the CAD system's API: reads the XML model file (one part and its drawing) into the stand-in's
' documents. Lengths in the file are millimetres and become metres; directions are unitless.
'   <model>
'     <part path unit="mm|inch|m">  <configuration name/>  <tab name/>  <feature .../>  </part>
'     <feature type name [suppressed="true|false"] [id] [parents="A,B"] [normal (RefPlane)]>
'       <body box="xmin ymin zmin xmax ymax zmax"/> (SolidBodyFolder)   <parameter name value/> (Attribute)
'       <face normal edges/>   <point x y z/> and <dimension name value/> (ProfileFeature)   <feature .../>
'     <drawing path> <sheet name [width height]> <view name orientation|rotation scale x y/> </sheet> </drawing>
'     (the first sheet is the current one; the views of later sheets only tell the part behind the drawing)
'   </model>

Namespace SolidWorks.Interop.sldworks

    Friend Module ModelFile

        Private ReadOnly Orientations As New Dictionary(Of String, Double())(StringComparer.OrdinalIgnoreCase) From {
            {"front", New Double() {1, 0, 0, 0, 1, 0, 0, 0, 1}},
            {"back", New Double() {-1, 0, 0, 0, 1, 0, 0, 0, -1}},
            {"top", New Double() {1, 0, 0, 0, 0, 1, 0, -1, 0}},
            {"bottom", New Double() {1, 0, 0, 0, 0, -1, 0, 1, 0}},
            {"left", New Double() {0, 0, -1, 0, 1, 0, 1, 0, 0}},
            {"right", New Double() {0, 0, 1, 0, 1, 0, -1, 0, 0}}}

        Friend Function Load(ByVal app As SldWorks, ByVal path As String) As DrawingDoc
            Dim root As XElement = XDocument.Load(path).Root
            Dim part As PartDoc = Nothing
            If root.Element("part") IsNot Nothing Then part = ReadPart(app, root.Element("part"))
            Dim drawingEl As XElement = root.Element("drawing")
            If drawingEl Is Nothing Then
                app.SetActiveDoc(part)
                Return Nothing
            End If
            Dim drawing As New DrawingDoc(app) With {.PathName = Text(drawingEl, "path", "")}
            If part IsNot Nothing Then drawing.LengthUnit = part.LengthUnit
            Dim sheetEl As XElement = If(drawingEl.Element("sheet"), New XElement("sheet"))
            drawing.CurrentSheet = New Sheet(Text(sheetEl, "name", "Sheet1"), Number(sheetEl, "width", 420) / 1000, Number(sheetEl, "height", 297) / 1000)
            drawing.SheetView = New View(drawing, drawing.CurrentSheet.Name, 0, Nothing, Orientations("front"), 1, 0, 0)
            For Each v As XElement In sheetEl.Elements("view")
                Dim rotation As Double()
                If v.Attribute("rotation") IsNot Nothing Then
                    rotation = Numbers(v.Attribute("rotation").Value)
                Else
                    rotation = Orientations(Text(v, "orientation", "front"))
                End If
                drawing.Views.Add(New View(drawing, Text(v, "name", ""), drawing.Views.Count + 1, part, rotation,
                                           Number(v, "scale", 1), Number(v, "x", 0) / 1000, Number(v, "y", 0) / 1000))
            Next
            ' Views on sheets after the first get front orientation, scale 1 and position 0
            ' whatever their elements say, so only the current sheet's views carry the file's
            ' geometry; in SolidWorks each view keeps its own orientation, scale and position.
            For Each other As XElement In drawingEl.Elements("sheet").Skip(1)
                Dim sheetViews As New List(Of Object) From {New View(drawing, Text(other, "name", ""), 0, Nothing, Orientations("front"), 1, 0, 0)}
                For Each v As XElement In other.Elements("view")
                    sheetViews.Add(New View(drawing, Text(v, "name", ""), 0, part, Orientations("front"), 1, 0, 0))
                Next
                drawing.OtherSheets.Add(sheetViews.ToArray())
            Next
            app.SetActiveDoc(drawing)
            Return drawing
        End Function

        Private Function ReadPart(ByVal app As SldWorks, ByVal el As XElement) As PartDoc
            Dim part As New PartDoc(app) With {.PathName = Text(el, "path", "")}
            Select Case Text(el, "unit", "mm").ToLowerInvariant()
                Case "inch", "in" : part.LengthUnit = swLengthUnit_e.swINCHES
                Case "m" : part.LengthUnit = swLengthUnit_e.swMETER
                Case Else : part.LengthUnit = swLengthUnit_e.swMM
            End Select
            For Each c As XElement In el.Elements("configuration")
                part.Configurations.Add(Text(c, "name", ""))
            Next
            If part.Configurations.Count = 0 Then part.Configurations.Add("Default")
            For Each t As XElement In el.Elements("tab")
                part.FeatureTabs.Add(Text(t, "name", ""))
            Next
            For Each f As XElement In el.Elements("feature")
                part.Features.Add(ReadFeature(f, part, Nothing))
            Next
            ' Features without an id get the next free numbers.
            Dim all As List(Of Feature) = part.AllFeatures()
            ' Ids read from the file are kept as they stand, even when two features share one, and
            ' only features left at zero are numbered upward from the highest id; SolidWorks gives
            ' every feature of a part its own id.
            part.LastFeatureId = all.Select(Function(f) f.Id).DefaultIfEmpty(0).Max()
            For Each f As Feature In all.Where(Function(g) g.Id = 0)
                f.Id = part.NewFeatureId()
            Next
            Return part
        End Function

        Private Function ReadFeature(ByVal el As XElement, ByVal doc As ModelDoc2, ByVal parent As Feature) As Feature
            Dim type As String = Text(el, "type", "")
            Dim name As String = Text(el, "name", "")
            Dim f As Feature = If(type = "ProfileFeature", New Sketch(doc, name), New Feature(doc, type, name))
            f.ParentFeature = parent
            f.Suppressed = String.Equals(Text(el, "suppressed", "false"), "true", StringComparison.OrdinalIgnoreCase)
            f.Id = CInt(Number(el, "id", 0))
            f.ParentNames = Text(el, "parents", "").Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).ToArray()
            Select Case type
                Case "SolidBodyFolder"
                    Dim folder As New BodyFolder()
                    For Each b As XElement In el.Elements("body")
                        folder.Bodies.Add(New Body2(Numbers(b.Attribute("box").Value).Select(Function(v) v / 1000).ToArray()))
                    Next
                    f.Specific = folder
                Case "RefPlane"
                    f.Specific = New RefPlane(Numbers(Text(el, "normal", "0 0 1")))
                Case "Attribute"
                    Dim a As New Attribute(f)
                    For Each p As XElement In el.Elements("parameter")
                        a.Params.Add(New Parameter(Text(p, "name", ""), Text(p, "value", "")))
                    Next
                    f.Specific = a
            End Select
            For Each fc As XElement In el.Elements("face")
                f.Faces.Add(New Face2(Numbers(Text(fc, "normal", "0 0 1")), CInt(Number(fc, "edges", 0))))
            Next
            If TypeOf f Is Sketch Then
                For Each p As XElement In el.Elements("point")
                    CType(f, Sketch).Points.Add(New SketchPoint(Number(p, "x", 0) / 1000, Number(p, "y", 0) / 1000, Number(p, "z", 0) / 1000))
                Next
            End If
            For Each d As XElement In el.Elements("dimension")
                f.Dimensions(Text(d, "name", "")) = New Dimension(Number(d, "value", 0) / 1000)
            Next
            For Each c As XElement In el.Elements("feature")
                f.SubFeatures.Add(ReadFeature(c, doc, f))
            Next
            Return f
        End Function

        Private Function Text(ByVal el As XElement, ByVal name As String, ByVal fallback As String) As String
            Dim a As XAttribute = el.Attribute(name)
            Return If(a Is Nothing, fallback, a.Value)
        End Function

        Private Function Number(ByVal el As XElement, ByVal name As String, ByVal fallback As Double) As Double
            Dim a As XAttribute = el.Attribute(name)
            Return If(a Is Nothing, fallback, Double.Parse(a.Value, Globalization.CultureInfo.InvariantCulture))
        End Function

        Private Function Numbers(ByVal s As String) As Double()
            Return s.Split(New Char() {" "c, ","c, ";"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(t) Double.Parse(t, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function

    End Module

End Namespace
