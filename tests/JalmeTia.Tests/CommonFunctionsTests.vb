' Test helper: a part-only model file written from feature elements (attributes in single quotes) and
' opened in a fresh stand-in application; the part is the active document.
Friend Module PartModel

    ''' <summary>
    ''' Writes a fresh, uniquely named file under the temp folder, so no two tests share a model;
    ''' the part element carries the length unit (mm unless given), which the pressure and undercut
    ''' tests below depend on.
    ''' </summary>
    Function Open(ByRef app As SldWorks, ByVal features As String, Optional ByVal unit As String = "mm") As PartDoc
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "JalmeTia.Tests")
        IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, Guid.NewGuid().ToString("N") & ".model.xml")
        IO.File.WriteAllText(path, "<model><part path='C:\Manifolds\Part.SLDPRT' unit='" & unit & "'>" & features & "</part></model>")
        ' The caller's app is replaced by a new application on every call, so after a second Open
        ' only the newest part is active; tests that open twice rely on this, because
        ' CommonFunctions calls that take only app see the latest part.
        app = New SldWorks()
        app.OpenModelFile(path)
        ' With no drawing in the file, the part itself is the active document, so ActiveDoc hands
        ' back the part.
        Return app.ActiveDoc
    End Function

    ' Attribute parameters from "Name=Value" pairs.
    Function Params(ByVal ParamArray pairs As String()) As String
        ' Each pair splits at its first "=": the name is the text before it and the value is all
        ' that follows, so "Centeroffset=D1;0.5" gives the value "D1;0.5" and "VESTNETCOLOR="
        ' gives an empty value.
        Return String.Concat(pairs.Select(Function(p) "<parameter name='" & p.Split("="c)(0) & "' value='" & p.Substring(p.IndexOf("="c) + 1) & "'/>"))
    End Function

    Function Attribute(ByVal name As String, ByVal ParamArray pairs As String()) As String
        ' A free-standing attribute feature at part level, as used below for the pressure unit,
        ' the net colours, the block attribute and the schematic data.
        Return "<feature type='Attribute' name='" & name & "'>" & Params(pairs) & "</feature>"
    End Function

    ' A cavity (RevCut): inner elements first, then its data attribute (when any parameters are given).
    Function Cavity(ByVal name As String, ByVal data As String, Optional ByVal inner As String = "", Optional ByVal parents As String = "") As String
        ' The parents attribute is always written, empty when none is given; empty data writes no
        ' "-Data" attribute, which is how UC1, UC2, V1 and BARE below carry nothing but their
        ' sketch.
        Return "<feature type='RevCut' name='" & name & "' parents='" & parents & "'>" & inner &
            If(data = "", "", "<feature type='Attribute' name='" & name & "-Data'>" & data & "</feature>") & "</feature>"
    End Function

    Function Data(ByVal app As SldWorks, ByVal part As ModelDoc2, ByVal name As String) As CavityData
        ' Wraps the named feature in a CavityData together with the app and the part; the names
        ' are those given to Cavity.
        Return New CavityData(app, part.FeatureByName(name), part)
    End Function

End Module

' Jobs 11 to 19: CommonFunctions called by another add-in on a part in the CAD stand-in, with the companion
' replacements; then the rules those jobs rest on.
Public Class CommonFunctionsTests

    <Fact>
    Public Sub Job11_SideLettersFromFacesAndPlanesAndPreferredFaceNames()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = PartModel.Open(app,
            PartModel.Cavity("P1", "", "<face normal='0 1 0' edges='1'/><face normal='0.6 0.8 0' edges='1'/><face normal='0 0 -1' edges='1'/><face normal='0.6 0.6 0.53' edges='1'/>") &
            "<feature type='RefPlane' name='Left Plane' normal='-1 0 0'/>")
        Dim faces As Object() = part.FeatureByName("P1").GetFaces
        ' DecideFaceSide gives A both for the +Y normal and for (0.6, 0.8, 0), whose largest
        ' component is Y, while DecideActualFaceSide gives A only for the exact axis normal; the
        ' -Z face is F in both, and the skewed normal gets no side in either.
        Assert.Equal({"A", "A", "F", ""}, faces.Select(Function(f) CommonFunctions.DecideFaceSide(f)).ToArray())
        Assert.Equal({"A", "", "F", ""}, faces.Select(Function(f) CommonFunctions.DecideActualFaceSide(f)).ToArray())
        ' A plane whose normal is -X reads as face D.
        Assert.Equal("D", CommonFunctions.DecideFaceSideFromRefPlane(part.FeatureByName("Left Plane").GetSpecificFeature2))
        ' The masks here hold one bit per face, A=1, B=2, C=4, D=8, E=16, F=32: face F passes 32
        ' but not 31, and 37 = 32 + 4 + 1 names Top, Bottom and Back.
        Assert.True(CommonFunctions.IsOnPreferredFace(CType(faces(2), Face2), 32))
        Assert.False(CommonFunctions.IsOnPreferredFace(CType(faces(2), Face2), 31))
        Assert.True(CommonFunctions.IsOnPreferredFace(CType(faces(3), Face2), 1)) ' no side: preferred
        Assert.Equal("Top, Bottom, Back", CommonFunctions.PreferredFaces(37))
        ' An empty mask names no faces.
        Assert.Equal("", CommonFunctions.PreferredFaces(0))
    End Sub

    <Fact>
    Public Sub PreferredFaceMasks()
        ' Mask 10 = 2 + 8 holds only B and D, so C fails; 31 lacks bit 32 for F, and 62 lacks bit
        ' 1 for A.
        Assert.True(CommonFunctions.IsOnPreferredFace("D", 10))
        Assert.True(CommonFunctions.IsOnPreferredFace("B", 10))
        Assert.False(CommonFunctions.IsOnPreferredFace("C", 10))
        Assert.False(CommonFunctions.IsOnPreferredFace("F", 31))
        Assert.True(CommonFunctions.IsOnPreferredFace("A", 1))
        Assert.False(CommonFunctions.IsOnPreferredFace("A", 62))
        ' Both 0 and the full mask 63 accept any face, and a blank side letter passes whatever the
        ' mask.
        Assert.True(CommonFunctions.IsOnPreferredFace("C", 0))
        Assert.True(CommonFunctions.IsOnPreferredFace("C", 63))
        Assert.True(CommonFunctions.IsOnPreferredFace(" ", 1))
    End Sub

    Private Shared Function RankingPart(ByRef app As SldWorks) As PartDoc
        ' CV1 has two ports, the second with diameter 0; PORT1, FREE and DH1 each store Port1Rank
        ' 2, FREE also sets Free6, and DH0 is a footprint DH with no rank.
        Return PartModel.Open(app,
            PartModel.Cavity("CV1", PartModel.Params("CavityType=CV", "NumberOfPorts=2", "DrillDia=10",
                "Port1Diameter=10", "Port1Flow=20", "Port1Type=Pressure", "Port2Diameter=0", "Port2Flow=60", "Port2Type=Tank", "Port2NetName=T2")) &
            PartModel.Cavity("PORT1", PartModel.Params("CavityType=Port", "Port1Rank=2", "Port1Flow=15", "Port1Type=Pilot", "Port1NetName=X")) &
            PartModel.Cavity("FREE", PartModel.Params("CavityType=Port", "Free6=1", "Port1Rank=2")) &
            PartModel.Cavity("DH1", PartModel.Params("CavityType=DH", "Port1Rank=2")) &
            PartModel.Cavity("DH0", PartModel.Params("CavityType=DH", "IsFootPrint=1")))
    End Function

    <Fact>
    Public Sub Job12_RankingVelocityAndDrillSizeOfCavityPorts()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = RankingPart(app)
        Dim cv As CavityData = PartModel.Data(app, part, "CV1")
        Assert.Equal({0, 1}, {CommonFunctions.GetCavityRank(cv, 1), CommonFunctions.GetCavityRank(cv, 2)})
        Dim flow As Double, type As String = ""
        ' Pairing CV1 port 1 with PORT1 port 1 gives rank 1 and hands back PORT1's flow 15 and
        ' type Pilot through the ByRef flow and type.
        Assert.Equal(1, CommonFunctions.GetNewCavityRank(cv, 1, PartModel.Data(app, part, "PORT1"), 1, flow, type))
        Assert.Equal(15.0, flow)
        Assert.Equal("Pilot", type)
        ' 12.732 m/s is 60 lpm through a 10 mm bore: 60 L/min = 0.001 m³/s over π·0.005² =
        ' 7.854e-5 m², rounded to three places.
        Assert.Equal(12.732, CommonFunctions.Velocity(cv, 2, swLengthUnit_e.swMM, False))
        Assert.Equal(0.0, CommonFunctions.Velocity(cv, 1, swLengthUnit_e.swMM, False))
        ' The inverse: 60 lpm at 12.732 m/s needs a 10 mm bore.
        Assert.Equal(10.0, CommonFunctions.GetXDrillDiaFromNominalVelocity(cv, 2, swLengthUnit_e.swMM, False, 12.732))
        ' False selects metric units and True selects US units.
        Assert.Equal("lpm m/s", CommonFunctions.EEUnitFlow(False) & " " & CommonFunctions.EEUnitVelocity(False))
        Assert.Equal("gpm ft/s", CommonFunctions.EEUnitFlow(True) & " " & CommonFunctions.EEUnitVelocity(True))
    End Sub

    <Fact>
    Public Sub CavityRankRules()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = RankingPart(app)
        ' PORT1's stored rank 2 reads as 1, while DH1 with the same stored rank keeps 2, so the
        ' result depends on the cavity type and Free6, not on the stored value alone.
        Assert.Equal(1, CommonFunctions.GetCavityRank(PartModel.Data(app, part, "PORT1"), 1))
        Assert.Equal(2, CommonFunctions.GetCavityRank(PartModel.Data(app, part, "FREE"), 1)) ' Free6 = 1: its own rank
        Assert.Equal(2, CommonFunctions.GetCavityRank(PartModel.Data(app, part, "DH1"), 1))
        Assert.Equal(1, CommonFunctions.GetCavityRank(PartModel.Data(app, part, "DH0"), 1)) ' a footprint DH
        Dim flow As Double = 0, type As String = ""
        ' Rank 2 maps to 3; a second cavity without flow keeps the first one's flow.
        Assert.Equal(3, CommonFunctions.GetNewCavityRank(PartModel.Data(app, part, "DH1"), 1, PartModel.Data(app, part, "FREE"), 1, flow, type))
        ' Here the first cavity, CV1 port 2, has its own flow 60 and type Tank, and both come back
        ' through the ByRef arguments.
        Assert.Equal(2, CommonFunctions.GetNewCavityRank(PartModel.Data(app, part, "CV1"), 2, PartModel.Data(app, part, "DH1"), 1, flow, type))
        Assert.Equal(60.0, flow)
        Assert.Equal("Tank", type)
    End Sub

    <Fact>
    Public Sub VelocityAndDrillSizeInBothUnitSystems()
        ' The same 12.732 m/s comes from 10 mm or 10/25.4 in: the length unit only says how the
        ' diameter is given, and the last flag picks lpm or gpm; in US units, 10 gpm through 0.5
        ' in gives 0.4085·10/0.5² = 16.34 ft/s.
        Assert.Equal(12.732, CommonFunctions.VelocityFromDiaFlow(10, 60, swLengthUnit_e.swMM, False))
        Assert.Equal(12.732, CommonFunctions.VelocityFromDiaFlow(10 / 25.4, 60, swLengthUnit_e.swINCHES, False))
        Assert.Equal(16.34, CommonFunctions.VelocityFromDiaFlow(0.5, 10, swLengthUnit_e.swINCHES, True))
        Assert.Equal(16.34, CommonFunctions.VelocityFromDiaFlow(12.7, 10, swLengthUnit_e.swMM, True))
        ' Zero flow gives zero velocity, and below a zero diameter, instead of failing.
        Assert.Equal(0.0, CommonFunctions.VelocityFromDiaFlow(10, 0, swLengthUnit_e.swMM, False))
        ' The drill diameter comes back in the length unit asked for: the 10 mm bore reads as
        ' 0.394 in, and 0.5 in as 12.7 mm.
        Assert.Equal(0.394, CommonFunctions.GetXDrillDiaFromVelocity(60, swLengthUnit_e.swINCHES, False, 12.732))
        Assert.Equal(0.5, CommonFunctions.GetXDrillDiaFromVelocity(10, swLengthUnit_e.swINCHES, True, 16.34))
        Assert.Equal(12.7, CommonFunctions.GetXDrillDiaFromVelocity(10, swLengthUnit_e.swMM, True, 16.34))
        Assert.Equal(0.0, CommonFunctions.GetXDrillDiaFromVelocity(0, swLengthUnit_e.swMM, False, 5))
    End Sub

    Private Shared Function PsiPart(ByRef app As SldWorks) As PartDoc
        ' A part whose pressure-unit attribute names psi; without that attribute, the unit follows
        ' the part's length unit, as the next test shows.
        Return PartModel.Open(app, PartModel.Attribute("VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT", "PartPressureUnit=psi"))
    End Function

    <Fact>
    Public Sub Job13_PressureToAndFromThePartsUnit()
        Dim app As SldWorks = Nothing
        ' The returned part is not needed: it is now the new app's active document, which is all
        ' the pressure calls read.
        PsiPart(app)
        Dim unit As String = ""
        ' 150 bar is 150 × 14.5038 = 2175.57 psi in the psi part, and the unit used comes back
        ' through unit.
        Assert.Equal(2175.57, CommonFunctions.ConvertPressureToCurrentUnit(app, "150 bar", unit, False, ""))
        Assert.Equal("psi", unit)
        ' A new value in the part unit, written in the old text's form, reads back as that value.
        Dim stored As String = CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "10 bar", "145.04")
        Assert.Equal(145.04, CommonFunctions.ConvertPressureToCurrentUnit(app, stored, unit, False, ""))
        ' When the old text is already in psi, the new value is kept as given, in the "value;unit"
        ' form.
        Assert.Equal("200;psi", CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "10 psi", "200"))
    End Sub

    <Fact>
    Public Sub PressureUnitFallbackAndTextForms()
        Dim app As SldWorks = Nothing, unit As String = ""
        Dim metric As PartDoc = PartModel.Open(app, "")
        ' No pressure-unit attribute gives an empty unit, and the mm part then works in bar: 10
        ' psi is 0.69 bar.
        Assert.Equal("", CommonFunctions.GetpartPressureUnit(metric))
        Assert.Equal(0.69, CommonFunctions.ConvertPressureToCurrentUnit(app, "10 psi", unit, False, ""))
        Assert.Equal("bar", unit)
        ' With the fourth argument True, a bare number is read in the unit implied by the given
        ' length unit, psi for "inch" and bar for "mm", so 10 becomes 0.69 bar or stays 10.
        Assert.Equal(0.69, CommonFunctions.ConvertPressureToCurrentUnit(app, "10", unit, True, "inch"))
        Assert.Equal(10.0, CommonFunctions.ConvertPressureToCurrentUnit(app, "10", unit, True, "mm"))
        ' Blank text converts to 0 and still reports bar.
        Assert.Equal(0.0, CommonFunctions.ConvertPressureToCurrentUnit(app, " ", unit, False, ""))
        Assert.Equal("bar", unit)
        ' A new inch part replaces the active document; without a pressure attribute it works in
        ' psi, and a bare number is taken as psi.
        PartModel.Open(app, "", "inch")
        Assert.Equal(100.0, CommonFunctions.ConvertPressureToCurrentUnit(app, "100", unit, False, ""))
        Assert.Equal("psi", unit)
        Dim psi As PartDoc = PsiPart(app)
        Assert.Equal("psi", CommonFunctions.GetpartPressureUnit(psi))
        ' The "value;unit" form is read as well as the spaced one: 10 bar = 145.04 psi.
        Assert.Equal(145.04, CommonFunctions.ConvertPressureToCurrentUnit(app, "10;bar", unit, False, ""))
        ' With an old text that is empty or has no unit, the new value comes back bare; when a
        ' unit follows ";", that unit is appended to the new value.
        Assert.Equal("7", CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "", "7"))
        Assert.Equal("7", CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "3", "7"))
        Assert.Equal("7;psi", CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "3;psi", "7"))
        Dim stored As String = CommonFunctions.ConvertCurrentUnitPressureToOtherUnits(app, "3;bar", "145.04")
        ' A bar old text round-trips as in Job13: the stored text reads back as the 145.04 psi
        ' that was written.
        Assert.Equal(145.04, CommonFunctions.ConvertPressureToCurrentUnit(app, stored, unit, False, ""))
    End Sub

    <Fact>
    Public Sub Job14_VirtualAttributesOnThePartAndOnACavity()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = PartModel.Open(app, PartModel.Cavity("V1", "", "<feature type='ProfileFeature' name='V1-Sketch'/>"))
        ' StoreVirtualPartAttribute marks the part with design mode "Virtual", which
        ' LayoutVariables.IsVirtualMode then reports.
        CommonFunctions.StoreVirtualPartAttribute(app, part)
        Assert.Equal("Virtual", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTDESIGNMODE))
        Assert.True(LayoutVariables.IsVirtualMode(app, part, False))
        ' IDs are kept as one ";"-joined string; removing "34" drops just that entry and its
        ' separator, giving "12;345", and leaves the longer "345" alone.
        CommonFunctions.SetVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS, "12;34;345")
        Assert.Equal("12;34;345", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS))
        CommonFunctions.VirtualPartAttributeRemoveCavID(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS, "34")
        Assert.Equal("12;345", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS))

        Dim cavity As Feature = part.FeatureByName("V1")
        ' The cavity's attribute feature is named ATTB_SET_VESTMDTOOLSVIRTUAL followed by the
        ' cavity's feature ID, so it can be found by name.
        Assert.True(CommonFunctions.StoreVirtualCavityAttribute(app, part, cavity))
        Assert.NotNull(part.FeatureByName(CommonFunctions.ATTB_SET_VESTMDTOOLSVIRTUAL & cavity.GetID))
        CommonFunctions.SetVirtualCavAttribute(app, part, cavity, CommonFunctions.ATTB_PARENTFEATUREID, "7")
        Assert.Equal("7", CommonFunctions.GetStoredVirtualCavAttribute(app, part, cavity, CommonFunctions.ATTB_PARENTFEATUREID))
        ' An unknown parameter reads as an empty string, not an error.
        Assert.Equal("", CommonFunctions.GetStoredVirtualCavAttribute(app, part, cavity, "NoSuchParameter"))
    End Sub

    <Fact>
    Public Sub VirtualPartAttributeMadeByASetOrARemoveFirst()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = PartModel.Open(app, "")
        ' Setting a value before StoreVirtualPartAttribute creates the part attribute on the spot.
        CommonFunctions.SetVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS, "5")
        ' Storing on the existing attribute leaves the stored value alone.
        CommonFunctions.StoreVirtualPartAttribute(app, part)
        Assert.Equal("5", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS))
        ' A value for a parameter the feature lacks is stored, and the others are kept.
        CommonFunctions.SetVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALCAVITIES, "12")
        Assert.Equal("12", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALCAVITIES))
        Assert.Equal("5", CommonFunctions.GetStoredVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALSLOTS))
        Assert.Equal("", CommonFunctions.GetStoredVirtualPartAttribute(app, part, "NoSuchParameter"))
        ' Opening again gives a fresh app and part, so nothing carries over: an unset parameter
        ' reads empty, and a remove on a part without the attribute still creates it.
        Dim other As PartDoc = PartModel.Open(app, "")
        Assert.Equal("", CommonFunctions.GetStoredVirtualPartAttribute(app, other, CommonFunctions.ATTB_VESTVIRTUALSLOTS))
        CommonFunctions.VirtualPartAttributeRemoveCavID(app, other, CommonFunctions.ATTB_VESTVIRTUALUNDERCUTS, "3")
        Assert.NotNull(other.FeatureByName(CommonFunctions.ATTB_SET_VESTMDTOOLSVIRTUALPART))
    End Sub

    ' A part with a CV parent cavity on face A and two undercuts (virtual attributes only) whose centres are
    ' the first points of their sketches.
    Private Shared Function UndercutPart(ByRef app As SldWorks) As PartDoc
        Dim part As PartDoc = PartModel.Open(app,
            PartModel.Cavity("CV1", PartModel.Params("CavityType=CV", "FaceLocation=A", "AngleAlpha=30", "AngleBeta=10")) &
            PartModel.Cavity("CV2", PartModel.Params("CavityType=CV", "FaceLocation=B", "AngleAlpha=30", "AngleBeta=0")) &
            PartModel.Cavity("UC1", "", "<feature type='ProfileFeature' name='UC1-Sketch'><point x='10' y='50' z='10'/></feature>") &
            PartModel.Cavity("UC2", "", "<feature type='ProfileFeature' name='UC2-Sketch'><point x='20' y='50' z='10'/></feature>"))
        CommonFunctions.StoreVirtualPartAttribute(app, part)
        Dim ids As New List(Of String)
        For Each uc As String In {"UC1", "UC2"}
            Dim f As Feature = part.FeatureByName(uc)
            CommonFunctions.StoreVirtualCavityAttribute(app, part, f)
            CommonFunctions.SetVirtualCavAttribute(app, part, f, CommonFunctions.ATTB_ENTITYTYPE, "UnderCut")
            ids.Add(CStr(f.GetID))
        Next
        CommonFunctions.SetVirtualCavAttribute(app, part, part.FeatureByName("UC1"), CommonFunctions.ATTB_PARENTFEATUREID, CStr(part.FeatureByName("CV1").GetID))
        CommonFunctions.SetVirtualCavAttribute(app, part, part.FeatureByName("UC2"), CommonFunctions.ATTB_PARENTFEATUREID, CStr(part.FeatureByName("CV2").GetID))
        ' The undercut list uses the same ";"-joined form as the slot list, here with a trailing
        ' ";".
        CommonFunctions.SetVirtualPartAttribute(app, part, CommonFunctions.ATTB_VESTVIRTUALUNDERCUTS, String.Join(";", ids) & ";")
        Return part
    End Function

    Private Shared Function SketchPointOf(ByVal part As PartDoc, ByVal sketch As String) As Double()
        Dim p As SketchPoint = CType(part.FeatureByName(sketch), Sketch).GetSketchPoints2()(0)
        ' Rounding to nine places removes floating-point noise from the mm-to-metre scaling, so
        ' exact Assert.Equal comparisons hold.
        Return {Math.Round(p.X, 9), Math.Round(p.Y, 9), Math.Round(p.Z, 9)}
    End Function

    <Fact>
    Public Sub Job15_UndercutMovesWithItsParentCavityOnly()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = UndercutPart(app)
        Dim parent As CavityData = PartModel.Data(app, part, "CV1")
        ' Moving CV1 by 0.002 shifts only its own undercut, UC1, from 0.05 to 0.052 m in Y, while
        ' UC2, whose parent is CV2, stays put; the call itself returns False.
        Assert.False(CommonFunctions.MovedAttachedUnderCut(app, part, parent, 0.002))
        Assert.Equal({0.01, 0.052, 0.01}, SketchPointOf(part, "UC1-Sketch"))
        Assert.Equal({0.02, 0.05, 0.01}, SketchPointOf(part, "UC2-Sketch"))
        ' CV1 (face A, beta 10) needs a 180° alpha correction, and CV2 (face B, beta 0) needs
        ' none.
        Assert.Equal(180.0, CommonFunctions.GetAlphaAngleCorrectonValue(parent))
        Assert.Equal(0.0, CommonFunctions.GetAlphaAngleCorrectonValue(PartModel.Data(app, part, "CV2")))
    End Sub

    <Fact>
    Public Sub ParentPortIndexOfAnUndercut()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = PartModel.Open(app,
            PartModel.Cavity("CV", PartModel.Params("CavityType=CV", "NumberOfPorts=2", "Port1Diameter=0.5", "Port1Depth=1", "Port2Diameter=0", "Port2Depth=2")) &
            PartModel.Cavity("PORT", PartModel.Params("CavityType=Port", "InsertionDepth=1-1/4")) &
            PartModel.Cavity("DH", PartModel.Params("CavityType=DH")), "inch")
        ' Port 1's band is its depth 1 in, plus or minus half its 0.5 in diameter, 0.75 to 1.25;
        ' each call gives an undercut start and width in inches.
        Dim cv As CavityData = PartModel.Data(app, part, "CV")
        Assert.Equal(1S, CommonFunctions.GetParentCavityPortIndexForUC(cv, 0.6, 0.3))  ' ends inside 0.75..1.25
        Assert.Equal(1S, CommonFunctions.GetParentCavityPortIndexForUC(cv, 0.5, 1.0))  ' covers the band
        ' 1.5 to 1.7 misses port 1's band and gives -1, while 2.1 to 2.3 gives port 2.
        Assert.Equal(-1S, CommonFunctions.GetParentCavityPortIndexForUC(cv, 1.5, 0.2))
        Assert.Equal(2S, CommonFunctions.GetParentCavityPortIndexForUC(cv, 2.1, 0.2))
        ' With the last argument True, start and width are in metres: 0.6 in × 0.0254 finds the
        ' same port 1.
        Assert.Equal(1S, CommonFunctions.GetParentCavityPortIndexForUC(cv, 0.6 * 0.0254, 0.3 * 0.0254, True))
        Dim port As CavityData = PartModel.Data(app, part, "PORT")
        ' For a port cavity, the band edge is its insertion depth 1-1/4 = 1.25 in: 1.0 to 1.2
        ' stops short and gives -1, while 1.1 to 1.3 crosses it and gives 1.
        Assert.Equal(-1S, CommonFunctions.GetParentCavityPortIndexForUC(port, 1.0, 0.2))
        Assert.Equal(1S, CommonFunctions.GetParentCavityPortIndexForUC(port, 1.1, 0.2))
        ' A DH cavity answers port 1 wherever the undercut lies.
        Assert.Equal(1S, CommonFunctions.GetParentCavityPortIndexForUC(PartModel.Data(app, part, "DH"), 9, 1))
    End Sub

    ' A slot, an undercut whose parent (by GUID in Free1) is a port, the undercut's profile sketch found through
    ' its parents, and a virtual undercut.
    Private Shared Function DimTextPart(ByRef app As SldWorks, Optional ByVal offsetDim As String = "0.25") As PartDoc
        Return PartModel.Open(app,
            PartModel.Cavity("SLOT", PartModel.Params("CavityType=Slot", "Circle0Dia=6.3456", "Circle0Depth=4", "Circle0Angle=12")) &
            PartModel.Cavity("PARENT", PartModel.Params("CavityType=Port", "CavityID=G-PARENT", "Circle0Depth=0.3")) &
            "<feature type='ProfileFeature' name='UCProfile'><dimension name='D1' value='" & offsetDim & "'/>" &
                PartModel.Attribute("Cavity-ID-UC", "REFFEATUREID=G-UC") & "</feature>" &
            "<feature type='Extrusion' name='Base' parents='UCProfile'/>" &
            PartModel.Cavity("UC", PartModel.Params("CavityType=UnderCut", "CavityID=G-UC", "Free1=G-PARENT", "Circle0Dia=10",
                "Circle0Depth=1/2", "Circle0Angle=0.2", "Centeroffset=D1;0.5"), "<feature type='ProfileFeature' name='UC-Sketch'/>", "Base") &
            PartModel.Cavity("VUC", PartModel.Params("CavityType=UnderCut", "IsVirtual=1", "Free5=0.75"), "<feature type='ProfileFeature' name='VUC-Sketch'/>"))
    End Function

    <Fact>
    Public Sub Job16_SlotAndUndercutDimensionTextOffsetAndSelectionSketch()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = DimTextPart(app)
        Dim template As String = " for &$dia& mm"
        ' The template is ByRef and comes back as the token found, "$DIA"; the result uppercases
        ' the text, drops the "&" marks and puts in 6.3456 rounded to 2 places, 6.35.
        Assert.Equal("FOR 6.35 MM", CommonFunctions.GetSlotDimValues(part, template, PartModel.Data(app, part, "SLOT"), True, False, False, 0, 2))
        Assert.Equal("$DIA", template)
        Dim uc As CavityData = PartModel.Data(app, part, "UC")
        ' UC's depth is its pocket 1/2 plus its height (Circle0Angle) 0.2 plus its parent port's
        ' Circle0Depth 0.3, which is 1.0, written with three places because the trailing-zero flag
        ' is 1.
        Assert.Equal("DEPTH 1.000", CommonFunctions.GetUnderCutDimValues(app, part, "DEPTH &$DEPTH", uc, False, True, False, 1, 3, swLengthUnit_e.swMM))
        ' With D1 at its default 0.25, the offset reads as the stored 0.5; the next test sets D1
        ' to 0.3.
        Assert.Equal(0.5, CommonFunctions.GetUnderOffset(uc, swLengthUnit_e.swMM))
        Dim sketch As Sketch = Nothing
        ' The sketch found is UCProfile, reached outside the cavity, not the UC-Sketch nested in
        ' it; the slot has no such linked sketch and gives False.
        Assert.True(CommonFunctions.GetSelectionSketch(uc, sketch))
        Assert.Equal("UCProfile", sketch.Name)
        Assert.False(CommonFunctions.GetSelectionSketch(PartModel.Data(app, part, "SLOT"), sketch))
    End Sub

    <Fact>
    Public Sub SlotTemplatesDiaDepthWidthAndStep()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = DimTextPart(app)
        Dim slot As CavityData = PartModel.Data(app, part, "SLOT")
        ' After the template come the diameter, depth and multi-value flags, then the
        ' trailing-zero count; the decimals are fixed at 2.
        Dim expand = Function(t As String, dia As Boolean, depth As Boolean, multi As Boolean, zeros As Short) CommonFunctions.GetSlotDimValues(part, t, slot, dia, depth, multi, zeros, 2)
        ' Trailing-zero flag 1 writes three places (4.000, 6.350, 12.000); with 0 the values are
        ' trimmed to 4 and 12.
        Assert.Equal("4.000", expand("$DEPTH", False, True, False, 1))
        ' $WIDTH reads 12 from this slot's Circle0Angle.
        Assert.Equal("W 12", expand("W &$WIDTH", False, False, False, 0))
        Assert.Equal("6.35 X 4", expand("$dia x $depth", True, False, True, 0))
        Assert.Equal("6.350 X 4.000 X 12.000", expand("$DIA X $DEPTH X $WIDTH", True, False, True, 1))
        ' Without the multi flag, a template with two tokens is only uppercased and stays
        ' unexpanded.
        Assert.Equal("$DIA X $DEPTH", expand("$dia x $depth", True, False, False, 0))
        ' $STEP0 follows the flags: it gives the depth with the depth flag, the diameter with the
        ' diameter and multi flags, and stays literal with neither.
        Assert.Equal("4", expand("$STEP0", False, True, False, 0))
        Assert.Equal("6.35", expand("$STEP0", True, False, True, 0))
        Assert.Equal("$STEP0", expand("$STEP0", False, False, True, 0))
        ' Text with no token is only uppercased.
        Assert.Equal("NO TOKEN", expand("no token", True, False, False, 0))
        Dim uc As CavityData = PartModel.Data(app, part, "UC")
        ' An undercut passed to the slot routine leaves the tokens unexpanded.
        Assert.Equal("$DIA X $DEPTH", CommonFunctions.GetSlotDimValues(part, "$DIA X $DEPTH", uc, True, False, True, 0, 2))
    End Sub

    <Fact>
    Public Sub UndercutTemplatesAndOffsetBranches()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = DimTextPart(app, "0.3")
        Dim uc As CavityData = PartModel.Data(app, part, "UC")
        ' Diameter flag off, no trailing zeros, three decimals, mm.
        Dim expand = Function(t As String, depth As Boolean, multi As Boolean) CommonFunctions.GetUnderCutDimValues(app, part, t, uc, False, depth, multi, 0S, 3, swLengthUnit_e.swMM)
        ' $HEIGHT is the undercut's Circle0Angle, 0.2.
        Assert.Equal("0.2", expand("$HEIGHT", False, False))
        Assert.Equal("10 / 0.2", CommonFunctions.GetUnderCutDimValues(app, part, "$DIA / $HEIGHT", uc, True, False, True, 0S, 3, swLengthUnit_e.swMM))
        Assert.Equal("0.5", expand("$STEP0", True, False)) ' the pocket depth alone
        Assert.Equal("0.3", expand("$OFFSET", False, False)) ' the dimension no longer matches the stored value
        ' $DEPTH is 0.5 + 0.2 + 0.3 = 1, written without trailing zeros, beside the D1 offset of
        ' 0.3.
        Assert.Equal("1 + 0.3", expand("$DEPTH + $OFFSET", True, True))
        ' The virtual undercut's offset is the 0.75 held in its Free5.
        Assert.Equal(0.75, CommonFunctions.GetUnderOffset(PartModel.Data(app, part, "VUC"), swLengthUnit_e.swMM))
        ' A parent GUID that is gone adds no parent depth; an undercut with nothing after its sketch has no offset.
        Dim lone As PartDoc = PartModel.Open(app, PartModel.Cavity("UC", PartModel.Params("CavityType=UnderCut", "Free1=G-GONE", "Circle0Depth=1/2", "Circle0Angle=0.2")) &
            PartModel.Cavity("BARE", "", "<feature type='ProfileFeature' name='BARE-Sketch'/>"))
        ' Here the depth is 0.5 pocket + 0.2 height = 0.7.
        Assert.Equal("0.7", CommonFunctions.GetUnderCutDimValues(app, lone, "$DEPTH", PartModel.Data(app, lone, "UC"), False, True, False, 0S, 3, swLengthUnit_e.swMM))
        Assert.Equal(0.0, CommonFunctions.GetUnderOffset(PartModel.Data(app, lone, "BARE"), swLengthUnit_e.swMM))
    End Sub

    Private Shared Function NetPart(ByRef app As SldWorks) As PartDoc
        Return PartModel.Open(app,
            PartModel.Attribute("VESTNETCOLORN1", "VESTNETCOLOR=N3V2") & PartModel.Attribute("VESTNETCOLORN2", "VESTNETCOLOR=") &
            PartModel.Cavity("CV", PartModel.Params("CavityType=CV", "CavityID=G-CV", "NumberOfPorts=2", "Port1Diameter=10", "Port1Flow=5",
                "Port2Diameter=0", "Port2Flow=30", "Port2Type=Pressure", "Port2NetName=P2")) &
            PartModel.Cavity("DH", PartModel.Params("CavityType=DH", "CavityID=G-DH", "Port1Flow=8", "Port1Type=Tank", "Port1NetName=T1")) &
            PartModel.Cavity("ORF", PartModel.Params("CavityType=Orifice", "Free1=G-CV")) &
            PartModel.Cavity("ORF2", PartModel.Params("CavityType=Orifice", "Free1=G-DH")) &
            PartModel.Cavity("ORF3", PartModel.Params("CavityType=Orifice")))
    End Function

    <Fact>
    Public Sub Job17_NetNamesInThePartAndTheOrificesParentBottomPort()
        Dim app As SldWorks = Nothing
        Dim part As PartDoc = NetPart(app)
        ' A net counts as used only when its colour attribute holds a value: yes for N1, no for N2
        ' with its empty value, no for N9 with no attribute.
        Assert.True(CommonFunctions.NetNameUsedInManifold(part, "N1"))
        Assert.False(CommonFunctions.NetNameUsedInManifold(part, "N2"))
        Assert.False(CommonFunctions.NetNameUsedInManifold(part, "N9"))
        Dim name As String = "N1"
        ' For a replacement, the ByRef name is swapped for N3, taken from N1's stored "N3V2"; the
        ' unused N2 is left as it is.
        Assert.True(CommonFunctions.NetNameUsedInManifoldforReplaceNet(part, name))
        Assert.Equal("N3", name)
        name = "N2"
        Assert.False(CommonFunctions.NetNameUsedInManifoldforReplaceNet(part, name))
        Assert.Equal("N2", name)
        Dim flow As String = "", type As String = "", net As String = ""
        ' ORF's parent CV gives its port 2 values (30, Pressure, P2); ORF2's parent DH gives its
        ' port 1 values.
        CommonFunctions.GetOrificeParentCavBottomPortInfo(app, part, PartModel.Data(app, part, "ORF"), flow, type, net)
        Assert.Equal({"30", "Pressure", "P2"}, {flow, type, net})
        CommonFunctions.GetOrificeParentCavBottomPortInfo(app, part, PartModel.Data(app, part, "ORF2"), flow, type, net)
        Assert.Equal({"8", "Tank", "T1"}, {flow, type, net})
        ' ORF3 names no parent, so the outputs keep what the previous call left in them (8, Tank,
        ' T1); callers that reuse these variables see the old values.
        CommonFunctions.GetOrificeParentCavBottomPortInfo(app, part, PartModel.Data(app, part, "ORF3"), flow, type, net)
        Assert.Equal({"8", "Tank", "T1"}, {flow, type, net})
    End Sub

    <Fact>
    Public Sub NetTypeRules()
        Dim msg As String = ""
        ' Arguments are the new type, the net, the ByRef message and the type already in the net;
        ' True means a clash, and the message names the net and the existing type with a capital
        ' first letter, so "suction" reads "Suction".
        Assert.True(CommonFunctions.ValidationForNetType("Tank", "N1", msg, "Pressure"))
        Assert.Equal("N1 contains Pressure type ports.", msg)
        Assert.True(CommonFunctions.ValidationForNetType("Pilot", "N2", msg, "suction"))
        Assert.Equal("N2 contains Suction type ports.", msg)
        Assert.True(CommonFunctions.ValidationForNetType("Suction", "N1", msg, "Pilot"))
        Assert.True(CommonFunctions.ValidationForNetType("Pressure", "N1", msg, "Drain"))
        Assert.True(CommonFunctions.ValidationForNetType("Suction", "N1", msg, "Tank"))
        ' Drain with Tank and Pressure with Pilot pass, equal types pass whatever their case, and
        ' an empty net name or an unlisted type such as Load never clashes.
        Assert.False(CommonFunctions.ValidationForNetType("Drain", "N1", msg, "Tank"))
        Assert.False(CommonFunctions.ValidationForNetType("Pressure", "N1", msg, "Pilot"))
        Assert.False(CommonFunctions.ValidationForNetType("tank", "N1", msg, "Tank"))
        Assert.False(CommonFunctions.ValidationForNetType("Tank", "", msg, "Pressure"))
        Assert.False(CommonFunctions.ValidationForNetType("Tank", "N1", msg, "Load"))

        Dim net As String = "Pilot"
        ' On True, the ByRef net type is rewritten: Pilot with Pressure becomes "pressure" in
        ' lower case, while Drain with TANK becomes "Tank".
        Assert.True(CommonFunctions.CheckMisMatchInNet("Pressure", net))
        Assert.Equal("pressure", net)
        net = "Drain"
        ' On False the net type stays as it was, so it is still Drain for the TANK call and still
        ' Tank after Suction.
        Assert.False(CommonFunctions.CheckMisMatchInNet("Pressure", net))
        Assert.True(CommonFunctions.CheckMisMatchInNet("TANK", net))
        Assert.Equal("Tank", net)
        Assert.False(CommonFunctions.CheckMisMatchInNet("Suction", net))
        Assert.Equal("Tank", net)
    End Sub

    <Fact>
    Public Sub Job18_PartLevelLookups()
        Dim app As SldWorks = Nothing
        ' The tab element and the two part-level attributes are what the three lookups read; the
        ' empty part has none of them.
        Dim part As PartDoc = PartModel.Open(app, "<tab name='MDTools'/>" &
            PartModel.Attribute("VESTSWMDTOOLSBLOCKATTRIBUTESET", "Block=1") & PartModel.Attribute("VESTSchematicData", "ManifoldData=HI-42"))
        Assert.True(CommonFunctions.isManifoldBlockSketchExist(part))
        Assert.Equal("HI-42", CommonFunctions.GetStoredManifoldDataHI(part))
        ' Tab names compare without regard to case, and a Nothing name or a Nothing part gives
        ' False rather than an exception.
        Assert.True(CommonFunctions.IsMDToolsBrowserTabExists("mdtools", part))
        Assert.False(CommonFunctions.IsMDToolsBrowserTabExists("Other", part))
        Assert.False(CommonFunctions.IsMDToolsBrowserTabExists(Nothing, part))
        Dim empty As PartDoc = PartModel.Open(app, "")
        Assert.False(CommonFunctions.isManifoldBlockSketchExist(empty))
        Assert.Equal("", CommonFunctions.GetStoredManifoldDataHI(empty))
        Assert.False(CommonFunctions.IsMDToolsBrowserTabExists("MDTools", empty))
        Assert.False(CommonFunctions.IsMDToolsBrowserTabExists("MDTools", Nothing))
    End Sub

    <Fact>
    Public Sub Job19_WriteToLogAppendsALine()
        ' Read back under the path WriteToLog writes; under Mono that is a file of that name in the current folder.
        Dim log As String = "C:\VEST\MChart.log"
        ' The line is unique, so the last two lines can be matched even when the log already holds
        ' earlier runs.
        Dim line As String = "JalmeTia test " & Guid.NewGuid().ToString("N")
        CommonFunctions.WriteToLog(line)
        CommonFunctions.WriteToLog(line & " again")
        ' The whole file is read back but only its last two lines are compared, so WriteToLog has
        ' to append rather than overwrite.
        Dim lines As String() = IO.File.ReadAllLines(log)
        Assert.Equal({line, line & " again"}, lines.Skip(lines.Length - 2).ToArray())
    End Sub

End Class
