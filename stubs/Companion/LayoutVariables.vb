' Stand-in for the companion layout-variables class (VESTReadCavityData965.Extensions.classes.LayoutVariables):
' the part behind a drawing, its length unit, the virtual-design test, the manifold origin codes and cavity lookup.
Namespace VESTReadCavityData965.Extensions.classes

    Public Class LayoutVariables
        Private ReadOnly app As SldWorks
        Private ReadOnly doc As ModelDoc2

        Public Sub New()
        End Sub

        Public Sub New(ByVal swApp As SldWorks, ByVal oDoc As ModelDoc2)
            app = swApp : doc = oDoc
        End Sub

        ' Origin codes, a per-user layout setting: LayoutSettings.xml beside the drawing settings (root LayoutSettings,
        ' one element per property). ManifoldOrigin is a block corner code for GetOriginPtFromBlock ("1" = xmin, ymax,
        ' zmax); each per-view code "1".."4" picks a corner of that view, "1" being the view's lower-left corner in
        ' every face view (the block extends right and up from it). A missing file or element gives "1".
        Private ReadOnly layout As Xml.Linq.XElement = LoadLayout()
        Public ReadOnly Property ManifoldOrigin As String = Code("ManifoldOrigin")
        Public ReadOnly Property ManifoldOriginTopView As String = Code("ManifoldOriginTopView")
        Public ReadOnly Property ManifoldOriginFrontView As String = Code("ManifoldOriginFrontView")
        Public ReadOnly Property ManifoldOriginBottomView As String = Code("ManifoldOriginBottomView")
        Public ReadOnly Property ManifoldOriginLeftView As String = Code("ManifoldOriginLeftView")
        Public ReadOnly Property ManifoldOriginRightView As String = Code("ManifoldOriginRightView")
        Public ReadOnly Property ManifoldOriginRearView As String = Code("ManifoldOriginRearView")

        Private Shared Function LoadLayout() As Xml.Linq.XElement
            Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(VESTDrawingGenerator965.Settings.FilePath), "LayoutSettings.xml")
            If Not IO.File.Exists(path) Then Return Nothing
            Return Xml.Linq.XElement.Load(path)
        End Function

        Private Function Code(ByVal name As String) As String
            Dim e As Xml.Linq.XElement = layout?.Element(name)
            Return If(e Is Nothing, "1", Trim(e.Value))
        End Function

        ''' <summary>The part (or assembly) the drawing's views reference: the first view on any sheet that has one.</summary>
        Public Function GetAssociatedPartDocument(ByVal oDrawingDoc As ModelDoc2) As ModelDoc2
            If oDrawingDoc Is Nothing Then Return Nothing
            Dim drw As DrawingDoc = oDrawingDoc
            For Each sheetViews As Object() In CType(drw.GetViews, Object())
                For Each v As SolidWorks.Interop.sldworks.View In sheetViews
                    If v.ReferencedDocument IsNot Nothing Then Return v.ReferencedDocument
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The length unit the add-in works in for the part: swINCHES for an inch-based part, else swMM.</summary>
        Public Function getMDToolsUnitOfMeasurement(ByVal swApp As SldWorks, ByVal oDoc As ModelDoc2, ByVal bPartUnit As Boolean) As swLengthUnit_e
            If oDoc Is Nothing Then Return swLengthUnit_e.swMM
            If CType(oDoc.GetUnits()(0), swLengthUnit_e) = swLengthUnit_e.swINCHES Then Return swLengthUnit_e.swINCHES
            Return swLengthUnit_e.swMM
        End Function

        ''' <summary>"Inch" for an inch part, else "Metric".</summary>
        Public Function GetDatabaseUnit(ByVal swApp As SldWorks, ByVal oDoc As ModelDoc2) As String
            If getMDToolsUnitOfMeasurement(swApp, oDoc, True) = swLengthUnit_e.swINCHES Then Return "Inch"
            Return "Metric"
        End Function

        ''' <summary>True when the part carries the virtual-design attribute (feature VESTVIRTUALPART, parameter
        ''' Virtual = "Virtual"), as CommonFunctions.StoreVirtualPartAttribute writes it.</summary>
        Public Shared Function IsVirtualMode(ByVal swApp As SldWorks, ByVal oDoc As ModelDoc2, ByVal bShowMessage As Boolean) As Boolean
            If oDoc Is Nothing Then Return False
            Dim f As Feature = oDoc.FeatureByName("VESTVIRTUALPART")
            If f Is Nothing Then Return False
            Dim a As SolidWorks.Interop.sldworks.Attribute = f.GetSpecificFeature2
            If a Is Nothing Then Return False
            Dim p As Parameter = a.GetParameter("Virtual")
            Return p IsNot Nothing AndAlso UCase(Trim(p.GetStringValue)) = "VIRTUAL"
        End Function

        ''' <summary>The cavity ("RevCut") whose CavityID equals the GUID, read in metres and prepared; else Nothing.</summary>
        Public Function GetCavityDataWithGUID(ByVal swApp As SldWorks, ByVal oDoc As ModelDoc2, ByVal guid As String) As CavityData
            If oDoc Is Nothing OrElse Trim(guid) = "" Then Return Nothing
            Dim f As Feature = oDoc.FirstFeature
            Do While f IsNot Nothing
                If f.GetTypeName = "RevCut" Then
                    Dim cd As New CavityData(swApp, f, oDoc)
                    If cd.PrepareCavityForRead AndAlso UCase(cd.CavityID) = UCase(Trim(guid)) Then Return cd
                End If
                f = f.GetNextFeature
            Loop
            Return Nothing
        End Function
    End Class

End Namespace
