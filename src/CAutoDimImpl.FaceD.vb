Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports JalmeTia.MAutoDim
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions
Imports VESTLockCheck965
Imports VESTReadCavityData965.Extensions

Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms
Imports JalmeTia.CommonFunctions


Partial Public Class CAutoDimImpl
#Region "DimesionFaceD()- Dimensions the face D(Tools on the rear of the manifold)"
    ''' <summary>
    ''' Dimensions view D of a manifold drawing in two passes, each working on a new cavity list
    ''' filled from oCavityListOnFaceTemp and transformed into the view. The first pass sorts
    ''' cavities by X and groups those sharing an X value. It probes for a base edge along a line
    ''' through the origin, selects one sketch point per group and adds a single type-3 ordinate
    ''' dimension; the second pass does the same along Y with type 2. In BothSides mode, groups
    ''' lying nearer the far side are deferred and dimensioned afterwards from a base edge of their
    ''' own. Block height and width ordinates are added in whichever pass matches their direction,
    ''' and cavities whose points cannot be selected are added to missingCavityCollectionD.
    ''' </summary>
    Private Sub DimesionFaceD()
        Dim strViewName As String
        ' strViewName is reused later: GetManifoldAxisInDrawingView receives it, and the
        ' block-dimension checks compare it with strFaceTOPutBlockHeight and
        ' strFaceTOPutBlockWidth.
        strViewName = GetMDToolsViewName(SWAppObj, oDrgView)
        ' Any other view leaves the method at once, so nothing is selected, dimensioned or
        ' recorded as missing; both names pass through UCaseN before they are compared.
        If UCaseN(strViewName) <> UCaseN("D") Then Exit Sub
        ' Maps keys of the form "Index-n" to cavity names, where n is the 1-based position of a
        ' deferred point in oPtsOnOtherSide, so a deferred point that later fails to select can
        ' still be reported under its cavity's name.
        Dim oCavityNameOtherSide As New Collection
        'Activate the view that needs to be dimensioned and create a new cavity collection object.
        DrawingDocumentObj.ActivateView(oDrgView.Name)
        ' A new list is created for each pass and filled from oCavityListOnFaceTemp, which both
        ' passes read from; the second pass repeats this step further down.
        oCavityListOnFace = New CCavityList
        oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
        'Make a copy of the cavity collection object that contains all cavities.
        'oCavityListOnFace will be the object that will hold the cavities grouped by face to work on.
        'Transform the cavity points to the drawing view
        TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
        'Sort the cavities according to co-ordinate X values. All cavities on the manifold is considered by default
        oCavityListOnFace.SortByCoordinateX()
        ' Maps the layout's origin setting onto the corner code passed to GetOriginPtFromBlock;
        ' the same strOrigin is tested again below when choosing bounding-box entries for the
        ' other edge point. A value outside "1" to "4" matches no case, so strOrigin and oOrigin
        ' keep whatever values they held before this call.
        Select Case oLayoutVariables.ManifoldOriginLeftView
            Case "1"
                strOrigin = "8"
                '... get the co-ordinate from the manifold bottom left front (Right view)
                oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            Case "4"
                strOrigin = "4"
                '... get the co-ordinate from the manifold bottom left rear (Right view)
                oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            Case "3"
                strOrigin = "1"
                '... get the co-ordinate from the manifold top right rear (Back view)
                oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            Case "2"
                strOrigin = "5"
                '... get the co-ordinate from the manifold top left rear (Back view)
                oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
        End Select
        'Transform the origin point to the drawing view
        oOriginInView = oOrigin.MultiplyTransform(oTransform)
        ' Sets XDir and YDir for this view. Later branches test their signs to decide which of
        ' oOriginInView and oNextPtInView the dimension text is placed against, and which end of a
        ' group (smallest or largest ordinate) is selected.
        Call GetManifoldAxisInDrawingView(SWAppObj, oTransform, strViewName, XDir, YDir)
        ' Builds the view-space point (0, YDir, 0) and the view origin (0, 0, 0) and maps both
        ' back into model space with the inverse transform, so together they give the view's
        ' vertical direction in model coordinates for GetNextPointInBlock, which also receives the
        ' transform's scale entry, index 12 of its array.
        dPoint(0) = 0.0
        dPoint(1) = YDir
        dPoint(2) = 0.0
        oTPt1 = SWMathUtil.CreatePoint(dPoint)
        oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)
        dPoint(0) = 0.0
        dPoint(1) = 0.0
        dPoint(2) = 0.0
        oTPt2 = SWMathUtil.CreatePoint(dPoint)
        oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)
        'Make a vector out of the block used to describe the block height and block width of the manifold
        'Knowing the direction in the drawing view and passing on a point in the model, Get the point in the drawing view 
        oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
        'After getting the transformed next point. remember to transform if next point was computed in the model
        oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)
        'Get an approximate of the cavity increment
        dimIncre = (oNextPtInView.ArrayData(1) - oOriginInView.ArrayData(1)) / 100
        'Dimension all the edges forming the square face at a safe distance
        'Then dimension cavities along the X direction. Find the cavity with the farthest distance
        'Then dimension from the cavity to the square edges in both the directions of the cavity
        'For finding the intersecting edge; start with the cavity in increasing direction, find the
        'face collection and find an edge that satisfies the X and Y of the cavity. Between the two obtained Y values for one X value, find the greater value(Marking Phenomenon)
        'Starting from that point find the intersecting edge co-ordinate values in the decreasing direction of the cavity along Y
        'Now from this point, dimension to the other edge of the face along the X direction.

        'Find whether a block dimension is on this side or not
        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
            'this edge is the edge that is parallel to the other edge at the proper orientation
            ReDim dotherEdgeData(2)
            ' The other edge point starts at the model origin corner and has one coordinate moved
            ' to the opposite side of the bounding box; in this branch the third coordinate is the
            ' one that moves.
            dotherEdgeData(1) = oOrigin.ArrayData(1)
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            ' Corner codes 1, 2, 5 and 6 take entry 2 of the bounding box as the third coordinate
            ' and all others take entry 5, so code "8" from the first case gives entry 5 and code
            ' "1" gives entry 2.
            If strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6" Then
                dotherEdgeData(2) = vBoundingBoxForManifold(2)
            Else
                dotherEdgeData(2) = vBoundingBoxForManifold(5)
            End If
        Else
            ' When the block width does not run along X in this view, the second coordinate moves
            ' instead and the third stays at the origin's value.
            ReDim dotherEdgeData(2)
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            ' Corner codes 1, 2, 3 and 4 take entry 1 and the rest take entry 4, so codes "8" and
            ' "5" give entry 4 while "1" and "4" give entry 1.
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2" Then
                dotherEdgeData(1) = vBoundingBoxForManifold(1)
            Else
                dotherEdgeData(1) = vBoundingBoxForManifold(4)
            End If
        End If
        ' In the first pass only this point's view X is used: it fixes the vertical line along
        ' which block edges are probed and the X at which block dimension text is placed.
        oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
        oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)
        Dim dZoomCenterX, dZoomCenterY As Double
        'Activate the drawing view on which the selection needs to be made
        boolstat = DrawingDocumentObj.ActivateView(oDrgView.Name)
        'Loop for finding the center point with the minimum Y-ordinate but then the same X ordinate
        boolstat = False
        index = 4
        'Set updates off for the drawing until all the things are done
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

        ' Updates are on only while the view zooms to its full outline and redraws; they are then
        ' switched off for the probing, selections and dimensions that follow, and turned back on
        ' only around later zooms to the outline.
        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
        DrawingDocumentObj.GraphicsRedraw2()
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
        'The real X, Y co-ordinates of the other edge is (dZoomCenterX, dZoomCenterY). IMP: The oOtherEdge is random based on the increment, so DONT USE IT FOR READING ORDINATE VALUES.
        dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
        ' Centre of the view outline; every later close zoom uses a 0.002 square around it.
        ' Example: an outline from (0.10, 0.05) to (0.30, 0.25) gives a centre of (0.20, 0.15) and
        ' a zoom box from (0.199, 0.149) to (0.201, 0.151).
        dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2
        ' The probe runs from index 99 down to 5 on the vertical line through the origin at Y =
        ' origin Y + index × dimIncre, so the first hit is the edge nearest oNextPtInView.
        ' Example: origin Y 0.10 and next point Y 0.20 give dimIncre 0.001, so the probes run from
        ' 0.199 down to 0.105; if the next point lies below the origin, dimIncre is negative and
        ' the probes go downward.
        index = 99
        ' Append is False, so a found edge replaces any earlier selection and is the first entity
        ' of the selection that the ordinate dimension below is built from.
        Do While (Not (boolstat) And (index > 4))
            'find the edge entity on the orthogobal side of the point.
            'Index has been set to 99 . Do not delete this line "index = 99"
            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), (oOriginInView.ArrayData(1) + (index * dimIncre)), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
            index = index - 1
        Loop

        ' If none of the 95 probes hits an edge, the whole first pass is skipped: no cavity point
        ' is selected, none is recorded as missing, nothing is deferred and no block dimension is
        ' tried in it.
        If boolstat = True Then
            notFound = False
        Else
            notFound = True
        End If
        ' firstTime stays True until this pass adds its ordinate dimension, so
        ' AddOrdinateDimension runs at most once per pass, after the base edge and the first
        ' selected group point.
        firstTime = True

        ' Holds the three-coordinate points of groups deferred in BothSides mode; it is created
        ' before the notFound check, so it is empty rather than Nothing when the deferred loop
        ' reads its Count.
        oPtsOnOtherSide = New Collection
        If Not notFound Then
            'Statement to zoom into the cavity
            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
            ' Groups cavities that share an X value. Because the list is sorted by X, equal values
            ' sit together; j walks forward while IsTendsToZero treats the X difference as zero,
            ' and minOrd and maxOrd track the group's smallest and largest Y.
            For i = 1 To oCavityListOnFace.getCount
                minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                maxOrd = minOrd
                'Assume that all the cavities lie on different X ordinate.
                j = i + 1
                ' SameCoord ends the scan at the first cavity with a different X; a cavity that is
                ' alone or last forms a group of one, with minOrd equal to maxOrd.
                SameCoord = True
                'If i is the last cavity then J is no the same face and loop should exit
                If j <= oCavityListOnFace.getCount Then
                    Do While (j <= oCavityListOnFace.getCount And SameCoord = True)
                        'If the next point does not have the same X ordinate then exit the loop else look for the fares point from the cavity points
                        If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(0) - oCavityListOnFace.getCenterPoint(j).ArrayData(0)) Then
                            'If the Y value for the next point outside a tolerance then assign this to the left Y
                            If minOrd > oCavityListOnFace.getCenterPoint(j).ArrayData(1) Then minOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(1)
                            If maxOrd < oCavityListOnFace.getCenterPoint(j).ArrayData(1) Then maxOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(1)
                            j = j + 1
                        Else
                            SameCoord = False
                        End If
                    Loop
                End If
                ' LocX only matters in the first-time branches, where it is replaced by origin X +
                ' 0.0127 before use, so the cavity's own X never places the dimension text.
                LocX = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                'If the vertical dimensions of the face D needs to be put outside the LH view then
                If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Top Then
                    ' Top placement puts the text DIMSHIFTVALUE above the origin's Y when YDir
                    ' is negative and above the next point's Y otherwise; each group is
                    ' represented by its smallest Y, minOrd.
                    If YDir < 0 Then
                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                    Else
                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                    End If
                    'If all the cavities have to be dimensioned then go ahead and dimension else INjections in the list are to be alone dimensioned
                    If Not DrawingSetting.DimAllCavity Then
                        'based on the outer counter query the cavity is in the face D or not
                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                            'Select the Vertical Coordinate of the face D i.e. Face 6
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            ' A point that cannot be selected is recorded under its cavity name,
                            ' but the first-time dimension below is still added with whatever the
                            ' selection holds.
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                            End If
                            'For the first time set the proper LocX
                            If firstTime = True Then
                                ' Only the first group that reaches this point adds the dimension,
                                ' built from the base edge and this group's point; later groups
                                ' only append their points to the selection.
                                LocX = oOriginInView.ArrayData(0) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                ' firstTime becoming False also opens the block-dimension checks
                                ' after the loop, which require Not firstTime.
                                firstTime = False
                            End If
                        End If
                    Else
                        ' All the cavities have to be dimensioned
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        ' With DimAllCavity every group is selected whatever
                        ' getIsDimensionedFromThisCav returns; without it, groups whose first
                        ' cavity is not flagged are skipped entirely and are never recorded as
                        ' missing.
                        If boolstat = False Then
                            AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                        End If
                        'For the first time set the proper LocX
                        If firstTime = True Then
                            LocX = oOriginInView.ArrayData(0) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If
                ElseIf DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Bottom Then
                    'If the vertical dimensions of the face D needs to be put inside the LH view then
                    If YDir < 0 Then
                        ' Bottom placement mirrors the Top case: the text goes DIMSHIFTVALUE
                        ' below the next point when YDir is negative and below the origin
                        ' otherwise, and each group is represented by its largest Y, maxOrd.
                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                    Else
                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                    End If
                    'If all the cavities have to be dimensioned then go ahead and dimension else INjections in the list are to be alone dimensioned
                    If Not DrawingSetting.DimAllCavity Then
                        'based on the outer counter query the cavity is in the face D or not
                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                            'Select the Vertical Coordinate of the face D i.e. Face 6
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                LocX = oOriginInView.ArrayData(0) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    Else
                        ' All the cavities have to be dimensioned
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        ' Same selection as the flagged-only branch above, applied to every group.
                        If boolstat = False Then
                            AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                        End If
                        If firstTime = True Then
                            LocX = oOriginInView.ArrayData(0) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If
                ElseIf DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.BothSides Then
                    'Dimension to the micro holes
                    If YDir < 0 Then
                        ' BothSides picks a side per group. With YDir negative, the smallest Y is
                        ' compared with the next point and the largest with the origin; if the
                        ' smallest is closer, the maxOrd point is deferred. Example: origin Y
                        ' 0.30, next Y 0.10, minOrd 0.12 and maxOrd 0.25 give 0.02 < 0.05, so (X,
                        ' 0.25) is deferred; otherwise minOrd is selected now.
                        If Abs(minOrd - oNextPtInView.ArrayData(1)) < Abs(maxOrd - oOriginInView.ArrayData(1)) Then
                            'Only if this statement satisfies go for the other side of the dimension
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Each deferred point is a new three-element array holding view X,
                                ' the chosen Y and Z, stored by reference in oPtsOnOtherSide.
                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                oCoordOfPtForOtherSide(1) = maxOrd
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                ' The cavity name is stored under "Index-" plus the new Count, for
                                ' example "Index-3" for the third deferred point, so the deferred
                                ' loop can look it up with its own counter.
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                ' The variable is cleared so the next deferred point starts from a
                                ' new ReDim.
                                oCoordOfPtForOtherSide = Nothing
                            End If
                        Else
                            ' Groups that are not deferred are selected now at minOrd, with the
                            ' text DIMSHIFTVALUE above the origin's Y.
                            LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then
                                'based on the outer counter query the cavity is in the face D or not
                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                                    'Select the Vertical Coordinate of the face D i.e. Face 6
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocX = oOriginInView.ArrayData(0) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    LocX = oOriginInView.ArrayData(0) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        End If
                    Else
                        ' With YDir zero or positive the test is reversed: if the smallest Y is
                        ' closer to the origin than the largest is to the next point, the group is
                        ' selected now at maxOrd with text DIMSHIFTVALUE below the origin;
                        ' otherwise its minOrd point is deferred. Example: origin Y 0.10, next Y
                        ' 0.30, minOrd 0.12 and maxOrd 0.20 give 0.02 < 0.10, so the point at 0.20
                        ' is selected.
                        If Abs(minOrd - oOriginInView.ArrayData(1)) < Abs(maxOrd - oNextPtInView.ArrayData(1)) Then
                            LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then
                                'based on the outer counter query the cavity is in the face D or not
                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                                    'Select the Vertical Coordinate of the face D i.e. Face 6
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocX = oOriginInView.ArrayData(0) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    LocX = oOriginInView.ArrayData(0) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        ElseIf DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                            'Only if this statement satisfies go for the other side of the dimension
                            ReDim Preserve oCoordOfPtForOtherSide(2)
                            ' Deferred points in this branch carry minOrd, the group's smallest Y.
                            oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                            oCoordOfPtForOtherSide(1) = minOrd
                            oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                            oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                            oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                            oCoordOfPtForOtherSide = Nothing
                        End If
                    End If
                End If
                ' Jumps past the group: Next adds one, so the loop resumes at j, the first cavity
                ' with a different X. Example: sorted X values 10, 10, 10, 25 give j = 4 for i =
                ' 1, so i becomes 3 and the next iteration handles the cavity at 25.
                i = j - 1
            Next
            ' The block height is tried in this pass only when this view is the face chosen for
            ' it, it is not yet dimensioned, the cavity pass has already added its dimension, and
            ' its direction runs along X in this view.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned And Not firstTime Then
                If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                    ' The flag is set before probing, so a block height whose edge is not found
                    ' here is not tried again later in this call.
                    BlockHeightDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    ' Probes upward from index 4 to 99 along the vertical line at the other edge
                    ' point's X, adding the first edge hit to the current selection because Append
                    ' is True.
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1) + (index * dimIncre)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        'In paper coordinates the lesser value should come first for x and y
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                        If firstTime Then
                            If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Top Then
                                If YDir < 0 Then
                                    LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                Else
                                    LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                End If

                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            Else
                                If YDir < 0 Then
                                    LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                Else
                                    LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If

                End If
            End If

            ' The block width follows the same rules as the block height, using oBlockWidthPoint;
            ' both can be handled in the same pass.
            If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned And Not firstTime Then
                If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                    BlockWidthDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1) + (index * dimIncre)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        'In paper coordinates the lesser value should come first for x and y
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                        If firstTime Then
                            If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Top Then
                                If YDir < 0 Then
                                    LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                Else
                                    LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                End If

                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            Else
                                If YDir < 0 Then
                                    LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                Else
                                    LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If
                End If

            End If
        End If
        ' The first pass's list is released; the second pass builds a new one from
        ' oCavityListOnFaceTemp.
        oCavityListOnFace = Nothing
        'Set the model doc back to pick mode
        DrawingDocumentObj.SetPickMode()

        'Dimension the points collected on the other side of the face D
        If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.BothSides Then
            ' Runs only in BothSides mode, after the cavity pass and its SetPickMode, so the
            ' deferred points get a separate ordinate dimension with a base edge of their own.
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            boolstat = False
            index = 4

            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            ' Probes Y = origin Y + index × dimIncre from index 100 down to 4, one step further at
            ' each end than the first probe; index 100 lands exactly on the next point's Y,
            ' because dimIncre is a hundredth of that distance.
            index = 100
            Do While (Not (boolstat) And (index > 3))
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index - 1
            Loop

            ' If no edge is hit, no deferred point is selected or reported missing, but the block
            ' dimensions below are still tried.
            If boolstat = True Then
                notFound = False
            Else
                notFound = True
            End If
            firstTime = True

            If Not notFound Then
                'Statement to zoom into the cavity
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' Walks the deferred points in the order they were stored; the counter i is also
                ' the n in the "Index-n" key, so a failed selection is reported under the matching
                ' cavity name.
                For i = 1 To oPtsOnOtherSide.Count
                    ' Each item is the three-element array stored during the pass: the view X, Y
                    ' and Z of the sketch point to select.
                    ocoord = oPtsOnOtherSide(i)
                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                    If boolstat = False Then
                        AddCavityToList(missingCavityCollectionD, CStr(oCavityNameOtherSide("Index-" & i.ToString)))
                    End If
                    ' The single dimension for the deferred set is placed at origin X + 0.0127,
                    ' DIMSHIFTVALUE below the next point's Y when YDir is negative and above it
                    ' otherwise, so it sits at the next point's end of the view rather than the
                    ' origin's.
                    If firstTime = True Then
                        LocX = oOriginInView.ArrayData(0) + 0.0127
                        If YDir < 0 Then
                            'Put a vertical ordinate dimension for the newly created Point
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) - DIMSHIFTVALUE, 0) = 0 Then
                            End If
                        Else
                            'Put a vertical ordinate dimension for the newly created Point
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) + DIMSHIFTVALUE, 0) = 0 Then
                            End If
                        End If
                        firstTime = False
                    End If
                Next
            End If
            ' Unlike the checks inside the cavity pass, this one does not require firstTime to be
            ' False; if no deferred point was dimensioned (none stored, or no base edge found),
            ' firstTime is still True and the block dimension below is added with the edges
            ' selected at that moment.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                    BlockHeightDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    ' Same upward probe from index 4 to 99 along the other edge point's X,
                    ' appending the first edge hit.
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1) + (index * dimIncre)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        If firstTime Then
                            ' Inside this BothSides-only block the Else branch is the one taken:
                            ' the text goes DIMSHIFTVALUE below the next point's Y when YDir is
                            ' negative and below the origin's Y otherwise, at the other edge
                            ' point's X.
                            If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Top Then
                                If YDir < 0 Then
                                    LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                Else
                                    LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            Else
                                If YDir < 0 Then
                                    LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                Else
                                    LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If
                End If
            End If

            ' Handled like the block height above with oBlockWidthPoint; if the height has just
            ' added a dimension, firstTime is already False and this block only selects its edge.
            If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                    BlockWidthDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1) + (index * dimIncre)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        If firstTime Then
                            If DrawingSetting.FaceLeft_Xdim = VerticalDimPositionEnum.Top Then
                                If YDir < 0 Then
                                    LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                Else
                                    LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            Else
                                If YDir < 0 Then
                                    LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                Else
                                    LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                End If
                                'Put a vertical ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If

                End If
            End If
        End If
        ' The first pass's deferred points are dropped; the second pass creates its own
        ' collection.
        oPtsOnOtherSide = Nothing
        'Set the model doc back to pick mode
        DrawingDocumentObj.SetPickMode()

        'Rear facet in the left view is splitted. The top portion processed above.
        'The bottom Left facet is handled below.
        'This code loads all cavities in the face, sorts and dimensions.
        oCavityListOnFace = New CCavityList
        ' The second pass repeats the first along the other axis: the copy is sorted by Y,
        ' cavities are grouped by equal Y with their smallest and largest X, and type-2 ordinates
        ' are placed according to FaceLeft_Ydim and the sign of XDir.
        oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
        'Make a copy of the cavity collection object that contains all cavities.
        'oCavityListOnFace will be the object that will hold the cavities grouped by face to work on.
        'Transform the cavity points to the drawing view
        TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
        'Sort the cavities according to co-ordinate Y values. All cavities on the manifold is considered by default
        oCavityListOnFace.SortByCoordinateY()
        'Make a vector out of the block used to describe the block height and block width of the manifold
        'Knowing the direction in the drawing view and passing on a point in the model, Get the point in the drawing view 
        dPoint(0) = XDir
        ' The view-space point (XDir, 0, 0) and the view origin are now mapped to model space,
        ' giving the view's horizontal direction; dimIncre then becomes a hundredth of the X
        ' distance from origin to next point.
        dPoint(1) = 0.0
        dPoint(2) = 0.0
        oTPt1 = SWMathUtil.CreatePoint(dPoint)
        oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)

        dPoint(0) = 0.0
        dPoint(1) = 0.0
        dPoint(2) = 0.0
        oTPt2 = SWMathUtil.CreatePoint(dPoint)
        oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)

        oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
        'After getting the transformed next point. remember to transform if next point was computed in the model
        oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)
        'Get an approximate of the cavity increment
        dimIncre = (oNextPtInView.ArrayData(0) - oOriginInView.ArrayData(0)) / 100
        'Find whether a block dimension is on this side or not
        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
            'this edge is the edge that is parallel to the other edge at the proper orientation
            ReDim dotherEdgeData(2)
            ' The other edge choice is the reverse of the first pass: when the block width runs
            ' along X, the second coordinate moves to entry 1 or 4 of the bounding box; otherwise
            ' the third moves to entry 2 or 5, using the same corner-code tests.
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2" Then
                dotherEdgeData(1) = vBoundingBoxForManifold(1)
            Else
                dotherEdgeData(1) = vBoundingBoxForManifold(4)
            End If
        Else
            ReDim dotherEdgeData(2)
            dotherEdgeData(1) = oOrigin.ArrayData(1)
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            If strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6" Then
                dotherEdgeData(2) = vBoundingBoxForManifold(2)
            Else
                dotherEdgeData(2) = vBoundingBoxForManifold(5)
            End If
        End If
        oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
        ' In this pass only the other edge point's view Y is used: it fixes the horizontal line
        ' along which block edges are probed and the Y of block dimension text.
        oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)
        DrawingDocumentObj.ActivateView(oDrgView.Name)
        'Loop for finding the center point with the minimum X-ordinate but then the same Y ordinate
        boolstat = False
        index = 4
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
        DrawingDocumentObj.GraphicsRedraw2()
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
        ' Probes X = origin X + index × dimIncre along the horizontal line through the origin,
        ' from index 100 down to 4, with Append False. Example: origin X 0.05 and next X 0.25 give
        ' dimIncre 0.002, so the probes start at 0.25 and step back to 0.058.
        index = 100
        Do While (Not (boolstat) And (index > 3))
            'find the edge entity on the orthogobal side of the point
            boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0) + (index * dimIncre)), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
            index = index - 1
        Loop

        ' As in the first pass, finding no edge skips the whole second cavity pass, including its
        ' block dimensions.
        If boolstat = True Then
            notFound = False
        Else
            notFound = True
        End If
        ' firstTime is reset, so the second pass adds its own ordinate dimension.
        firstTime = True

        oPtsOnOtherSide = New Collection
        ' The name map is replaced together with oPtsOnOtherSide so keys restart at "Index-1";
        ' keeping the old collection would make Add raise an error for a duplicate key whenever
        ' the first pass had deferred points.
        oCavityNameOtherSide = Nothing
        oCavityNameOtherSide = New Collection
        If Not notFound Then
            'Statement to zoom into the cavity
            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
            ' Groups cavities that share a Y value, tracking their smallest and largest X in
            ' minOrd and maxOrd; i = j - 1 at the end skips the rest of the group, as in the first
            ' pass.
            For i = 1 To oCavityListOnFace.getCount
                minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                maxOrd = minOrd
                'Assume that all the cavities lie on different Y ordinate.
                j = i + 1
                SameCoord = True
                'If i is the last cavity then J is no the same face and loop should exit
                If j <= oCavityListOnFace.getCount Then
                    Do While (j <= oCavityListOnFace.getCount And SameCoord = True)
                        'If the next point does not have the same Y ordinate then exit the loop else look for the fares point from the cavity points
                        If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(1) - oCavityListOnFace.getCenterPoint(j).ArrayData(1)) Then
                            If minOrd > oCavityListOnFace.getCenterPoint(j).ArrayData(0) Then minOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(0)
                            If maxOrd < oCavityListOnFace.getCenterPoint(j).ArrayData(0) Then maxOrd = oCavityListOnFace.getCenterPoint(j).ArrayData(0)
                            j = j + 1
                        Else
                            SameCoord = False
                        End If
                    Loop
                End If
                ' As with LocX in the first pass, LocY only matters in the first-time branches,
                ' where it is replaced before use.
                LocY = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                ' Left placement for this pass puts the text DIMSHIFTVALUE left of the next
                ' point's X when XDir is negative and left of the origin's X otherwise; each group
                ' is represented by its largest X, maxOrd.
                If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Left Then
                    If XDir < 0 Then
                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                    Else
                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                    End If

                    'If all the cavities have to be dimensioned then go ahead and dimension else INjections in the list are to be alone dimensioned
                    If Not DrawingSetting.DimAllCavity Then
                        'based on the outer counter query the cavity is in the face D or not
                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                            End If
                            'For the first time set the proper LocY
                            If firstTime = True Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    Else
                        ' All the cavities have to be dimensioned
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                        End If
                        'For the first time set the proper LocY
                        If firstTime = True Then
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If
                ElseIf DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Right Then
                    ' Right placement puts the text DIMSHIFTVALUE right of the origin's X when
                    ' XDir is negative and right of the next point's X otherwise, using each
                    ' group's smallest X, minOrd.
                    If XDir < 0 Then
                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                    Else
                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                    End If
                    'If all the cavities have to be dimensioned then go ahead and dimension else INjections in the list are to be alone dimensioned
                    If Not DrawingSetting.DimAllCavity Then
                        'based on the outer counter query the cavity is in the face D or not
                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                            End If
                            'For the first time set the proper LocY
                            If firstTime = True Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    Else
                        ' All the cavities have to be dimensioned
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                        End If
                        'For the first time set the proper LocY
                        If firstTime = True Then
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If
                ElseIf DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.BothSides Then
                    ' BothSides along X mirrors the first pass: with XDir negative, a group whose
                    ' smallest X is closer to the next point than its largest is to the origin has
                    ' its maxOrd point deferred; otherwise its minOrd point is selected now, with
                    ' text DIMSHIFTVALUE right of the origin.
                    If XDir < 0 Then
                        If Abs(minOrd - oNextPtInView.ArrayData(0)) < Abs(maxOrd - oOriginInView.ArrayData(0)) Then
                            'Only if this statement satisfies go for the other side of the dimension
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = maxOrd
                                oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                ' Keys start again at "Index-1" because both collections were
                                ' replaced before this loop.
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                oCoordOfPtForOtherSide = Nothing
                            End If
                        Else
                            LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then
                                'based on the outer counter query the cavity is in the face D or not
                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        End If
                    Else
                        ' With XDir zero or positive, a group whose smallest X is closer to the
                        ' origin is selected now at maxOrd with text DIMSHIFTVALUE left of the
                        ' origin; otherwise its minOrd point is deferred. Example: origin X 0.05,
                        ' next X 0.25, minOrd 0.08 and maxOrd 0.20 give 0.03 < 0.05, so the point
                        ' at X 0.20 is selected.
                        If Abs(minOrd - oOriginInView.ArrayData(0)) < Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                            LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then
                                'based on the outer counter query the cavity is in the face D or not
                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) = True Then
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionD, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        ElseIf DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                            'Only if this statement satisfies go for the other side of the dimension
                            ReDim Preserve oCoordOfPtForOtherSide(2)
                            oCoordOfPtForOtherSide(0) = minOrd
                            oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                            oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                            oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                            oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                            oCoordOfPtForOtherSide = Nothing
                        End If
                    End If
                End If
                ' Skips the rest of the equal-Y group, as in the first pass.
                i = j - 1

            Next
            ' Here the block dimensions are tried only when their direction does not run along X
            ' in this view, the opposite of the first pass, so a given block dimension fits only
            ' one of the two passes.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned And Not firstTime Then
                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                    BlockHeightDimensioned = True

                    ' The flag is set before probing, so a failed probe is not retried in the
                    ' deferred block below, which also checks BlockHeightDimensioned.
                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    ' Probes rightward from index 4 to 99 of the X steps along the horizontal line
                    ' at the other edge point's Y, appending the first edge hit.
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0) + (index * dimIncre)), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                        If firstTime Then
                            If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir < 0 Then
                                    LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            Else
                                If XDir < 0 Then
                                    LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If

                End If
            End If

            ' The block width is handled the same way with oBlockWidthPoint and its own flag.
            If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned And Not firstTime Then
                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                    BlockWidthDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0) + (index * dimIncre)), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                        If firstTime Then
                            If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir < 0 Then
                                    LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            Else
                                If XDir < 0 Then
                                    LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If
                End If
            End If
        End If

        ' The second pass's list is released now that its groups are done.
        oCavityListOnFace = Nothing
        'Set the model doc back to pick mode
        DrawingDocumentObj.SetPickMode()

        'Dimension the points collected on the other side of the bottom left facet
        If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.BothSides Then
            ' Deferred points of the second pass get their own base edge, probed along the
            ' horizontal line through the origin from index 99 down to 4 with Append False.
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            boolstat = False
            index = 4

            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            index = 99
            Do While (Not (boolstat) And (index > 3))
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index - 1
            Loop

            If boolstat = True Then
                notFound = False
            Else
                notFound = True
            End If
            firstTime = True

            ' When no base edge is found, this pass's deferred points are neither selected nor
            ' reported missing.
            If Not notFound Then
                'Statement to zoom into the cavity
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' Each deferred point is selected by its stored coordinates, and a failure is
                ' reported under the name stored with key "Index-i".
                For i = 1 To oPtsOnOtherSide.Count
                    ocoord = oPtsOnOtherSide(i)
                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                    If boolstat = False Then
                        AddCavityToList(missingCavityCollectionD, CStr(oCavityNameOtherSide("Index-" & i.ToString)))
                    End If
                    ' The single dimension for this deferred set sits at Y = origin Y + 0.0127 and
                    ' at DIMSHIFTVALUE left of the next point's X when XDir is negative, right of
                    ' it otherwise.
                    If firstTime = True Then
                        If XDir < 0 Then
                            'Put an ordinate dimension for the newly created Point
                            If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) - DIMSHIFTVALUE, oOriginInView.ArrayData(1) + 0.0127, 0) = 0 Then
                            End If
                        Else
                            'Put an ordinate dimension for the newly created Point
                            If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) + DIMSHIFTVALUE, oOriginInView.ArrayData(1) + 0.0127, 0) = 0 Then
                            End If
                        End If
                        firstTime = False
                    End If

                Next

            End If
            ' As in the first deferred block, firstTime need not be False here, so when no
            ' deferred point was dimensioned the block height adds a dimension of its own.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                    BlockHeightDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0) + (index * dimIncre)), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        If firstTime Then
                            ' Inside this BothSides-only block the Else branch is taken: the text
                            ' goes DIMSHIFTVALUE right of the origin's X when XDir is negative and
                            ' right of the next point's X otherwise, at the other edge point's Y.
                            If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir < 0 Then
                                    LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            Else
                                If XDir < 0 Then
                                    LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If
                End If
            End If

            ' The block width is handled like the block height above, with oBlockWidthPoint and
            ' its own flag.
            If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                    BlockWidthDimensioned = True

                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                    'Statement to zoom into the cavity

                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    Do While (Not (boolstat) And (index < 100))
                        'find the edge entity on the orthogobal side of the point. 
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0) + (index * dimIncre)), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    Loop

                    If boolstat Then
                        'Statement to zoom into the cavity
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        If firstTime Then
                            If DrawingSetting.FaceLeft_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir < 0 Then
                                    LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            Else
                                If XDir < 0 Then
                                    LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                End If
                                'Put an ordinate dimension for the newly created Point
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    End If

                End If
            End If
        End If
        oPtsOnOtherSide = Nothing
        'Set the model doc back to pick mode
        DrawingDocumentObj.SetPickMode()

        ' Clears whatever is still selected, so no edge or sketch point picked by these passes
        ' stays selected after the method returns.
        DrawingDocumentObj.ClearSelection2(True)

    End Sub
#End Region
End Class
