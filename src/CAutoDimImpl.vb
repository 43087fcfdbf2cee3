Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData965
Imports VESTDrawingGenerator965
Imports VestLocalization
Partial Public Class CAutoDimImpl
    Private SWAppObj As SldWorks
    Private SWMathUtil As MathUtility
    Private DrawingDocumentObj As DrawingDoc
    Private PartDocumentObj As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    Private oFPSketchCollection As Collection 'Collection of sketches used for creating faces for Footprint Dimensions
    Private oFPSketchCollectionFaceName As Collection
    Private oCavitySelectionSketchCollection As Collection  'Collection of sketches used for creating faces for Cavity
    Private oCavityFaceNameCollection As Collection
    Private oFootPrintEnvelopeSketchCollection As Collection
    Private oFPEnvelopeFaceName As Collection
    Private oAutoDimensionFormObj As FAutoDimension
    Private strFaceTOPutBlockLength As String
    Private strFaceTOPutBlockWidth As String
    Private strFaceTOPutBlockHeight As String
    Private strPartName As String
    ''' <summary>
    ''' These six lists of cavity names stay Nothing until a name is first added through
    ''' AddCavityToList, so any code that reads them must allow for Nothing.
    ''' </summary>
    Private missingCavityCollectionA As Collection
    Private missingCavityCollectionB As Collection
    Private missingCavityCollectionC As Collection
    Private missingCavityCollectionD As Collection
    Private missingCavityCollectionE As Collection
    Private missingCavityCollectionF As Collection
    Private BlockLengthDimensioned As Boolean
    Private BlockWidthDimensioned As Boolean
    Private BlockHeightDimensioned As Boolean
    Private resManager As ResManager
    Private oDrgView As View
    Private oTransform As MathTransform
    Private oOrigin As MathPoint
    Private oOriginInView As MathPoint
    Private oNextPtInView As MathPoint
    Private oCavityListOnFace As CCavityList
    Private oCavityListOnFaceTemp As CCavityList
    Private oFeature As Feature
    Private oSheet As Sheet
    Private oManifoldBody As Body2
    Private oBodyFolder As BodyFolder
    Private oBlockOriginPoint As MathPoint
    Private oBlockLengthPoint As MathPoint
    Private oBlockHeightPoint As MathPoint
    Private oBlockWidthPoint As MathPoint
    Private oFPSketch As Sketch
    Private oSelSketch As Sketch
    Private otempSktFeat As Feature
    Private oEnvelopeSketch As Sketch
    Private oSuppSketchFeat As Feature
    Private oPtsOnOtherSide As Collection
    Private oOtherEdge, oTPt1, oTPt2 As MathPoint
    Private oModelDocExtension As ModelDocExtension
    Private oCavityData As VESTReadCavityData965.Extensions.classes.CavityData
    Private oUtility As VESTReadCavityData965.Extensions.classes.Utility
    Private oLayoutVariables As VESTReadCavityData965.Extensions.classes.LayoutVariables
    Private vNameArr As Object
    Private CurrentArrowStyle As SolidWorks.Interop.swconst.swArrowStyle_e
    Private vOutLine As Object
    Private i As Short
    Private vBodies As Object
    Private strOrigin As String
    Private vBoundingBoxForManifold As Object
    Private bret As Boolean
    Private XDir As Short
    Private YDir As Short
    Private iBodies As Short

    Private vBodyBoxArr As Object
    Private vConfigArr As Object
    Private vSuppressionState As Object
    Private iCount As Short
    Private nFound As Boolean
    Private strFace As String
    Private iViewCount As Integer
    Private boolstat As Boolean
    Private dimIncre As Double
    Private notFound As Boolean
    ''' <summary>
    ''' LocX and LocY give the sheet position that Dimmensioncavity passes when it creates the
    ''' ordinate dimension, so set them before its first call in a run.
    ''' </summary>
    Private LocX, LocY As Double
    Private j As Short
    Private minOrd As Double
    Private maxOrd As Double
    Private SameCoord As Boolean
    Private ocoord As Object
    Private index As Short
    ''' <summary>
    ''' While True, the next Dimmensioncavity call creates a new ordinate dimension; that call then
    ''' clears it.
    ''' </summary>
    Private firstTime As Boolean
    Private countI As Short
    Private countK As Short
    Private ProgressBarTotalValue As Integer
    Private ProgressBarCounter As Integer
    Private ProgressBarStep As Double


    
    ''' <summary>
    ''' Reads and writes the module-level MAutoDim.varDrawingSetting, so every instance shares one
    ''' setting. The setter casts with DirectCast, so any value other than a SettingFields (or
    ''' Nothing) throws InvalidCastException.
    ''' </summary>
    Public Property DrawingSetting() As Object
        Get
            Return MAutoDim.varDrawingSetting
        End Get
        Set(ByVal value As Object)
            MAutoDim.varDrawingSetting = DirectCast(value, SettingFields)
        End Set
    End Property

    ''' <summary>
    ''' Selects the model point at x, y, z and adds it to the current selection, because Append is
    ''' True. The arguments arrive as Object and go through CDbl, so a value that is not numeric
    ''' throws.
    ''' </summary>
    Private Sub Dimmensioncavity(ByVal x As Object, ByVal y As Object, ByVal z As Object)
        ' An empty name makes SelectByID2 pick by location; boolstat keeps only the result of the
        ' last attempt.
        boolstat = oModelDocExtension.SelectByID2("", "VERTEX", CDbl(x), CDbl(y), CDbl(z), True, 0, Nothing, 0)
        If Not boolstat Then
            ' Falls back to a sketch point when no vertex lies at that location.
            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", CDbl(x), CDbl(y), CDbl(z), True, 0, Nothing, 0)
        End If

        ' Only the first point of a run creates the dimension at LocX, LocY. Later calls only add
        ' their point to the selection until firstTime is set back to True.
        If firstTime Then
            oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0)
            firstTime = False
        End If

    End Sub

    ''' <summary>
    ''' Takes the collection ByRef, so a collection created here replaces the caller's Nothing
    ''' field. Each name is stored under the key "CavityName-" plus the name, so a duplicate is
    ''' ignored: adding "A1" twice leaves one item. VB Collection keys ignore case, so "a1" also
    ''' counts as a duplicate.
    ''' </summary>
    Private Sub AddCavityToList(ByRef cavitycoll As Collection, ByVal cavityName As String)
        If cavitycoll Is Nothing Then
            cavitycoll = New Collection
        End If
        If Not cavitycoll.Contains("CavityName-" & cavityName) Then
            cavitycoll.Add(cavityName, "CavityName-" & cavityName)
        End If
    End Sub

    Private Sub ZoomToCavityCenter(ByVal CavCenterPoint As MathPoint)
    End Sub

End Class
