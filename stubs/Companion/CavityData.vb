' Stand-in for the companion cavity-data reader (VESTReadCavityData965.Extensions.classes.CavityData).
' It reads one cavity feature ("RevCut") through the CAD calls only:
'  - data: string parameters of the feature's Attribute sub-features (the first one that has a parameter wins),
'    named CavityVersion, CavityType, CavityID, ComponentID, FootPrintID, IsFootPrint, FaceLocation,
'    ApparentFaceLocation, IsDimensionedFromThisCav, IsVirtual, IsSunCavity, NumberOfPorts, Port<n>Diameter,
'    Port<n>Flow, Port<n>Type, Port<n>NetName, Port<n>Rank, Port<n>Depth (n = 1..), Circle<n>Dia, Circle<n>Depth,
'    Circle0Angle, DrillDia, InsertionDepth, AngleAlpha, AngleBeta, LSDepth, LSCircleNumber, Free1, Free5, Free6,
'    and optionally Axis ("x y z") and the sketch names below. Values are kept as written (part length unit).
'  - sketches: SelectionSketch, FootPrintSelectionSketch, FootPrintEnvelopeSketch name ProfileFeature features
'    (sub-features of the cavity first, then anywhere in the part); without SelectionSketch the cavity's first
'    ProfileFeature sub-feature is its selection sketch. The cavity centre is the selection sketch's first point.
Namespace VESTReadCavityData965.Extensions.classes

    Public Class CavityData
        Private ReadOnly app As SldWorks
        Private ReadOnly feat As Feature
        Private ReadOnly doc As ModelDoc2
        Private ReadOnly unit As swLengthUnit_e
        Private attrs As List(Of SolidWorks.Interop.sldworks.Attribute)
        Private profiles As List(Of Feature)

        ''' <summary>When True, callers name the virtual-structure parameter with an "L" suffix.</summary>
        Public Shared Property IsMDToolsLite As Boolean

        Public Sub New(ByVal swApp As SldWorks, ByVal oFeature As Feature, ByVal oPartDoc As ModelDoc2, Optional ByVal nUnit As swLengthUnit_e = swLengthUnit_e.swMETER)
            app = swApp : feat = oFeature : doc = oPartDoc : unit = nUnit
        End Sub

        ''' <summary>Collects the feature's attribute and sketch sub-features; True when cavity data is there.</summary>
        Public Function PrepareCavityForRead() As Boolean
            attrs = New List(Of SolidWorks.Interop.sldworks.Attribute) : profiles = New List(Of Feature)
            If feat Is Nothing Then Return False
            Dim f As Feature = feat.GetFirstSubFeature
            Do While f IsNot Nothing
                Select Case f.GetTypeName
                    Case "Attribute" : attrs.Add(f.GetSpecificFeature2)
                    Case "ProfileFeature" : profiles.Add(f)
                End Select
                f = f.GetNextSubFeature
            Loop
            Return Value("CavityType") <> "" OrElse Value("CavityID") <> ""
        End Function

        Private Function Value(ByVal name As String) As String
            If attrs Is Nothing Then PrepareCavityForRead()
            For Each a As SolidWorks.Interop.sldworks.Attribute In attrs
                Dim p As Parameter = a.GetParameter(name)
                If p IsNot Nothing Then Return Trim(p.GetStringValue)
            Next
            Return ""
        End Function

        Private Function Num(ByVal name As String) As String
            Dim s As String = Value(name)
            Return If(s = "", "0", s)
        End Function

        Private Function Flag(ByVal name As String) As Boolean
            Select Case UCase(Value(name))
                Case "1", "TRUE", "YES" : Return True
                Case Else : Return False
            End Select
        End Function

        Public ReadOnly Property swFeature As Feature
            Get
                Return feat
            End Get
        End Property
        Public ReadOnly Property CavityVersion As String
            Get
                Return Value("CavityVersion")
            End Get
        End Property
        Public ReadOnly Property CavityType As String
            Get
                Return Value("CavityType")
            End Get
        End Property
        Public ReadOnly Property CavityID As String
            Get
                Return Value("CavityID")
            End Get
        End Property
        Public ReadOnly Property ComponentID As String
            Get
                Return Value("ComponentID")
            End Get
        End Property
        Public ReadOnly Property FootPrintID As String
            Get
                Return Value("FootPrintID")
            End Get
        End Property
        Public ReadOnly Property IsFootPrint As Boolean
            Get
                Return Flag("IsFootPrint")
            End Get
        End Property
        Public ReadOnly Property IsDimensionedFromThisCav As Boolean
            Get
                Return Flag("IsDimensionedFromThisCav")
            End Get
        End Property
        Public ReadOnly Property IsVirtual As Boolean
            Get
                Return Flag("IsVirtual")
            End Get
        End Property
        Public ReadOnly Property IsSunCavity As Boolean
            Get
                Return Flag("IsSunCavity")
            End Get
        End Property
        Public ReadOnly Property FaceLocation As String
            Get
                Return UCase(Value("FaceLocation"))
            End Get
        End Property
        ''' <summary>The face the cavity is seen on; FaceLocation when not given separately.</summary>
        Public ReadOnly Property ApparentFaceLocation As String
            Get
                Dim s As String = UCase(Value("ApparentFaceLocation"))
                Return If(s = "", FaceLocation, s)
            End Get
        End Property
        Public ReadOnly Property NumberOfPorts As String
            Get
                Return Num("NumberOfPorts")
            End Get
        End Property
        Public ReadOnly Property Circle0Depth As String
            Get
                Return Num("Circle0Depth")
            End Get
        End Property
        Public ReadOnly Property Circle0Angle As String
            Get
                Return Num("Circle0Angle")
            End Get
        End Property
        Public ReadOnly Property InsertionDepth As String
            Get
                Return Num("InsertionDepth")
            End Get
        End Property
        Public ReadOnly Property AngleAlpha As String
            Get
                Return Num("AngleAlpha")
            End Get
        End Property
        Public ReadOnly Property AngleBeta As String
            Get
                Return Num("AngleBeta")
            End Get
        End Property
        Public ReadOnly Property LSDepth As String
            Get
                Return Num("LSDepth")
            End Get
        End Property
        Public ReadOnly Property LSCircleNumber As String
            Get
                Return Num("LSCircleNumber")
            End Get
        End Property
        Public ReadOnly Property Free1 As String
            Get
                Return Value("Free1")
            End Get
        End Property
        Public ReadOnly Property Free5 As String
            Get
                Return Num("Free5")
            End Get
        End Property
        Public ReadOnly Property Free6 As String
            Get
                Return Value("Free6")
            End Get
        End Property

        Public Function GetPortDiameter(ByVal i As Short) As String
            Return Num("Port" & i & "Diameter")
        End Function
        Public Function GetPortDepth(ByVal i As Short) As String
            Return Num("Port" & i & "Depth")
        End Function
        ''' <summary>Port flow (lpm); 0 when not given.</summary>
        Public Function GetPortFlow(ByVal i As Short) As Double
            Return Val(Num("Port" & i & "Flow"))
        End Function
        Public Function GetPortType(ByVal i As Short) As String
            Return Value("Port" & i & "Type")
        End Function
        Public Function GetPortNetName(ByVal i As Short) As String
            Return Value("Port" & i & "NetName")
        End Function
        Public Function GetPortRank(ByVal i As Short) As Integer
            Return CInt(Val(Num("Port" & i & "Rank")))
        End Function
        Public Function GetCircleDia(ByVal i As Short) As String
            Return Num("Circle" & i & "Dia")
        End Function
        Public Function GetCircleDepth(ByVal i As Short) As String
            Return Num("Circle" & i & "Depth")
        End Function
        Public Function GetDrillDia() As String
            Return Num("DrillDia")
        End Function

        ' ---- sketches and geometry ----

        Private Function FindSketch(ByVal paramName As String, ByVal firstProfileIfUnnamed As Boolean) As Feature
            Dim name As String = Value(paramName)
            If name = "" Then
                If firstProfileIfUnnamed AndAlso profiles.Count > 0 Then Return profiles(0)
                Return Nothing
            End If
            For Each f As Feature In profiles
                If UCase(f.Name) = UCase(name) Then Return f
            Next
            If doc Is Nothing Then Return Nothing
            Return doc.FeatureByName(name)
        End Function

        Private Shared Function AsSketch(ByVal f As Feature) As Sketch
            If f Is Nothing Then Return Nothing
            If TypeOf f Is Sketch Then Return f
            Return f.GetSpecificFeature2
        End Function

        Public Sub GetCavitySelectionSketch(ByRef oSketch As Sketch)
            oSketch = AsSketch(FindSketch("SelectionSketch", True))
        End Sub
        Public Sub GetFootPrintSelectionSketch(ByRef oSketch As Sketch)
            oSketch = AsSketch(FindSketch("FootPrintSelectionSketch", False))
        End Sub
        Public Sub GetFootPrintEnvelopeSketch(ByRef oSketch As Sketch)
            oSketch = AsSketch(FindSketch("FootPrintEnvelopeSketch", False))
        End Sub

        ''' <summary>The first point of the selection sketch (Nothing without one).</summary>
        Public Sub GetCavityCenterSketchPoint(ByRef oPoint As SketchPoint)
            oPoint = Nothing
            Dim s As Sketch = Nothing
            GetCavitySelectionSketch(s)
            If s Is Nothing Then Exit Sub
            Dim pts As Object = s.GetSketchPoints2
            If pts IsNot Nothing AndAlso UBound(pts) >= 0 Then oPoint = pts(0)
        End Sub

        ''' <summary>The cavity centre in model space, in the unit given to the constructor (metres by default).</summary>
        Public Sub CavityCenterModelCord(ByRef oPoint As MathPoint)
            Dim sp As SketchPoint = Nothing
            GetCavityCenterSketchPoint(sp)
            If sp Is Nothing Then oPoint = Nothing : Exit Sub
            Dim u As New Utility
            Dim d() As Double = {u.GetValueFromInternalUnit(sp.X, unit), u.GetValueFromInternalUnit(sp.Y, unit), u.GetValueFromInternalUnit(sp.Z, unit)}
            oPoint = app.GetMathUtility.CreatePoint(d)
        End Sub

        ''' <summary>The outward face normal: parameter Axis ("x y z") if given, else from the face letter.</summary>
        Public Sub CavityAxis(ByRef oVector As MathVector)
            Dim d(2) As Double
            Dim s() As String = Value("Axis").Replace(",", " ").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If s.Length = 3 Then
                For k As Integer = 0 To 2 : d(k) = Val(s(k)) : Next
            Else
                Dim face As String = FaceLocation
                If face = "" Then face = ApparentFaceLocation
                Select Case face
                    Case "A" : d(1) = 1
                    Case "B" : d(2) = 1
                    Case "C" : d(1) = -1
                    Case "D" : d(0) = -1
                    Case "E" : d(0) = 1
                    Case "F" : d(2) = -1
                End Select
            End If
            oVector = app.GetMathUtility.CreateVector(d)
        End Sub

        ''' <summary>Moves the points of the cavity's own sketches so that its centre lands on oPoint.</summary>
        Public Function MoveCavity(ByVal oPoint As MathPoint) As Boolean
            Dim c As MathPoint = Nothing
            CavityCenterModelCord(c)
            If c Is Nothing OrElse oPoint Is Nothing Then Return False
            Dim u As New Utility
            Dim delta(2) As Double
            For k As Integer = 0 To 2
                delta(k) = u.ChangeValueInInternalUnit(oPoint.ArrayData(k) - c.ArrayData(k), unit)
            Next
            Dim sketches As New List(Of Object)
            Dim own As Sketch = Nothing
            GetCavitySelectionSketch(own)
            If own IsNot Nothing Then sketches.Add(own)
            For Each f As Feature In profiles
                Dim s As Sketch = AsSketch(f)
                If s IsNot Nothing AndAlso Not sketches.Contains(s) Then sketches.Add(s)
            Next
            For Each s As Sketch In sketches
                Dim pts As Object = s.GetSketchPoints2
                If pts Is Nothing Then Continue For
                For Each p As SketchPoint In pts
                    p.X += delta(0) : p.Y += delta(1) : p.Z += delta(2)
                Next
            Next
            Return True
        End Function
    End Class

End Namespace
