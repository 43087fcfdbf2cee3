Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions

Partial Public Class CAutoDimImpl


    ''' <summary>
    ''' Adds ordinate dimensions for the cavities of the F face view in two passes. The first pass
    ''' measures cavity X positions from a manifold edge probed near the origin, and the second
    ''' repeats the same steps for Y positions. Each pass copies the stored cavity list, maps the
    ''' centres into drawing space, groups cavities that share a coordinate, selects one point per
    ''' group after the base edge, and calls AddOrdinateDimension once, right after the first point
    ''' is selected. In BothSides mode, groups closer to the far side are collected and handled in a
    ''' follow-up step, and failed picks go to missingCavityCollectionF. Block length and height
    ''' dimensions are tried only while their shared flags are still false, using class state such
    ''' as oDrgView, oTransform and vOutLine set beforehand.
    ''' </summary>
    Private Sub DimesionFaceF()
        ' Holds the names of deferred cavities under the keys "Index-n". Here n is the position of
        ' that cavity's point in oPtsOnOtherSide, so the follow-up step can name a point it failed
        ' to select.
        Dim oCavityNameOtherSide As Collection
        Dim strFaceName As String
        ' dZoomCenterX and dZoomCenterY hold the centre of vOutLine. Every later zoom to a 0.002-wide square is centred
        ' on them, while the edge probes zoom out to the full outline first.
        Dim dZoomCenterX As Double
        Dim dZoomCenterY As Double

        ' The name read here decides everything. The body runs only for a view named F, compared
        ' case-insensitively through UCaseN, and any other view leaves the drawing and all shared
        ' flags untouched.
        strFaceName = GetMDToolsViewName(SWAppObj, oDrgView)

        If UCaseN(strFaceName) = UCaseN("F") Then
            ' Created fresh for the X pass. The Y pass further down replaces it with a new, empty
            ' collection so its keys restart at Index-1.
            oCavityNameOtherSide = New Collection
            ' The F view is activated before any zoom, selection or dimension call. It is
            ' activated again before each later probe sequence in this method.
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            ' The list is rebuilt from oCavityListOnFaceTemp instead of using that list directly.
            ' The Y pass makes a second copy from the same temp data, and only the copy is mapped
            ' into drawing-view coordinates.
            oCavityListOnFace = New CCavityList
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)

            ' Sorting by X puts cavities that share an X coordinate next to each other. The
            ' grouping loop below needs this, because it only merges consecutive entries; an
            ' unsorted list would split one column into several groups.
            oCavityListOnFace.SortByCoordinateX()

            ' Maps the rear-view origin setting to an origin code for GetOriginPtFromBlock.
            ' Setting 1 gives 7, 4 gives 3, 3 gives 4 and 2 gives 8. Any other setting matches no
            ' case, so strOrigin and oOrigin keep whatever they held before this call.
            Select Case oLayoutVariables.ManifoldOriginRearView
                Case "1"
                    strOrigin = "7"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "4"
                    strOrigin = "3"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "3"
                    strOrigin = "4"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "2"
                    strOrigin = "8"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            End Select

            ' The model origin is mapped through the view transform into drawing-view coordinates.
            ' All probe positions and dimension locations below are measured from this point.
            oOriginInView = oOrigin.MultiplyTransform(oTransform)

            ' GetManifoldAxisInDrawingView sets XDir and YDir. Later code uses their signs to
            ' choose between the origin and the far point when placing dimensions, and uses their
            ' values as the length of the probe vectors built next.
            GetManifoldAxisInDrawingView(SWAppObj, oTransform, strFaceName, XDir, YDir)

            ' Builds the view-space point (0, YDir, 0). This point and the view-space zero point
            ' below are both mapped back into model space through the inverse transform, so
            ' together they give the model direction matching the view's Y axis.
            dPoint(0) = 0.0
            dPoint(1) = YDir
            dPoint(2) = 0.0

            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse())

            dPoint(0) = 0.0
            dPoint(1) = 0.0
            dPoint(2) = 0.0

            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse())

            ' GetNextPointInBlock takes that model direction, the model origin, the bounding box
            ' and the transform's scale element (index 12 of ArrayData) and returns a block point.
            ' That point is mapped into view space and serves as the far side along view Y.
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)

            ' The probe step is one hundredth of the view-Y distance from the origin to the far
            ' point. For example, origin Y 0.10 and far Y 0.30 give a step of 0.002, so the probes
            ' run from 0.108 to 0.298. The step is negative when the far point lies below the
            ' origin, and the probes then walk downward.
            dimIncre = (oNextPtInView.ArrayData(1) - oOriginInView.ArrayData(1)) / 100

            'While dimensioning cavity in the column 1 specifically dimensioning cavities along Xdimension is dimensioned from edge of the manifold
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                ' Builds the model point on the block edge opposite the origin. When the block
                ' length runs along view X, Y and Z come from the origin and X comes from
                ' bounding-box index 3 or 0. Of the codes set above, 4 and 8 take index 3, and 3
                ' and 7 take index 0.
                dotherEdgeData = Nothing
                ' Setting the array to Nothing first makes ReDim Preserve produce a fresh
                ' three-element zero array. No coordinate from an earlier call carries over.
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If (strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "5") Or (strOrigin = "8") Then
                    dotherEdgeData(0) = vBoundingBoxForManifold(3)
                Else
                    dotherEdgeData(0) = vBoundingBoxForManifold(0)
                End If
            Else
                ' Otherwise X and Z stay at the origin and Y comes from bounding-box index 1 or 4.
                ' Codes 3 and 4 take index 1, and codes 7 and 8 take index 4.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If (strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "3") Or (strOrigin = "2") Then
                    dotherEdgeData(1) = vBoundingBoxForManifold(1)
                Else
                    dotherEdgeData(1) = vBoundingBoxForManifold(4)
                End If
            End If
            ' oOtherEdge is mapped into view space. The block length and height probes below start
            ' from this point and step along the same axis as the cavity probe.
            oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
            oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)

            DrawingDocumentObj.ActivateView(oDrgView.Name)

            ' index starts at 4, so the first probe lies four steps from the origin. At most 96
            ' probes, indexes 4 to 99, run before the search gives up.
            boolstat = False
            index = 4
            ' Graphics update is turned on only while the view zooms to the full outline and
            ' redraws. It is turned off again before the probes and dimension inserts that follow.
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            ' Zooms to the view outline, using vOutLine elements 0 and 1 as one corner and 2 and 3
            ' as the other. Every edge probe in this method is preceded by this same zoom.
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
            dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2
            Do While Not boolstat And index < 100
                ' Each probe looks for an edge at the origin's X, with Y moved by index steps.
                ' Append is False, so a hit replaces any earlier selection and leaves the edge as
                ' the first selected entity, ahead of every cavity point appended below.
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            Loop

            'Dimension the cavities
            If boolstat Then
                ' notFound records whether a base edge was found. Without one, this pass attempts
                ' no cavity dimension and no block dimension, although the BothSides follow-up step
                ' still runs.
                notFound = False
            Else
                notFound = True
            End If
            ' firstTime stays True until the single AddOrdinateDimension call of this pass has
            ' run. The block-dimension checks after the loop also read it.
            firstTime = True
            ' Collects the points of deferred columns in BothSides mode. Each entry is its own
            ' three-element array of view coordinates, in the order the columns are met.
            oPtsOnOtherSide = New Collection
            If notFound = False Then

                ' 1. Making the view with the cavity to be dimensioned to fill  
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                ' Walks the sorted list one column at a time. i is the first cavity of a column,
                ' and j moves over the following cavities while IsTendsToZero accepts their X
                ' difference. minOrd and maxOrd track the lowest and highest Y in the column.
                For i = 1 To oCavityListOnFace.getCount
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                    maxOrd = minOrd

                    ' j starts just after i. When i is the last cavity, the inner loop is skipped
                    ' and minOrd and maxOrd both stay at that cavity's Y.
                    j = i + 1
                    SameCoord = True
                    If j <= oCavityListOnFace.getCount Then
                        Do While j <= oCavityListOnFace.getCount And SameCoord
                            ' Example: centres at X 0.05, 0.05, 0.05 and 0.08 with Y 0.02, 0.06,
                            ' 0.04 and 0.03. For i = 1, j stops at 4 with minOrd 0.02 and maxOrd
                            ' 0.06, and only one end of that column is selected.
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(0) - oCavityListOnFace.getCenterPoint(j).ArrayData(0)) Then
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
                        Loop
                    End If
                    ' LocX is the X of the column's first cavity. For the whole column, only that
                    ' first cavity's IsDimensionedFromThisCav flag and name are used.
                    LocX = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    ' Top mode places the dimension DIMSHIFTVALUE past the far point when YDir
                    ' is positive, and past the origin otherwise. The selected point is the
                    ' column's minOrd end.
                    If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Top Then    'top,  default
                        If YDir > 0 Then
                            LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                        Else
                            LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                        End If
                        ' When DimAllCavity is off, a column gets a selected point only if its
                        ' first cavity is flagged. When DimAllCavity is on, every column gets one.
                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Selects the sketch point at the column's X and minOrd, with
                                ' Append True so it joins the edge already selected. A failed pick
                                ' adds the cavity name to missingCavityCollectionF, and the loop
                                ' carries on.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                End If
                                ' The dimension is added once, right after the first column's
                                ' pick, whether or not that pick succeeded. Points of later
                                ' columns are only appended to the selection.
                                If firstTime = True Then
                                    ' The result is compared with 0, but neither outcome changes
                                    ' what happens next.
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        '.7  
                                    End If

                                    firstTime = False
                                End If
                            End If
                        Else
                            ' DoEvents lets pending Windows Forms messages run before this
                            ' branch's selection.
                            System.Windows.Forms.Application.DoEvents()
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    '.7  
                                End If

                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Bottom Then
                        If YDir > 0 Then
                            LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                        Else
                            LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then

                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        '.7  
                                    End If

                                    firstTime = False
                                End If
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then

                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    '.7  
                                End If

                                firstTime = False
                            End If
                        End If

                    ElseIf DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.BothSides Then

                        ' BothSides mode either dimensions a column now on the origin side or defers
                        ' it to the far side. The choice compares how close the column's two ends
                        ' lie to the two sides.
                        If YDir < 0 Then
                            ' With YDir negative, a column is deferred when its minOrd is closer
                            ' to the far point than its maxOrd is to the origin, and its maxOrd
                            ' end is stored. Example: far Y 0.30, origin Y 0.10, column 0.28 to
                            ' 0.29 gives 0.02 < 0.19, so the column is deferred.
                            If Math.Abs(minOrd - oNextPtInView.ArrayData(1)) < Math.Abs(maxOrd - oOriginInView.ArrayData(1)) Then
                                ' A column is deferred only when DimAllCavity is on or its first
                                ' cavity is flagged, the same rule that governs immediate
                                ' dimensions.
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                    oCoordOfPtForOtherSide(1) = maxOrd
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ' The key is "Index-" plus the count just reached, which ties
                                    ' the name to the point just added. The count rises by one on
                                    ' every add, so keys never repeat within a pass.
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                    ' Setting the array to Nothing makes the next ReDim Preserve
                                    ' allocate a new array. Points already stored in the
                                    ' collection keep their own coordinates.
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                ' Otherwise the column is dimensioned now, DIMSHIFTVALUE above the
                                ' origin, by selecting its minOrd end.
                                LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                        If Not boolstat Then
                                            AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then

                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                                '.7  
                                            End If

                                            firstTime = False
                                        End If
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then

                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            '.7  
                                        End If

                                        firstTime = False
                                    End If
                                End If
                            End If
                        Else
                            ' With YDir zero or positive, the test is mirrored. A column whose
                            ' minOrd is closer to the origin than its maxOrd is to the far point
                            ' is dimensioned below the origin from its maxOrd end; the others are
                            ' deferred with their minOrd end.
                            If Math.Abs(minOrd - oOriginInView.ArrayData(1)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(1)) Then
                                LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                        If Not boolstat Then
                                            AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then

                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                                '.7  
                                            End If

                                            firstTime = False
                                        End If
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then

                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            '.7  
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
                    ' Setting i to j - 1 makes Next move i to the first cavity of the next column,
                    ' so each column is handled once. In the example above, i becomes 3 and the
                    ' next group starts at cavity 4.
                    i = j - 1
                Next

                ' Block length is tried here only on the face named for it, only while
                ' BlockLengthDimensioned is False, and only after this pass has made its cavity
                ' dimension.
                If (strFaceTOPutBlockLength = strFaceName) And (Not BlockLengthDimensioned) And (firstTime = False) Then
                    ' The X pass takes block length only when it lies along view X. The Y pass
                    ' checks the opposite case, so exactly one of the two passes in this view can
                    ' take it.
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        ' The flag is set before the edge probe, so a probe that finds nothing is
                        ' not tried again in a later pass or view.
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While Not boolstat And index < 100
                            ' Probes from the opposite edge point with the same step and axis as
                            ' the cavity probe. Append True adds the edge to the current selection
                            ' instead of replacing it.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                ' The block dimension's placement follows the cavity setting.
                                ' Top puts it DIMSHIFTVALUE past the origin when YDir is
                                ' negative and past the far point otherwise; any other setting
                                ' puts it below the matching side.
                                If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7 
                                    End If

                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7

                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

                ' Block height follows the same rules as block length, using its own flag, its own
                ' face name and oBlockHeightPoint.
                If (strFaceTOPutBlockHeight = strFaceName) And (Not BlockHeightDimensioned) And (firstTime = False) Then
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        BlockHeightDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7  
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7  
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            ' The X-pass list is released; the Y pass builds its own copy from the temp list.
            oCavityListOnFace = Nothing
            ' Returns the drawing to pick mode once this pass's selections and dimension are done.
            DrawingDocumentObj.SetPickMode()

            ' The follow-up step for columns deferred in BothSides mode. It runs even when the first
            ' pass found no base edge; oPtsOnOtherSide is then empty, and only block dimensions
            ' remain possible.
            If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.BothSides Then
                DrawingDocumentObj.ActivateView(oDrgView.Name)
                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                Do While Not boolstat And index < 100
                    ' Probes for the origin edge again with Append False. This clears what the
                    ' first pass left selected, so the deferred points get a fresh base edge.
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index + 1
                Loop

                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If
                firstTime = True
                If notFound = False Then

                    ' 1. Making the view with the cavity to be dimensioned to fill  
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    ' All deferred points share one dimension location: X is DIMSHIFTVALUE past
                    ' the origin, and Y is DIMSHIFTVALUE beyond the far point, below it when YDir
                    ' is negative and above it otherwise.
                    LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                    For i = 1 To oPtsOnOtherSide.Count

                        ' Points come back in stored order, which follows the sorted X order of
                        ' their columns.
                        ocoord = oPtsOnOtherSide(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            ' The key "Index-" plus i returns the cavity name stored with the i-th
                            ' point, so a failed pick is reported under the right name.
                            AddCavityToList(missingCavityCollectionF, oCavityNameOtherSide("Index-" & i.ToString))
                        End If
                        If firstTime = True Then
                            If YDir < 0 Then
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) - DIMSHIFTVALUE, 0) = 0 Then
                                    '.7
                                End If
                            Else
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) + DIMSHIFTVALUE, 0) = 0 Then
                                    '.7
                                End If
                            End If
                            firstTime = False
                        End If
                    Next
                End If

                ' Unlike the first pass, this check does not require a cavity dimension. firstTime
                ' was reset to True above and is False only if at least one deferred point was
                ' processed.
                If (strFaceTOPutBlockLength = strFaceName) And (Not BlockLengthDimensioned) Then

                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7  
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

                If (strFaceTOPutBlockHeight = strFaceName) And (Not BlockHeightDimensioned) Then

                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        BlockHeightDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                        '.7  
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            ' The deferred-point collection is released before the Y pass creates a new one.
            oPtsOnOtherSide = Nothing
            DrawingDocumentObj.SetPickMode()

            ' The Y pass starts from a new copy of the same temp list, mapped into the view again.
            ' This time it is sorted by Y, so cavities sharing a Y coordinate sit next to each
            ' other.
            oCavityListOnFace = New CCavityList
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)

            oCavityListOnFace.SortByCoordinateY()

            ' The same probe-direction construction as the X pass, but with (XDir, 0, 0). The
            ' result is the far point along view X.
            dPoint(0) = XDir
            dPoint(1) = 0.0
            dPoint(2) = 0.0

            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse())

            dPoint(0) = 0.0
            dPoint(1) = 0.0
            dPoint(2) = 0.0

            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse())

            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)

            ' The step is one hundredth of the view-X span. For example, origin X 0.05 and far X
            ' 0.25 give 0.002, so the probes run from 0.058 to 0.248.
            dimIncre = (oNextPtInView.ArrayData(0) - oOriginInView.ArrayData(0)) / 100

            ' In the Y pass, the opposite edge point swaps roles. When block length runs along
            ' view X, Y comes from index 1 or 4; otherwise X comes from index 3 or 0. The
            ' origin-code rules are the same as in the X pass.
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If (strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "3") Or (strOrigin = "2") Then
                    dotherEdgeData(1) = vBoundingBoxForManifold(1)
                Else
                    dotherEdgeData(1) = vBoundingBoxForManifold(4)
                End If
            Else
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)

                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                If (strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "5") Or (strOrigin = "8") Then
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
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            Do While Not boolstat And index < 100
                ' Probes for the base edge along view X at the origin's Y. Append False again
                ' starts a new selection.
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            Loop

            'Dimension the cavities
            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If

            firstTime = True
            oPtsOnOtherSide = New Collection
            ' The names collection is reset so its keys restart at Index-1, matching the new
            ' points collection.
            oCavityNameOtherSide = Nothing
            oCavityNameOtherSide = New Collection

            If notFound = False Then
                ' 1. Making the view with the cavity to be dimensioned to fill  
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' Groups rows the same way the X pass groups columns. Consecutive cavities whose Y
                ' is within tolerance form one row, and minOrd and maxOrd are the smallest and
                ' largest X in it.
                For i = 1 To oCavityListOnFace.getCount
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    maxOrd = minOrd

                    j = i + 1
                    SameCoord = True
                    If j <= oCavityListOnFace.getCount Then
                        Do While j <= oCavityListOnFace.getCount And SameCoord
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(1) - oCavityListOnFace.getCenterPoint(j).ArrayData(1)) Then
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
                        Loop
                    End If
                    ' LocY starts at the row's Y, but every placement in this pass overwrites it
                    ' before the dimension is added.
                    LocY = oCavityListOnFace.getCenterPoint(i).ArrayData(1)

                    ' Left mode places the dimension DIMSHIFTVALUE left of the far point when XDir
                    ' is negative, and left of the origin otherwise. It selects the row's maxOrd
                    ' end.
                    If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Left Then
                        If XDir < 0 Then
                            LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                        Else
                            LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                        End If

                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then
                                    ' The Y-pass dimension is placed at a fixed Y, 0.0127 above
                                    ' the origin, whatever row is being dimensioned.
                                    LocY = oOriginInView.ArrayData(1) + 0.0127

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        '.7  
                                    End If

                                    firstTime = False
                                End If
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127

                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    '.7  
                                End If

                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Right Then
                        If XDir < 0 Then
                            LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                        Else
                            LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime = True Then

                                    LocY = oOriginInView.ArrayData(1) + 0.0127

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        '.7  
                                    End If

                                    firstTime = False
                                End If
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime = True Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127

                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    '.7  
                                End If

                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.BothSides Then
                        ' In BothSides mode with XDir negative, a row is deferred with its maxOrd end
                        ' when its minOrd is closer to the far point than its maxOrd is to the
                        ' origin. Otherwise it is dimensioned right of the origin from its minOrd
                        ' end.
                        If XDir < 0 Then
                            If Math.Abs(minOrd - oNextPtInView.ArrayData(0)) < Math.Abs(maxOrd - oOriginInView.ArrayData(0)) Then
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
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                        If Not boolstat Then
                                            AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then

                                            LocY = oOriginInView.ArrayData(1) + 0.0127

                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                                '.7  
                                            End If

                                            firstTime = False
                                        End If
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127

                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            '.7  
                                        End If

                                        firstTime = False
                                    End If
                                End If
                            End If
                        Else
                            ' With XDir zero or positive, a row whose minOrd is closer to the
                            ' origin is dimensioned left of the origin from its maxOrd end. Other
                            ' qualifying rows are deferred with their minOrd end.
                            If Math.Abs(minOrd - oOriginInView.ArrayData(0)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                                LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                        If Not boolstat Then
                                            AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If firstTime = True Then

                                            LocY = oOriginInView.ArrayData(1) + 0.0127

                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                                '.7  
                                            End If

                                            firstTime = False
                                        End If
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    'select a dimensioned cavities for dimensioning while not dimensioning all cavity or face is planar.
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionF, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime = True Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127

                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            '.7  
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
                        End If
                    End If
                    ' As in the X pass, this moves Next on to the first cavity of the following
                    ' row.
                    i = j - 1
                Next

                ' The Y pass takes block length only when it does not run along view X, which is
                ' the complement of the X-pass test.
                If (strFaceTOPutBlockLength = strFaceName) And (Not BlockLengthDimensioned) And (firstTime = False) Then
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Left Then
                                    If XDir < 0 Then
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If

                                    ' Block dimensions in the Y pass are placed at the opposite
                                    ' edge's view Y, shifted left or right by the Left or Right
                                    ' setting and the XDir sign.
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                Else
                                    If XDir < 0 Then
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

                ' Block height in the Y pass follows the same rules, using its own flag and
                ' oBlockHeightPoint.
                If (strFaceTOPutBlockHeight = strFaceName) And (Not BlockHeightDimensioned) And (firstTime = False) Then
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        BlockHeightDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Left Then
                                    If XDir < 0 Then
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                Else
                                    If XDir < 0 Then
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If
            oCavityListOnFace = Nothing
            DrawingDocumentObj.SetPickMode()

            ' The follow-up step for rows deferred in BothSides mode, mirroring the X-pass one.
            If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.BothSides Then
                DrawingDocumentObj.ActivateView(oDrgView.Name)
                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                Do While Not boolstat And index < 100
                    ' Reselects the origin edge along view X with Append False, so the deferred
                    ' row points start a fresh selection.
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index + 1
                Loop

                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If
                firstTime = True
                If notFound = False Then

                    ' 1. Making the view with the cavity to be dimensioned to fill  
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    For i = 1 To oPtsOnOtherSide.Count

                        ocoord = oPtsOnOtherSide(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            AddCavityToList(missingCavityCollectionF, oCavityNameOtherSide("Index-" & i.ToString))
                        End If
                        If firstTime = True Then
                            ' All deferred rows share one location: Y is 0.0127 above the origin,
                            ' and X is DIMSHIFTVALUE left of the far point when XDir is negative
                            ' and right of it otherwise.
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            If XDir < 0 Then
                                If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) - DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    '.7
                                End If
                            Else
                                If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) + DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    '.7
                                End If
                            End If
                            firstTime = False
                        End If
                    Next
                End If

                ' As in the X-pass follow-up, no cavity dimension is required here. The block edge
                ' is still taken only when BlockLengthDimensioned is False.
                If (strFaceTOPutBlockLength = strFaceName) And (Not BlockLengthDimensioned) Then
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then


                        BlockLengthDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False


                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop

                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)


                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Left Then
                                    If XDir < 0 Then
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                Else
                                    If XDir < 0 Then
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE

                                    Else
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE

                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

                ' Block height in the Y follow-up follows the same rules as block length, using
                ' its own flag.
                If (strFaceTOPutBlockHeight = strFaceName) And (Not BlockHeightDimensioned) Then
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        BlockHeightDimensioned = True
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While Not boolstat And index < 100
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            If firstTime = True Then
                                If DrawingSetting.FaceBack_Ydim = HorizontalDimPositionEnum.Left Then
                                    If XDir < 0 Then
                                        LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE

                                    Else
                                        LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7  
                                    End If
                                Else
                                    If XDir < 0 Then
                                        LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE

                                    Else
                                        LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE

                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                        '.7
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If

            ' The deferred points are released, and pick mode is restored before the final
            ' clearing of the selection.
            oPtsOnOtherSide = Nothing
            DrawingDocumentObj.SetPickMode()

            'To clear the selecion
            DrawingDocumentObj.ClearSelection2(True)
        End If


    End Sub
End Class
