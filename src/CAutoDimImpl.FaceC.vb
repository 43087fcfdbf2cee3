Option Strict Off
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports VESTDrawingGenerator965.CommonFunctions
Imports VESTReadCavityData965.Extensions
Imports CommonFunctions = VESTCreateViews965.CommonFunctions
Imports VESTCreateViews965

Partial Public Class CAutoDimImpl
    ''' <summary>
    ''' Adds ordinate dimensions for the cavity centres of drawing view C in two passes, first
    ''' grouping cavities by view X and then by view Y; other views are left alone. Each pass
    ''' rebuilds the cavity list from oCavityListOnFaceTemp, finds the block's origin corner and
    ''' next point, probes for a block edge to start the selection, then appends one sketch point
    ''' per group, and the first pick creates the dimension. Under the BothSides settings, groups nearer
    ''' the far side get a second chain. Block length and width edges are added once across views
    ''' through shared flags, and unpickable cavities go to missingCavityCollectionC.
    ''' </summary>
    Private Sub DimesionFaceC()
        ' Holds the cavity names of points deferred to the other side, keyed "Index-n", where n is
        ' the point's position in oPtsOnOtherSide. The Y pass replaces it with a fresh collection.
        Dim oCavityNameOtherSide As Collection
        Dim sDrgViewName As String
        Dim dZoomCenterX As Double
        Dim dZoomCenterY As Double

        ' The tool's own name for this view decides whether it is view C. It is also compared with
        ' strFaceTOPutBlockLength and strFaceTOPutBlockWidth below, while ActivateView still uses
        ' oDrgView.Name.
        sDrgViewName = GetMDToolsViewName(SWAppObj, oDrgView)
        ' Both sides go through UCaseN, so the match ignores case. Any other view falls through to
        ' End Sub with nothing selected or dimensioned.
        If UCaseN(sDrgViewName) = UCaseN("C") Then
            oCavityNameOtherSide = New Collection
            'Check if Actual view matches MD Tools view name
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            ' A fresh list is filled through oCavityListOnFaceTemp.CopyCavityData on each pass, so
            ' the X pass and the Y pass each transform the points exactly once. The list is
            ' dropped again after each pass.
            oCavityListOnFace = New CCavityList
            'TransformCavityPointsToDrawing is calling CalculateTransform 
            'for Mold Base before calling CalculateTransformForManifold
            'so next call of CalculateTransformForManifold will improper
            'transform which make Cavity to different position
            'as compare to original drawing view so added oCavityListOnFaceTemp
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            ' Moves every cavity centre into drawing-view coordinates with oTransform. All later
            ' picks and distance tests work in these coordinates, and the Z value each point ends
            ' up with is what SelectByID2 receives below.
            Call TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            ' Sorting by view X puts cavities with the same X next to each other. The grouping
            ' loop below relies on this, because it only scans forward until the first X that
            ' differs.
            oCavityListOnFace.SortByCoordinateX()

            ' Maps the layout's bottom-view origin setting to the corner code passed to
            ' GetOriginPtFromBlock: "1" gives "8", "2" gives "7", "3" gives "6" and "4" gives "5".
            ' Any other value leaves strOrigin and oOrigin as they were before this call, because
            ' neither is reset here.
            Select Case oLayoutVariables.ManifoldOriginBottomView
                Case "1"
                    strOrigin = "8"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "4"
                    strOrigin = "5"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "3"
                    strOrigin = "6"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "2"
                    strOrigin = "7"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            End Select
            ' oOrigin stays in model coordinates for GetNextPointInBlock and the other-edge
            ' calculation. This copy in view coordinates is the reference for every pick position
            ' and distance test that follows.
            oOriginInView = oOrigin.MultiplyTransform(oTransform)

            ' Fills XDir and YDir for this view. They serve as direction components just below,
            ' and their signs choose the side of each dimension row later on.
            Call GetManifoldAxisInDrawingView(SWAppObj, oTransform, sDrgViewName, XDir, YDir)
            ' Builds (0, YDir, 0) and the view origin and takes both back into model space with
            ' the inverse transform. The step from oTPt2 to oTPt1 is the view's Y direction
            ' expressed in the model.
            dPoint(0) = 0
            dPoint(1) = YDir
            dPoint(2) = 0
            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)
            dPoint(0) = 0
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)


            ' Gets the block point that GetNextPointInBlock finds from oOrigin in that direction
            ' within vBoundingBoxForManifold. Element 12 of a SolidWorks transform's array is its
            ' scale factor, passed along here. The result is then moved into view coordinates.
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)
            ' One hundredth of the signed view-Y span from the origin to the next point. Example:
            ' origin Y 0.10 and next Y 0.30 give 0.002, so the edge probes run from 0.108 (Index
            ' 4) to 0.298 (Index 99) and never reach either end of the span.
            dimIncre = (oNextPtInView.ArrayData(1) - oOriginInView.ArrayData(1)) / 100

            ' Builds a model point that keeps the origin corner's coordinates except one. When the
            ' block dimension runs along this view's X, model X is swapped for bounding-box
            ' element 3 (corner codes 1, 4, 5 and 8) or element 0. Otherwise, model Z is swapped
            ' for element 2 (codes 1, 2, 5 and 6) or element 5.
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True Then
                ' Setting the array to Nothing and then using ReDim Preserve leaves a fresh
                ' three-element array, and each of its elements is then filled below.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "5" Or strOrigin = "8" Then
                    dotherEdgeData(0) = vBoundingBoxForManifold(3)
                Else
                    dotherEdgeData(0) = vBoundingBoxForManifold(0)
                End If
            Else
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                If strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6" Then
                    dotherEdgeData(2) = vBoundingBoxForManifold(2)
                Else
                    dotherEdgeData(2) = vBoundingBoxForManifold(5)
                End If
            End If

            ' oOtherEdge is kept in view coordinates. In this pass its view X places the block
            ' length and width edge probes; in the Y pass its view Y does.
            oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
            oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)

            DrawingDocumentObj.ActivateView(oDrgView.Name)
            ' Probing starts at Index 4, so the first try sits 4% of the way from the origin
            ' toward the next point rather than on the corner itself.
            boolstat = False
            index = 4
            ' Graphics updates are switched on only for the zoom to the whole outline and the
            ' redraw, then switched off again. The same on, zoom, redraw, off sequence comes
            ' before every edge probe below.
            With DrawingDocumentObj.ActiveView
                .EnableGraphicsUpdate = True
            End With
            ' Elements 0 and 1 and elements 2 and 3 of vOutLine serve as opposite corners of the
            ' zoom box, with Z left at 0.
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            With DrawingDocumentObj.ActiveView
                .EnableGraphicsUpdate = False
            End With
            ' Centre of the view outline. Each successful edge probe is followed by a zoom to a
            ' 0.002 square around this point before any further picks.
            dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
            dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2
            ' Walks along the view's Y from the origin corner and selects the first edge found.
            ' Append is False, so this edge replaces any earlier selection and becomes the base of
            ' the chain. The loop gives up after Index 99, making at most 96 tries.
            While boolstat = False And index < 100
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            End While
            ' notFound decides whether any dimension is tried in this pass. When no edge is found,
            ' the cavity loop is skipped and no cavity is recorded as missing.
            If boolstat = True Then
                notFound = False
            Else
                notFound = True
            End If
            ' firstTime stays True until the chain's first AddOrdinateDimension call. The block
            ' length and width steps after the loop need it to be False, meaning a chain has
            ' already been started.
            firstTime = True
            ' Collects the points of groups that the BothSides setting sends to the other side. It is
            ' created before the found test, so the later loop sees an empty collection when no
            ' edge was found.
            oPtsOnOtherSide = New Collection
            If notFound = False Then
                ' The tight zoom is applied once the base edge is held, and it stays in place for
                ' every point pick of the chain.
                DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                ' Each iteration handles one group of cavities that share a view X. At the end, i
                ' is set to j - 1 so that Next lands on the first cavity of the following group.
                ' The upper bound is the count read when the loop starts.
                For i = 1 To oCavityListOnFace.getCount()
                    'Check if Cavity is dimensioned 
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True
                    If j <= oCavityListOnFace.getCount() Then
                        While j <= oCavityListOnFace.getCount() And SameCoord = True
                            ' Equal X is judged by oUtility.IsTendsToZero on the difference, not
                            ' by exact comparison. The scan stops at the first cavity that fails
                            ' this test.
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(0) - oCavityListOnFace.getCenterPoint(j).ArrayData(0)) = True Then
                                If minOrd > oCavityListOnFace.getCenterPoint(j).ArrayData(1) Then
                                    minOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(1)
                                End If
                                If maxOrd < oCavityListOnFace.getCenterPoint(j).ArrayData(1) Then
                                    maxOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(1)
                                End If
                                j = j + 1
                            Else
                                SameCoord = False
                            End If
                        End While
                    End If
                    LocX = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    'For Cavity on same ord coordinate only one dimension is to be created.
                    If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                        ' For Top, LocY puts the row DIMSHIFTVALUE beyond origin Y when YDir is
                        ' negative, and beyond the next point's Y otherwise.
                        If YDir < 0 Then
                            LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                        Else
                            LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                        End If
                        ' Without DimAllCavity, only groups whose first cavity reports
                        ' getIsDimensionedFromThisCav are picked. Other groups add nothing and are
                        ' not recorded as missing. With DimAllCavity, every group is picked.
                        If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Top picks the group's point at minOrd with Append True, adding
                                ' it to the base edge that is already selected. A failed pick
                                ' records only the group's first cavity, by name.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                End If
                                ' Only the chain's first pick calls AddOrdinateDimension, placed
                                ' at origin X minus 0.0127 and at LocY. Later groups are only
                                ' selected, and SetPickMode after the loop ends the command. The
                                ' flag clears even when that first pick failed.
                                If firstTime = True Then
                                    LocX = oOriginInView.ArrayData(0) - 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'If Cavity to be dimensioned.
                            ' Same pick and first-dimension step as above, applied to every group
                            ' whatever its flag says.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                'selection is not successfull
                                Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                LocX = oOriginInView.ArrayData(0) - 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                        If YDir < 0 Then
                            LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                        Else
                            LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    LocX = oOriginInView.ArrayData(0) - 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'If Cavity to be dimensioned.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                'selection is not successfull
                                Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                LocX = oOriginInView.ArrayData(0) - 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                        If YDir < 0 Then
                            ' With a negative YDir, a group is stored when its lowest Y is nearer
                            ' the next point than its highest Y is to the origin. Example: origin
                            ' Y 0.30, next Y 0.10 and a group from 0.12 to 0.15 compare 0.02 with
                            ' 0.15, so the group is stored at maxOrd.
                            If System.Math.Abs(minOrd - oNextPtInView.ArrayData(1)) < System.Math.Abs(maxOrd - oOriginInView.ArrayData(1)) Then
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ' Each stored point is (group X, maxOrd, group Z) in view
                                    ' coordinates. After Add, the variable is cleared and the next
                                    ' ReDim Preserve builds a new array, so every stored item is
                                    ' its own point.
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                    oCoordOfPtForOtherSide(1) = maxOrd
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ' The key "Index-" plus the collection's new count pairs this
                                    ' point's position with the cavity name, so the second chain
                                    ' can report a failed pick by name. Keys stay unique because
                                    ' the count only grows.
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                ' Groups kept on this side in a view with negative YDir use the
                                ' Top placement, with the row DIMSHIFTVALUE beyond origin Y and
                                ' each point picked at minOrd.
                                LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then
                                            LocX = oOriginInView.ArrayData(0) - 0.0127
                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'If Cavity to be dimensioned.
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        'selection is not successfull
                                        Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocX = oOriginInView.ArrayData(0) - 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            End If
                        Else

                            ' With YDir zero or positive, a group stays in this chain when its
                            ' lowest Y is nearer the origin than its highest Y is to the next
                            ' point. Example: origin Y 0.10 and next Y 0.30. A group from 0.12 to
                            ' 0.15 compares 0.02 with 0.15 and is picked now. A group from 0.26 to
                            ' 0.28 compares 0.16 with 0.02 and is stored.
                            If System.Math.Abs(minOrd - oOriginInView.ArrayData(1)) < System.Math.Abs(maxOrd - oNextPtInView.ArrayData(1)) Then
                                ' Kept groups follow the Bottom placement for a positive YDir, with
                                ' the row DIMSHIFTVALUE short of origin Y and each point picked at
                                ' maxOrd.
                                LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then
                                            LocX = oOriginInView.ArrayData(0) - 0.0127
                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'If Cavity to be dimensioned.
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        'selection is not successfull
                                        Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocX = oOriginInView.ArrayData(0) - 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            ElseIf DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                oCoordOfPtForOtherSide(1) = minOrd
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                oCoordOfPtForOtherSide = Nothing
                            End If
                        End If
                    End If
                    ' Skips the rest of the group: Next advances i to j, which is either the first
                    ' cavity with a different X or one past the end.
                    i = j - 1
                Next
                ' Block length joins this chain only in the view named by strFaceTOPutBlockLength,
                ' only once across calls because of BlockLengthDimensioned, and only after the
                ' chain has started. Its edge therefore joins the cavity chain instead of starting
                ' its own.
                If strFaceTOPutBlockLength = sDrgViewName And Not BlockLengthDimensioned And Not firstTime Then
                    ' The X pass handles the block length only when it runs along this view's X.
                    ' The Y pass handles the other case with the test inverted.
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True Then
                        ' The flag is set before the edge probe, so a failed probe is not retried
                        ' by the later pass or by other views.
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            ' Probes at oOtherEdge's view X along the same Y steps as the
                            ' base-edge search. Append is True, so the block's other edge is added
                            ' to the selection the chain holds.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            ' Because entry required firstTime to be False, the edge found here
                            ' simply joins the existing chain, and no separate dimension is
                            ' created.
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
                ' Works the same way as the length step, but for the block width, using
                ' oBlockWidthPoint and BlockWidthDimensioned. If the length edge was added just
                ' above, this edge joins the same chain.
                If strFaceTOPutBlockWidth = sDrgViewName And Not BlockWidthDimensioned And Not firstTime Then

                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = True Then
                        BlockWidthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            ' Releases the transformed list. The Y pass builds a new one from
            ' oCavityListOnFaceTemp.
            oCavityListOnFace = Nothing
            ' Returning to pick mode ends the dimensioning command begun by AddOrdinateDimension
            ' before the next chain starts.
            DrawingDocumentObj.SetPickMode()
            ' Second X chain, for the groups stored on the other side. Under BothSides it runs even
            ' when oPtsOnOtherSide is empty, and in that case the block steps below may still
            ' start a chain of their own.
            If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then

                'Dimension the cavities collected for the other side
                DrawingDocumentObj.ActivateView(oDrgView.Name)
                ' firstTime is reset because a new chain begins here.
                firstTime = True
                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                While boolstat = False And index < 100
                    ' Reselects the base edge by the same probe with Append False, replacing
                    ' whatever selection the first chain left behind.
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index + 1
                End While
                If boolstat = True Then
                    notFound = False
                Else
                    notFound = True
                End If
                If notFound = False Then
                    DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                    ' Picks the stored points in the order they were added, which is ascending
                    ' view X because of the earlier sort.
                    For i = 1 To oPtsOnOtherSide.Count
                        'Check if Cavity is dimensioned 
                        ocoord = oPtsOnOtherSide.Item(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        ' A failed pick looks up the cavity name by the same "Index-" key that was
                        ' used when the point was stored.
                        If boolstat = False Then
                            'selection is not successfull
                            Call AddCavityToList(missingCavityCollectionC, oCavityNameOtherSide.Item("Index-" & i.ToString))
                        End If
                        If firstTime = True Then
                            ' The second chain is placed at origin X minus 0.0127 and at the next
                            ' point's Y offset by DIMSHIFTVALUE times YDir, so the sign of YDir
                            ' sets the direction of the offset.
                            If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - 0.0127, oNextPtInView.ArrayData(1) + (DIMSHIFTVALUE * YDir), 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    Next
                End If

                ' The block steps here do not require firstTime to be False. If no stored point
                ' was dimensioned, a found edge starts a chain of its own with
                ' AddOrdinateDimension at oOtherEdge's X.
                If strFaceTOPutBlockLength = sDrgViewName And Not BlockLengthDimensioned Then
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True Then
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                ' This code runs only under BothSides, so the Top test is False and
                                ' the row uses the Bottom placement.
                                If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
                ' Same width step as above, with BlockWidthDimensioned keeping it to a single run.
                If strFaceTOPutBlockWidth = sDrgViewName And Not BlockWidthDimensioned Then

                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = True Then
                        BlockWidthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Xdim = VESTDrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            ' Drops the stored X-pass points. The Y pass starts a new collection.
            oPtsOnOtherSide = Nothing
            DrawingDocumentObj.SetPickMode()

            '*******************************************************************************************Y Dimension*********************************************
            '*****************************************************************************************
            '********For Only Y dimension

            oCavityListOnFace = New CCavityList
            'TransformCavityPointsToDrawing is calling CalculateTransform 
            'for Mold Base before calling CalculateTransformForManifold
            'so next call of CalculateTransformForManifold will improper
            'transform which make Cavity to different position
            'as compare to original drawing view so added oCavityListOnFaceTemp
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            ' The Y pass rebuilds and transforms the list just as the X pass did. oOrigin,
            ' oOriginInView and strOrigin are reused from above.
            Call TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            ' Sorting by view Y brings cavities that share a Y together for the same forward scan.
            oCavityListOnFace.SortByCoordinateY()
            ' Same direction method, now with (XDir, 0, 0), so the next point is found along the
            ' view's X.
            dPoint(0) = XDir
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)
            dPoint(0) = 0
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)
            ' Probe step along view X. Example: origin X 0.05 and next X 0.25 give 0.002, so the
            ' probes run from 0.058 to 0.248.
            dimIncre = (oNextPtInView.ArrayData(0) - oOriginInView.ArrayData(0)) / 100

            ' The other-edge rules are swapped compared with the X pass. When the block dimension
            ' runs along this view's X, model Z is replaced here; otherwise model X is replaced.
            ' The edge probes below use the resulting view Y.
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True Then
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                If strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6" Then
                    dotherEdgeData(2) = vBoundingBoxForManifold(2)
                Else
                    dotherEdgeData(2) = vBoundingBoxForManifold(5)
                End If
            Else
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "5" Or strOrigin = "8" Then
                    dotherEdgeData(0) = vBoundingBoxForManifold(3)
                Else
                    dotherEdgeData(0) = vBoundingBoxForManifold(0)
                End If
            End If
            oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
            oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)

            DrawingDocumentObj.ActivateView(oDrgView.Name)
            boolstat = False
            index = 4
            With DrawingDocumentObj.ActiveView
                .EnableGraphicsUpdate = True
            End With

            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            With DrawingDocumentObj.ActiveView
                .EnableGraphicsUpdate = False
            End With
            ' Probes along view X at origin Y with Append False to get the base edge of the Y
            ' chain.
            While boolstat = False And index < 100
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            End While
            If boolstat = True Then
                notFound = False
            Else
                notFound = True
            End If
            firstTime = True
            oPtsOnOtherSide = New Collection
            ' oCavityNameOtherSide is replaced so that keys from "Index-1" onward can be reused for this
            ' pass's stored points without clashing.
            oCavityNameOtherSide = Nothing
            oCavityNameOtherSide = New Collection
            If notFound = False Then
                DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                ' Same group-and-skip loop as the X pass, with i jumping to j - 1 after each group
                ' of equal view Y.
                For i = 1 To oCavityListOnFace.getCount()
                    'Check if Cavity is dimensioned 
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True
                    If j <= oCavityListOnFace.getCount() Then
                        While j <= oCavityListOnFace.getCount() And SameCoord = True
                            ' Groups by view Y using IsTendsToZero. minOrd and maxOrd now hold the
                            ' group's lowest and highest view X.
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(1) - oCavityListOnFace.getCenterPoint(j).ArrayData(1)) = True Then
                                If minOrd > oCavityListOnFace.getCenterPoint(j).ArrayData(0) Then
                                    minOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(0)
                                End If
                                If maxOrd < oCavityListOnFace.getCenterPoint(j).ArrayData(0) Then
                                    maxOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(0)
                                End If
                                j = j + 1
                            Else
                                SameCoord = False
                            End If
                        End While
                    End If
                    ' LocY is this group's own Y. It becomes the Y position of the chain's
                    ' dimension when this group is the first one picked.
                    LocY = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                    'For Cavity on same ord coordinate only one dimension is to be created.

                    'Check for BothSides condition
                    If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                        ' Left places the chain DIMSHIFTVALUE before origin X when XDir is positive,
                        ' and before the next point's X otherwise. Each group is picked at maxOrd.
                        If XDir > 0 Then
                            LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                        Else
                            LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    ' The Y chain creates its dimension with type 2 at (LocX,
                                    ' LocY). Later groups are only appended to the selection.
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'If Cavity to be dimensioned.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                'selection is not successfull
                                Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                        If XDir > 0 Then

                            LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                        Else
                            LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'If Cavity to be dimensioned.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                'selection is not successfull
                                Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                        If XDir > 0 Then

                            ' With a positive XDir, a group stays when its lowest X is nearer
                            ' origin X than its highest X is to the next point. Example: origin X
                            ' 0.05 and next X 0.25. A group from 0.07 to 0.09 compares 0.02 with
                            ' 0.16 and is picked at maxOrd. A group from 0.20 to 0.23 compares
                            ' 0.15 with 0.02 and is stored.
                            If System.Math.Abs(minOrd - oOriginInView.ArrayData(0)) < System.Math.Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                                LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)

                                        If boolstat = False Then
                                            Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then
                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'If Cavity to be dimensioned.
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        'selection is not successfull
                                        Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            ElseIf DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = minOrd
                                oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                oCoordOfPtForOtherSide = Nothing
                            End If
                        Else
                            ' With XDir zero or negative, a group whose lowest X is nearer the
                            ' next point than its highest X is to the origin is stored at maxOrd.
                            ' Otherwise it is picked at minOrd, with the chain DIMSHIFTVALUE
                            ' beyond origin X.
                            If System.Math.Abs(minOrd - oNextPtInView.ArrayData(0)) < System.Math.Abs(maxOrd - oOriginInView.ArrayData(0)) Then
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = maxOrd
                                    oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then 'If Not Cavity to be dimensioned.
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)

                                        If boolstat = False Then
                                            Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then
                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'If Cavity to be dimensioned.
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        'selection is not successfull
                                        Call AddCavityToList(missingCavityCollectionC, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Skips the rest of the equal-Y group, as in the X pass.
                    i = j - 1
                Next
                ' Block length in the Y pass uses the same conditions, but is taken only when the
                ' block dimension does not run along this view's X, the case the X pass skipped.
                If strFaceTOPutBlockLength = sDrgViewName And Not BlockLengthDimensioned And Not firstTime Then

                    ' makes a block line as perpendicular to x-direction of that view and find dimension point.
                    ' Right dimension point to draw main line of dimesion
                    '****************************************************

                    'Added For Drr side dimesion
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = False Then
                        ' Set before probing, so this pass and later views do not try the length
                        ' again.
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4

                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            ' Probes along view X at oOtherEdge's view Y with Append True, adding
                            ' the block's other edge to the Y chain that has already started.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                                    If XDir > 0 Then
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
                ' Block width in the Y pass, with the same inverted direction test as the length
                ' step above.
                If strFaceTOPutBlockWidth = sDrgViewName And Not BlockWidthDimensioned And Not firstTime Then
                    ' makes a block line as perpendicular to x-direction of that view and find dimension point.
                    ' Right dimension point to draw main line of dimesion
                    '****************************************************
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = False Then
                        BlockWidthDimensioned = True
                        boolstat = False
                        index = 4
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With

                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                                    If XDir > 0 Then
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            ' Releases the Y-pass list. Both passes are now done with the transformed points.
            oCavityListOnFace = Nothing
            ' Ends the Y chain's command before the optional second chain begins.
            DrawingDocumentObj.SetPickMode()


            ' Second Y chain for the stored points, mirroring the X pass: reselect the base edge
            ' with Append False, then append each stored point.
            If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                firstTime = True
                'Dimension the cavities collected for the other side

                DrawingDocumentObj.ActivateView(oDrgView.Name)
                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                While boolstat = False And index < 100
                    ' Same base-edge probe along view X as at the start of the Y pass.
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index + 1
                End While

                '************************************************
                If boolstat = True Then
                    notFound = False
                Else
                    notFound = True
                End If

                If notFound = False Then

                    DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                    ' Stored points are visited in insertion order, which is ascending view Y
                    ' because of the sort.
                    For i = 1 To oPtsOnOtherSide.Count
                        'Check if Cavity is dimensioned 
                        ocoord = oPtsOnOtherSide.Item(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            'selection is not successfull
                            Call AddCavityToList(missingCavityCollectionC, oCavityNameOtherSide.Item("Index-" & i.ToString))
                        End If

                        If firstTime = True Then
                            ' The second Y chain sits at origin Y plus 0.0127.
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            ' A positive XDir puts it DIMSHIFTVALUE beyond the next point's X, and
                            ' any other XDir puts it DIMSHIFTVALUE short of that X.
                            If XDir > 0 Then
                                If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) + DIMSHIFTVALUE, LocY, 0) = 0 Then
                                End If
                            Else
                                If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) - DIMSHIFTVALUE, LocY, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    Next

                End If

                ' As in the X pass, these block steps need no started chain, and because
                ' FaceBottom_Ydim is BothSides here, they use the Right placement.
                If strFaceTOPutBlockLength = sDrgViewName And Not BlockLengthDimensioned Then

                    ' makes a block line as perpendicular to x-direction of that view and find dimension point.
                    ' Right dimension point to draw main line of dimesion
                    '****************************************************

                    'Added For Drr side dimesion
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = False Then
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4

                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                                    If XDir > 0 Then
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
                ' Width step for the second Y chain, guarded by BlockWidthDimensioned so it runs
                ' at most once.
                If strFaceTOPutBlockWidth = sDrgViewName And Not BlockWidthDimensioned Then

                    ' makes a block line as perpendicular to x-direction of that view and find dimension point.
                    ' Right dimension point to draw main line of dimesion
                    '****************************************************
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = False Then
                        BlockWidthDimensioned = True
                        boolstat = False
                        index = 4
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = True
                        End With

                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        With DrawingDocumentObj.ActiveView
                            .EnableGraphicsUpdate = False
                        End With
                        While boolstat = False And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2((dZoomCenterX - 0.001), (dZoomCenterY - 0.001), 0, (dZoomCenterX + 0.001), (dZoomCenterY + 0.001), 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBottom_Ydim = VESTDrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                                    If XDir > 0 Then
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If


            End If
            ' Drops the stored Y-pass points.
            oPtsOnOtherSide = Nothing
            ' Ends any dimensioning command still active from the last chain.
            DrawingDocumentObj.SetPickMode()
            ' Clears every selection so that nothing from this view stays selected for the next
            ' caller.
            DrawingDocumentObj.ClearSelection2(True)
        End If
    End Sub



End Class
