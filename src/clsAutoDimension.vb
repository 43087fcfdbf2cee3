Option Strict Off
Option Explicit On
Imports System
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VESTCreateViews965
Imports VESTLockCheck965
Imports VESTReadCavityData965
Imports VESTDrawingGenerator965

Partial Public Class CAutoDimImpl

    Dim collFieldSeperator As String = "@@@VEST@@@"

    ''' <summary>
    ''' Created with the instance, so the cavity list exists before the constructor body runs and
    ''' starts empty.
    ''' </summary>
    Dim oCavityList As New CCavityList


    Dim dPoint(2) As Double
    Dim oCoordOfPtForOtherSide(2) As Double
    Dim dotherEdgeData(2) As Double

    ''' <summary>
    ''' Decides whether the line from the origin to the block-dimension point runs along the view's
    ''' horizontal axis. Both points are first mapped into view space, their difference is
    ''' normalised, and the X component is tested for being +1 or -1 within the Utility tolerance.
    ''' For example, view-space points (5,0,0) and (2,0,0) give (3,0,0), which normalises to (1,0,0)
    ''' and returns True; (2,0,0) and (5,4,0) give (3,4,0), which normalises to (0.6,0.8,0) and
    ''' returns False.
    ''' </summary>
    Private Function IsBlockDimensionAlongXDirInThisView(ByVal oViewTransform As MathTransform, ByVal oBlockDimPoint As MathPoint, ByVal oOriginPoint As MathPoint) As Boolean
        Dim bRetValue As Boolean
        Dim oUtility As VESTReadCavityData965.Extensions.classes.Utility
        ' The parameters are ByVal, so reassigning them to the transformed points leaves the
        ' caller's references on the original, untransformed points.
        oBlockDimPoint = oBlockDimPoint.MultiplyTransform(oViewTransform)
        oOriginPoint = oOriginPoint.MultiplyTransform(oViewTransform)
        Dim dVectorArray(2) As Double
        dVectorArray(0) = oBlockDimPoint.ArrayData(0) - oOriginPoint.ArrayData(0)
        dVectorArray(1) = oBlockDimPoint.ArrayData(1) - oOriginPoint.ArrayData(1)
        dVectorArray(2) = oBlockDimPoint.ArrayData(2) - oOriginPoint.ArrayData(2)

        Dim oMathVector As MathVector
        oMathVector = SWMathUtil.CreateVector(dVectorArray)
        ' Normalising makes the test depend only on direction, so the distance between the points
        ' has no effect.
        oMathVector = oMathVector.Normalise

        oUtility = New VESTReadCavityData965.Extensions.classes.Utility
        With oUtility
            ' Both signs count because a dimension running toward negative X is still horizontal.
            ' A vector with a small Y or Z part is accepted only if the X component stays within
            ' the tolerance of ±1.
            If .IsTendsToZero(oMathVector.ArrayData(0) - 1) Or .IsTendsToZero(oMathVector.ArrayData(0) + 1) Then
                bRetValue = True
            Else
                bRetValue = False
            End If
        End With

        oUtility = Nothing
        oMathVector = Nothing


        IsBlockDimensionAlongXDirInThisView = bRetValue
    End Function

    ''' <summary>
    ''' Packs three coordinates into a three-element array and asks the math utility for a
    ''' MathPoint. It needs SWMathUtil to be set, which the constructor does.
    ''' </summary>
    Private Function CreatePoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As MathPoint
        Dim aTempPointArray(2) As Double

        aTempPointArray(0) = X
        aTempPointArray(1) = Y
        aTempPointArray(2) = Z
        CreatePoint = SWMathUtil.CreatePoint(aTempPointArray)
    End Function

    ''' <summary>
    ''' Stores the application, documents, unit and form used by the rest of the class. It also
    ''' creates the collections, a Utility and a LayoutVariables bound to the application and the
    ''' part document.
    ''' </summary>
    Sub New(ByRef value As SldWorks, ByRef oDrawingDocument As ModelDoc2, ByRef oPartDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e, ByRef oAutoDimensionFormObject As FAutoDimension)
        SWAppObj = value
        resManager = New VestLocalization.ResManager
        ' Must run after SWAppObj is assigned, because the math utility is read from it.
        SWMathUtil = SWAppObj.GetMathUtility
        DrawingDocumentObj = oDrawingDocument
        PartDocumentObj = oPartDocument
        LengthUnit = nLengthUnit
        oAutoDimensionFormObj = oAutoDimensionFormObject

        ' Each collection is created empty here, so later code can add to it without a null check.
        oFPSketchCollection = New Collection
        oFPSketchCollectionFaceName = New Collection
        oCavitySelectionSketchCollection = New Collection
        oCavityFaceNameCollection = New Collection
        oFootPrintEnvelopeSketchCollection = New Collection
        oUtility = New VESTReadCavityData965.Extensions.classes.Utility
        oLayoutVariables = New VESTReadCavityData965.Extensions.classes.LayoutVariables(SWAppObj, PartDocumentObj)
    End Sub

End Class


''' <summary>
''' Holds cavities as parallel arrays that share one index. Real entries occupy indices 1 to
''' mvarCount. Slot 0 exists from construction and the sorts use it as a swap buffer, so it holds no
''' cavity.
''' </summary>
Friend Class CCavityList
    Private mvarSeqNo() As String
    Private mvarCavityName() As String
    Private mvarFace() As String
    Private mvarCenterPoint() As MathPoint
    Private mvarSketchPoint() As SketchPoint

    Private mvarIsDimensionedFromThisCav() As Boolean
    Private mvarIsToBeDimensionedFrom() As Short        'Used for marking the Cavity for which the Dimension is to be placed along X
    Private mvarQuantity() As Short
    ''' <summary>
    ''' Number of stored cavities, which is also the highest valid index. It is a Short, which
    ''' limits how many cavities the list can index.
    ''' </summary>
    Private mvarCount As Short

    ''' <summary>
    ''' Adds one cavity at index mvarCount+1 and grows every parallel array by one with ReDim
    ''' Preserve. Each array is copied on every add, so building n entries does about n² element
    ''' copies.
    ''' </summary>
    Public Sub AddCavity(ByRef oCavityData As VESTReadCavityData965.Extensions.classes.CavityData, ByVal CavityName As String)

        mvarCount = mvarCount + 1

        ReDim Preserve mvarSeqNo(mvarCount)
        ReDim Preserve mvarCavityName(mvarCount)
        ReDim Preserve mvarFace(mvarCount)
        ReDim Preserve mvarCenterPoint(mvarCount)
        ReDim Preserve mvarSketchPoint(mvarCount)

        ReDim Preserve mvarIsDimensionedFromThisCav(mvarCount)
        ReDim Preserve mvarIsToBeDimensionedFrom(mvarCount)
        ReDim Preserve mvarQuantity(mvarCount)

        ' The sequence number is the position at insertion time, so the first cavity gets "1".
        ' Sorting later moves it together with the rest of its row.
        mvarSeqNo(mvarCount) = mvarCount
        mvarCavityName(mvarCount) = CavityName
        mvarFace(mvarCount) = oCavityData.FaceLocation
        ' When the cavity has no face location, the apparent face location is stored instead, so
        ' GetCavitiesOnFace can still match it by face.
        If mvarFace(mvarCount) = "" Then
            mvarFace(mvarCount) = oCavityData.ApparentFaceLocation
        End If
        oCavityData.CavityCenterModelCord(mvarCenterPoint(mvarCount))
        oCavityData.GetCavityCenterSketchPoint(mvarSketchPoint(mvarCount))
        mvarIsDimensionedFromThisCav(mvarCount) = oCavityData.IsDimensionedFromThisCav
        ' Every new cavity starts unmarked with a quantity of one.
        mvarIsToBeDimensionedFrom(mvarCount) = 0
        mvarQuantity(mvarCount) = 1
    End Sub

    ''' <summary>
    ''' Appends a row from values that are already known, using the same growth as AddCavity. The
    ''' center and sketch points are stored as references, so a copied row shares those objects with
    ''' its source. The IsToBeDimensionedFrom marker is always reset to 0 rather than copied.
    ''' </summary>
    Public Sub AddCavityFromData(ByRef SeqNo As String, ByRef CavityName As String, ByRef Face As String, ByRef CenterPoint As MathPoint, ByRef IsDimensionedFromThisCav As Boolean, ByRef Quantity As Short, ByRef SketchPoint As SketchPoint)

        mvarCount = mvarCount + 1

        ReDim Preserve mvarSeqNo(mvarCount)
        ReDim Preserve mvarCavityName(mvarCount)
        ReDim Preserve mvarFace(mvarCount)
        ReDim Preserve mvarCenterPoint(mvarCount)
        ReDim Preserve mvarSketchPoint(mvarCount)

        ReDim Preserve mvarIsDimensionedFromThisCav(mvarCount)
        ReDim Preserve mvarIsToBeDimensionedFrom(mvarCount)
        ReDim Preserve mvarQuantity(mvarCount)

        mvarSeqNo(mvarCount) = SeqNo
        mvarCavityName(mvarCount) = CavityName
        mvarFace(mvarCount) = Face
        mvarCenterPoint(mvarCount) = CenterPoint
        mvarSketchPoint(mvarCount) = SketchPoint
        mvarIsDimensionedFromThisCav(mvarCount) = IsDimensionedFromThisCav
        mvarIsToBeDimensionedFrom(mvarCount) = 0
        mvarQuantity(mvarCount) = Quantity

    End Sub

    ''' <summary>
    ''' The getters check only the upper bound: index 0 returns the sort buffer slot, and a negative
    ''' index raises an out-of-range error.
    ''' </summary>
    Public Function getSeqNo(ByVal index As Short) As String
        If index <= mvarCount Then
            getSeqNo = mvarSeqNo(index)
        Else : getSeqNo = ""
        End If
    End Function

    Public Function getCavityName(ByVal index As Short) As String
        If index <= mvarCount Then
            getCavityName = mvarCavityName(index)
        Else : getCavityName = ""
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when the index is past the count, because the function result is never
    ''' assigned on that path.
    ''' </summary>
    Public Function getCenterPoint(ByVal index As Short) As MathPoint
        If index <= mvarCount Then
            getCenterPoint = mvarCenterPoint(index)
        End If
    End Function

    Public Function getSketchPoint(ByVal index As Short) As SketchPoint
        If index <= mvarCount Then
            getSketchPoint = mvarSketchPoint(index)
        End If
    End Function

    Public Function getFace(ByVal index As Short) As String
        If index <= mvarCount Then
            getFace = mvarFace(index)
        Else : getFace = ""

        End If
    End Function

    Public Function getIsDimensionedFromThisCav(ByVal index As Short) As Boolean
        If index <= mvarCount Then
            getIsDimensionedFromThisCav = mvarIsDimensionedFromThisCav(index)
        Else : getIsDimensionedFromThisCav = False

        End If
    End Function

    Public Function getQuantity(ByVal index As Short) As Short
        If index <= mvarCount Then
            getQuantity = mvarQuantity(index)
        Else : getQuantity = 0

        End If
    End Function

    Public Function getCount() As Short
        getCount = mvarCount
    End Function

    ''' <summary>
    ''' Appends, to the given list, every cavity whose face matches FaceName after both names pass
    ''' through UCaseN. The target list is not cleared first, so calling this twice duplicates the
    ''' matches.
    ''' </summary>
    Public Sub GetCavitiesOnFace(ByRef oCavityList As CCavityList, ByVal FaceName As String)
        Dim i As Short
        For i = 1 To mvarCount
            If UCaseN(mvarFace(i)) = UCaseN(FaceName) Then
                oCavityList.AddCavityFromData(mvarSeqNo(i), mvarCavityName(i), mvarFace(i), mvarCenterPoint(i), mvarIsDimensionedFromThisCav(i), mvarQuantity(i), mvarSketchPoint(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies a single row with no bounds check, so an index above mvarCount raises an error. The
    ''' target gets a new sequential index, while the stored SeqNo keeps its original value.
    ''' </summary>
    Public Sub CopyCavityDataUsingIndex(ByVal i As Short, ByRef oCavityList As CCavityList)
        oCavityList.AddCavityFromData(mvarSeqNo(i), mvarCavityName(i), mvarFace(i), mvarCenterPoint(i), _
                                            mvarIsDimensionedFromThisCav(i), mvarQuantity(i), mvarSketchPoint(i))
    End Sub

    ''' <summary>
    ''' Sizes every array to one element (index 0) so that the first add produces index 1 and slot 0
    ''' stays free as the sort buffer.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarSeqNo(mvarCount)
        ReDim mvarCavityName(mvarCount)
        ReDim mvarFace(mvarCount)
        ReDim mvarCenterPoint(mvarCount)
        ReDim mvarSketchPoint(mvarCount)
        ReDim mvarIsDimensionedFromThisCav(mvarCount)
        ReDim mvarIsToBeDimensionedFrom(mvarCount)
        ReDim mvarQuantity(mvarCount)
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Appends all rows 1 to mvarCount to the target list in their current order, which may be the
    ''' sorted order.
    ''' </summary>
    Public Sub CopyCavityData(ByRef oCavityList As CCavityList)
        Dim i As Short
        For i = 1 To mvarCount
            oCavityList.AddCavityFromData(mvarSeqNo(i), mvarCavityName(i), mvarFace(i), mvarCenterPoint(i), _
                                            mvarIsDimensionedFromThisCav(i), mvarQuantity(i), mvarSketchPoint(i))

        Next
    End Sub
    'Sort function for cavities
    'Sorting on Center CoordinateX
    Public Sub SortByCoordinateX()
        Dim i As Short
        Dim j As Short
        For i = 1 To mvarCount
            For j = i + 1 To mvarCount
                If (mvarCenterPoint(i).ArrayData(0) > mvarCenterPoint(j).ArrayData(0)) Then
                    ' Slot 0 works as the temporary for the three-way swap and keeps a copy of the
                    ' last row swapped.
                    mvarSeqNo(0) = mvarSeqNo(i)
                    mvarCavityName(0) = mvarCavityName(i)
                    mvarFace(0) = mvarFace(i)
                    mvarCenterPoint(0) = mvarCenterPoint(i)
                    mvarSketchPoint(0) = mvarSketchPoint(i)
                    mvarIsDimensionedFromThisCav(0) = mvarIsDimensionedFromThisCav(i)
                    mvarIsToBeDimensionedFrom(0) = mvarIsToBeDimensionedFrom(i)
                    mvarQuantity(0) = mvarQuantity(i)

                    mvarSeqNo(i) = mvarSeqNo(j)
                    mvarCavityName(i) = mvarCavityName(j)
                    mvarFace(i) = mvarFace(j)
                    mvarCenterPoint(i) = mvarCenterPoint(j)
                    mvarSketchPoint(i) = mvarSketchPoint(j)
                    mvarIsDimensionedFromThisCav(i) = mvarIsDimensionedFromThisCav(j)
                    mvarIsToBeDimensionedFrom(i) = mvarIsToBeDimensionedFrom(j)
                    mvarQuantity(i) = mvarQuantity(j)

                    mvarSeqNo(j) = mvarSeqNo(0)
                    mvarCavityName(j) = mvarCavityName(0)
                    mvarFace(j) = mvarFace(0)
                    mvarCenterPoint(j) = mvarCenterPoint(0)
                    mvarSketchPoint(j) = mvarSketchPoint(0)
                    mvarIsDimensionedFromThisCav(j) = mvarIsDimensionedFromThisCav(0)
                    mvarIsToBeDimensionedFrom(j) = mvarIsToBeDimensionedFrom(0)
                    mvarQuantity(j) = mvarQuantity(0)

                End If
            Next j
        Next i
    End Sub
    'Sort function for cavities
    'Sorting on Center CoordinateY
    Public Sub SortByCoordinateY()
        ' Same exchange sort as SortByCoordinateX, but it orders by the center point's Y
        ' coordinate (ArrayData(1)) and has the same instability with equal values.
        Dim i As Short
        Dim j As Short

        For i = 1 To mvarCount
            For j = i + 1 To mvarCount
                If (mvarCenterPoint(i).ArrayData(1) > mvarCenterPoint(j).ArrayData(1)) Then

                    mvarSeqNo(0) = mvarSeqNo(i)
                    mvarCavityName(0) = mvarCavityName(i)
                    mvarFace(0) = mvarFace(i)
                    mvarCenterPoint(0) = mvarCenterPoint(i)
                    mvarSketchPoint(0) = mvarSketchPoint(i)
                    mvarIsDimensionedFromThisCav(0) = mvarIsDimensionedFromThisCav(i)
                    mvarIsToBeDimensionedFrom(0) = mvarIsToBeDimensionedFrom(i)
                    mvarQuantity(0) = mvarQuantity(i)

                    mvarSeqNo(i) = mvarSeqNo(j)
                    mvarCavityName(i) = mvarCavityName(j)
                    mvarFace(i) = mvarFace(j)
                    mvarCenterPoint(i) = mvarCenterPoint(j)
                    mvarSketchPoint(i) = mvarSketchPoint(j)
                    mvarIsDimensionedFromThisCav(i) = mvarIsDimensionedFromThisCav(j)
                    mvarIsToBeDimensionedFrom(i) = mvarIsToBeDimensionedFrom(j)
                    mvarQuantity(i) = mvarQuantity(j)

                    mvarSeqNo(j) = mvarSeqNo(0)
                    mvarCavityName(j) = mvarCavityName(0)
                    mvarFace(j) = mvarFace(0)
                    mvarCenterPoint(j) = mvarCenterPoint(0)
                    mvarSketchPoint(j) = mvarSketchPoint(0)
                    mvarIsDimensionedFromThisCav(j) = mvarIsDimensionedFromThisCav(0)
                    mvarIsToBeDimensionedFrom(j) = mvarIsToBeDimensionedFrom(0)
                    mvarQuantity(j) = mvarQuantity(0)
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Returns the marker that AddCavity and AddCavityFromData set to 0; it changes only through
    ''' setIsToBeDimensionedFrom or by moving with its row during a sort.
    ''' </summary>
    Public Function getIsToBeDimensionedFrom(ByVal index As Short) As Short
        If index <= mvarCount Then
            getIsToBeDimensionedFrom = mvarIsToBeDimensionedFrom(index)
        Else : getIsToBeDimensionedFrom = 0
        End If
    End Function

    Public Sub setIsToBeDimensionedFrom(ByVal index As Short, ByVal val_Renamed As Short)
        If index <= mvarCount Then
            mvarIsToBeDimensionedFrom(index) = val_Renamed
        Else : mvarIsToBeDimensionedFrom(index) = 0
        End If
    End Sub

    Public Sub setIsDimensionedFromThisCavity(ByVal index As Short, ByVal val_Renamed As Boolean)
        If index <= mvarCount Then
            mvarIsDimensionedFromThisCav(index) = val_Renamed
        Else : mvarIsDimensionedFromThisCav(index) = True
        End If
    End Sub

    ''' <summary>
    ''' An index past the count is ignored silently and nothing is stored.
    ''' </summary>
    Public Sub setCenterPoint(ByVal index As Short, ByVal oPoint As MathPoint)
        If index <= mvarCount Then
            mvarCenterPoint(index) = oPoint
        End If
    End Sub

    ''' <summary>
    ''' Like setCenterPoint, this does nothing when the index is past the count.
    ''' </summary>
    Public Sub setSketchPoint(ByVal index As Short, ByVal oPoint As SketchPoint)
        If index <= mvarCount Then
            mvarSketchPoint(index) = oPoint
        End If
    End Sub

End Class
'End of class definition
