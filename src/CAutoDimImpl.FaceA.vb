Imports VESTReadCavityData965.Extensions
Imports SolidWorks.Interop.sldworks
Imports VESTDrawingGenerator965
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions
Imports VestLocalization

Partial Public Class CAutoDimImpl


#Region "Dimension Face A"

    ''' <summary>
    ''' Adds ordinate dimensions to drawing view "A" in two passes. The first pass groups cavity
    ''' centres by view X and dimensions them along the view's vertical axis; the second groups them
    ''' by view Y and dimensions them along the horizontal axis. Each pass maps the block origin and
    ''' a far block point into view coordinates, selects a block edge found by probing from the
    ''' origin, appends one point per group, and creates the dimension once. Under BothSides, groups
    ''' nearer the far side are held back and dimensioned in a later round. Length and width edges
    ''' are added once, and failed point selections go to missingCavityCollectionA.
    ''' </summary>
    Private Sub DimesionFaceA()

        ' The MDTools view name decides whether this view is face A. oDrgView.Name is only used to
        ' activate the view.
        Dim strCheckview As String = MAutoDim.GetMDToolsViewName(SWAppObj, oDrgView)

        ' Both sides pass through UCaseN, so "a" and "A" match. For any other view the method does
        ' nothing.
        If UCaseN(strCheckview) = UCaseN("A") Then

            ' Maps each queued far-side point's running index to its cavity name during the
            ' vertical pass. The horizontal pass replaces it with a new collection.
            Dim oCavityNameOtherSide As New Collection

            DrawingDocumentObj.ActivateView(oDrgView.Name)

            oCavityListOnFace = Nothing
            ' A new CCavityList is passed to CopyCavityData and then moved into drawing
            ' coordinates with oTransform, so the sort and the column grouping below work on
            ' view-space X and Y.
            oCavityListOnFace = New CCavityList
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            ' After this call getCenterPoint returns view-space points. minOrd, maxOrd and every
            ' cavity SelectByID2 coordinate rely on that.
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            'Sort cavity list based on ordinate direction
            oCavityListOnFace.SortByCoordinateX() 'ClosestToFarthestX


            ' dZoomCenterX holds the midpoint of vOutLine(0) and vOutLine(2) and is passed to
            ' ViewZoomTo2 as the first coordinate of the zoom box. dZoomCenterY holds the midpoint of
            ' entries 1 and 3 and is passed second.
            Dim dZoomCenterX, dZoomCenterY As Double

            ' Only the codes "1" to "4" are handled. Each stores the code in strOrigin and asks
            ' GetOriginPtFromBlock for a model-space point built from vBoundingBoxForManifold. Any
            ' other value leaves strOrigin and oOrigin as they were before this call.
            Select Case oLayoutVariables.ManifoldOriginTopView

                Case "1"
                    strOrigin = "1"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

                Case "4"
                    strOrigin = "4"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)


                Case "3"
                    strOrigin = "3"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)


                Case "2"
                    strOrigin = "2"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

            End Select

            ' oOrigin stays in model space for building oOtherEdge and for GetNextPointInBlock.
            ' Its view-space image, oOriginInView, is the reference for every probe and every
            ' placement offset.
            oOriginInView = oOrigin.MultiplyTransform(oTransform)


            ' This call sets XDir and YDir. YDir becomes the Y of the direction probe point below,
            ' and the signs of both decide which of oOriginInView and oNextPtInView lies on the
            ' positive side of each view axis.
            GetManifoldAxisInDrawingView(SWAppObj, oTransform, strCheckview, XDir, YDir)

            ' The point (0, YDir, 0) and the view origin are both taken back into model space, so
            ' together the pair describes the view's vertical direction in block coordinates.
            dPoint(0) = 0.0#
            dPoint(1) = YDir
            dPoint(2) = 0.0#
            oTPt1 = SWMathUtil.CreatePoint((dPoint))
            ' Multiplying by oTransform.Inverse() converts view space to model space, the frame of
            ' oOrigin and vBoundingBoxForManifold.
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse())

            dPoint(0) = 0.0#
            dPoint(1) = 0.0#
            dPoint(2) = 0.0#
            oTPt2 = SWMathUtil.CreatePoint((dPoint))
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse())
            ' The last argument is element 12 of the transform's array data, the scale slot of a
            ' SolidWorks MathTransform. The returned model point is used below as the far end of
            ' the block along the probed direction.
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            ' Mapped back through oTransform, so oNextPtInView and oOriginInView share the view
            ' frame and can be subtracted.
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)

            ' dimIncre is one hundredth of the signed block span along view Y. Example: origin Y
            ' 0.10 and far Y 0.20 give 0.001, so index 99 probes at 0.199 and index 4 at 0.104. A
            ' far Y of 0.00 gives -0.001, and the probes then run downward.
            dimIncre = ((oNextPtInView.ArrayData(1)) - (oOriginInView.ArrayData(1))) / 100


            '=====================================================================================================================================
            ' select edge in manifold block along its y dir
            '=====================================================================================================================================

            ' select the edge in Block Length  direction 
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                ' oOtherEdge starts from the origin and moves to the opposite bounding-box face
                ' along one model axis: X when the block length runs along view X, Z otherwise.
                ' Setting the array to Nothing first makes ReDim Preserve start from a fresh
                ' three-element array.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(3 - 1)
                dotherEdgeData(1) = (oOrigin.ArrayData(1))
                dotherEdgeData(2) = (oOrigin.ArrayData(2))
                ' Origin codes "1", "4", "5" and "8" take bounding-box entry 3 as the X
                ' coordinate. Every other code takes entry 0.
                If ((strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "5") Or (strOrigin = "8")) Then

                    dotherEdgeData(0) = vBoundingBoxForManifold((3))

                Else

                    dotherEdgeData(0) = vBoundingBoxForManifold((0))


                End If

            Else

                ' Same fresh-array reset, now keeping the origin's X and Y and moving only Z.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(3 - 1)
                dotherEdgeData(1) = (oOrigin.ArrayData(1))
                dotherEdgeData(0) = (oOrigin.ArrayData(0))

                ' Codes "1", "2", "5" and "6" take bounding-box entry 2 as the Z coordinate. Other
                ' codes take entry 5.
                If ((strOrigin = "1") Or (strOrigin = "2") Or (strOrigin = "5") Or (strOrigin = "6")) Then

                    dotherEdgeData(2) = vBoundingBoxForManifold((2))

                Else

                    dotherEdgeData(2) = vBoundingBoxForManifold((5))


                End If


            End If

            ' The far-face point is mapped into view space. In this pass only its view X is used,
            ' as the probe line and placement X for the length and width edges.
            oOtherEdge = SWMathUtil.CreatePoint((dotherEdgeData))
            oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)


            DrawingDocumentObj.ActivateView(oDrgView.Name)
            boolstat = False
            index = 4
            ' Graphics updating is switched on just long enough to zoom to the full view outline
            ' and redraw, so the whole block is on screen for the edge probes.
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            ' Updating stays off from here, so the view does not repaint while the probes change
            ' the selection.
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

            'Centre of the view outline, used to zoom in for precise selection of entities
            dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
            dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2

            ' The probe walks from index 99 down to 4 along view Y at the origin's view X, so the
            ' first hit is the one nearest the far end. Missing all 96 positions leaves boolstat
            ' False.
            index = 99
            Do While (((boolstat = False) And (index > 3)))
                ' Append is False, so this edge replaces any earlier selection and becomes the
                ' first selected entity that the cavity points are appended to.
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index - 1
            Loop

            ' notFound gates the whole cavity loop and the length and width edges of this round.
            ' If the edge cannot be selected, nothing is dimensioned and no cavity is listed as
            ' missing.
            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If


            ' firstTime stays True until the first AddOrdinateDimension of this round, so each
            ' round creates at most one cavity dimension.
            firstTime = True
            oPtsOnOtherSide = New Collection 'Temporary collection to as point location at other side of manifold in case we need to dimension at other 
            'If we cannot find the entity in this view
            If (notFound = False) Then
                'Changed to increase precision of selection
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' The upper bound is read once when the For starts. The body moves i past each
                ' group by setting it to j - 1 before Next.
                For i = 1 To oCavityListOnFace.getCount()
                    ' minOrd and maxOrd start at this cavity's view Y and widen over the following
                    ' cavities with the same view X. The sort by X makes such cavities contiguous.
                    minOrd = (oCavityListOnFace.getCenterPoint(i).ArrayData(1))
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True
                    If (j <= oCavityListOnFace.getCount()) Then
                        Do While (((j <= oCavityListOnFace.getCount()) And (SameCoord = True)))
                            ' Columns are matched by IsTendsToZero on the X difference, not by
                            ' exact equality.
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(0) - oCavityListOnFace.getCenterPoint(j).ArrayData(0)) Then
                                If (minOrd > (oCavityListOnFace.getCenterPoint(j).ArrayData(1))) Then
                                    minOrd = (oCavityListOnFace.getCenterPoint(j).ArrayData(1))
                                End If
                                If (maxOrd < (oCavityListOnFace.getCenterPoint(j).ArrayData(1))) Then
                                    maxOrd = (oCavityListOnFace.getCenterPoint(j).ArrayData(1))
                                End If
                                ' j advances only while X still matches. The first mismatch ends
                                ' the scan with j at the first cavity of the next column, or at
                                ' count + 1 after the last.
                                j = j + 1
                            Else
                                SameCoord = False
                            End If
                        Loop
                    End If

                    LocX = (oCavityListOnFace.getCenterPoint(i).ArrayData(0))
                    ' Top places the text DIMSHIFTVALUE above oNextPtInView when YDir is positive
                    ' and above oOriginInView otherwise, always offset in +Y.
                    If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Top) Then

                        If (YDir > 0) Then

                            LocY = (oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE

                        Else

                            LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE


                        End If

                        If DrawingSetting.DimAllCavity = False Then 'Dimension only when single dimension displayed per site specification
                            ' Without DimAllCavity, only groups whose first cavity is flagged by
                            ' getIsDimensionedFromThisCav get a point selected. Unflagged groups
                            ' are skipped and never listed as missing.
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Top selects the group's point at minOrd, using the first cavity's
                                ' X and Z, with Append True so it joins the edge already selected.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    ' A failed selection records only the name of cavity i, the
                                    ' first of its group.
                                    AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                End If
                                ' The dimension is created after the first selection attempt,
                                ' whether or not that selection succeeded. Later groups only add
                                ' their points to the selection.
                                If (firstTime) Then
                                    LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                    ' Type code 3 is used for every ordinate in this vertical
                                    ' pass. The horizontal pass uses 2.
                                    If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'Display for all cavities (DimAllCavity holds true)
                            ' DimAllCavity drops the flag check, so every column group gets its
                            ' point selected, still once per group.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                            End If
                            If (firstTime) Then
                                LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                End If
                                firstTime = False
                            End If
                        End If


                    ElseIf (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Bottom) Then
                        ' Bottom mirrors Top. The text goes DIMSHIFTVALUE below oOriginInView when
                        ' YDir is positive and below oNextPtInView otherwise, and the group's
                        ' point at maxOrd is selected instead of minOrd.
                        If YDir > 0 Then 'Manifold view can show face up or down.

                            LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE 'Dimension below manifold view with face up
                        Else

                            LocY = (oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE 'Dimension below manifold view with face down

                        End If

                        If DrawingSetting.DimAllCavity = False Then 'Dimension only when single dimension displayed per site specification
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Same selection, missing-cavity and first-dimension steps as Top,
                                ' but at maxOrd.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                End If
                                If (firstTime) Then
                                    LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                    If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'Display for all cavity (DimAllCavity holds true)
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                            End If
                            If (firstTime) Then
                                LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                End If
                                firstTime = False
                            End If
                        End If

                    ElseIf (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.BothSides) Then
                        ' BothSides splits groups by which block end they are nearer. With YDir
                        ' positive, a group whose minOrd is closer to the origin than its maxOrd
                        ' is to the far point is dimensioned now, below the origin, from its
                        ' maxOrd point. Otherwise its minOrd point is queued for the far-side
                        ' round.
                        If YDir > 0 Then 'Manifold view can show face up or down.
                            ' Example with origin Y 0.10 and far Y 0.20: a group spanning 0.12 to
                            ' 0.15 compares 0.02 with 0.05 and is dimensioned here. A group
                            ' spanning 0.17 to 0.18 compares 0.07 with 0.02 and is queued. Equal
                            ' distances also queue, because the test is strict.
                            If (Math.Abs(minOrd - (oOriginInView.ArrayData(1))) < Math.Abs(maxOrd - (oNextPtInView.ArrayData(1)))) Then
                                LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE
                                If DrawingSetting.DimAllCavity = False Then 'Dimension only when single dimension displayed per site specification
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If (firstTime) Then
                                            LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                            If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'Display for all cavity (DimAllCavity holds true)
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If (firstTime) Then
                                        LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                        If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            ElseIf (DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                ' A queued point keeps the first cavity's X and Z with minOrd as
                                ' Y. It is queued only under the same flag-or-DimAllCavity filter
                                ' used for groups dimensioned now.
                                ReDim Preserve oCoordOfPtForOtherSide(3 - 1)
                                oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                oCoordOfPtForOtherSide(1) = minOrd
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                ' The key "Index-n" uses the count just after Add, so n equals the
                                ' point's 1-based position in oPtsOnOtherSide. The later round
                                ' looks the cavity name up by that position.
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count.ToString))
                                ' Clearing the array makes the next ReDim Preserve start from a
                                ' new array, so coordinates already added to the collection are
                                ' not overwritten.
                                oCoordOfPtForOtherSide = Nothing
                            End If
                        Else 'Manifold view can show face up or down.
                            ' With YDir not positive the roles swap. A group nearer the far point
                            ' is queued at maxOrd, and the rest are dimensioned now, above the
                            ' origin, from their minOrd point.
                            If (Math.Abs(minOrd - (oNextPtInView.ArrayData(1))) < Math.Abs(maxOrd - (oOriginInView.ArrayData(1)))) Then
                                If (DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then 'Dimension is on other side of manifold view
                                    ReDim Preserve oCoordOfPtForOtherSide(3 - 1)
                                    oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                    oCoordOfPtForOtherSide(1) = maxOrd
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count.ToString))
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                ' LocY sits DIMSHIFTVALUE above the origin's view Y.
                                LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE
                                If DrawingSetting.DimAllCavity = False Then 'Dimension only when single dimension displayed per site specification
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If (firstTime) Then
                                            LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                            If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'Display for all cavity (DimAllCavity holds true)
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If (firstTime) Then
                                        LocX = (oOriginInView.ArrayData(0)) - 0.0127 'Offset from end of manifold block
                                        If (oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0.0#) = 0) Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Skips the rest of the group. Example: view X values 0.05, 0.05, 0.08 with Y
                    ' 0.30, 0.10, 0.20 give, for i = 1, minOrd 0.10 and maxOrd 0.30 and end with j
                    ' = 3. i becomes 2, and Next moves it to 3.
                    i = j - 1
                Next

                ' The block length is handled only on the view named by strFaceTOPutBlockLength
                ' and only while BlockLengthDimensioned is False. Setting it True below stops
                ' later rounds and calls from adding it again.
                If (strFaceTOPutBlockLength = strCheckview) And (BlockLengthDimensioned = False) Then
                    If (firstTime = False) Then 'Only once we will be able to dimension block we can dimension block length & width
                        ' This pass takes the length only when IsBlockDimensionAlongXDirInThisView
                        ' is True. The horizontal pass checks for False with the same arguments.
                        If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True) Then
                            boolstat = False
                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                            ' This probe runs from index 4 up to 99 along view Y at oOtherEdge's
                            ' view X, the far face. It appends the edge to the current selection
                            ' instead of replacing it.
                            Do While ((boolstat = False) And (index < 100))
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1
                            Loop

                            ' If all 96 probes miss, BlockLengthDimensioned stays False, and a
                            ' later round or call can try again.
                            If boolstat = True Then
                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                                ' The flag is set as soon as the far edge is selected.
                                BlockLengthDimensioned = True

                                ' LocY follows the same Top or Bottom side rule as the cavity
                                ' ordinates, with oOtherEdge's view X as the placement X.
                                If (firstTime) Then

                                    If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Top) Then
                                        If YDir > 0 Then 'Manifold view can show face up or down.
                                            LocY = (oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE
                                        Else

                                            LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                        End If
                                    Else
                                        If YDir > 0 Then 'Manifold view can show face up or down.
                                            LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE
                                        Else

                                            LocY = (oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                        End If
                                    End If
                                    firstTime = False
                                End If

                            End If
                        End If
                    End If
                End If

                ' Width repeats the length steps using oBlockWidthPoint and BlockWidthDimensioned,
                ' and also requires firstTime to be False in this round.
                If (strFaceTOPutBlockWidth = strCheckview) And (BlockWidthDimensioned = False) Then
                    If (firstTime = False) Then 'Only once we will be able to dimension block length & width
                        ' As with length, the vertical pass takes the width only when it runs
                        ' along view X.
                        If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = True) Then
                            boolstat = False
                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                            ' Appending probe along view Y at the far face's X, up to index 99.
                            Do While ((boolstat = False) And (index < 100))
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1
                            Loop
                            If boolstat = True Then
                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                                ' Marks the width done as soon as its edge is selected.
                                BlockWidthDimensioned = True
                                If (firstTime) Then
                                    If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Top) Then
                                        If YDir > 0 Then 'Manifold view can show face up or down.
                                            LocY = (oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE
                                        Else

                                            LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                        End If
                                    Else
                                        If YDir > 0 Then 'Manifold view can show face up or down.
                                            LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE
                                        Else

                                            LocY = (oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                        End If
                                    End If
                                    firstTime = False
                                End If
                            End If
                        End If
                    End If

                End If

            End If
            ' Releases this pass's transformed list. The horizontal pass builds a new one from
            ' oCavityListOnFaceTemp.
            oCavityListOnFace = Nothing
            ' Returns the drawing to selection mode before the BothSides round or the next pass
            ' starts.
            DrawingDocumentObj.SetPickMode()


            ' BothSides far-side round: the edge is selected again, the queued points are appended,
            ' and one new dimension is placed on the side opposite the first-round ones.
            If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.BothSides) Then

                ' firstTime is reset so the queued points get their own dimension, separate from
                ' the first round's.
                firstTime = True
                DrawingDocumentObj.ActivateView(oDrgView.Name)

                ' Recomputed from the same oOriginInView and oNextPtInView, so the value matches
                ' the first round's.
                dimIncre = ((oNextPtInView.ArrayData(1)) - (oOriginInView.ArrayData(1))) / 100

                '=====================================================================================================================================
                ' select edge in manifold block along its y dir
                '=====================================================================================================================================

                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                index = 99
                ' Same downward edge probe with Append False, which drops everything selected in
                ' the first round.
                Do While ((boolstat = False) And (index > 3))
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index - 1
                Loop
                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If
                ' If the edge is missed, the queued points are neither selected nor listed as
                ' missing.
                If (notFound = False) Then
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    'Dimension the points collected for the other side of the manifold view
                    For i = 1 To oPtsOnOtherSide.Count
                        ' Each entry is the three-element array stored earlier. Collection
                        ' indexing is 1-based, matching the "Index-" keys.
                        ocoord = oPtsOnOtherSide(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            ' Example: the third queued point was stored with key "Index-3", so a
                            ' failed selection here records that cavity's name.
                            AddCavityToList(missingCavityCollectionA, oCavityNameOtherSide("Index-" & i.ToString))
                        End If
                        If (firstTime) Then
                            ' The text goes DIMSHIFTVALUE above the far point when YDir is
                            ' positive and below it otherwise, opposite to where first-round
                            ' BothSides groups were placed. X is again 0.0127 less than the origin's
                            ' view X.
                            If YDir > 0 Then 'Manifold view can show face up or down.
                                If (oModelDocExtension.AddOrdinateDimension(3, ((oOriginInView.ArrayData(0)) - 0.0127), ((oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE), 0.0#) = 0) Then
                                End If
                            Else
                                If (oModelDocExtension.AddOrdinateDimension(3, ((oOriginInView.ArrayData(0)) - 0.0127), ((oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE), 0.0#) = 0) Then
                                End If
                            End If
                            firstTime = False
                        End If
                    Next
                End If

                ' Unlike the first round, this check does not require firstTime to be False. When
                ' nothing was queued, firstTime is still True and the length edge itself triggers
                ' the dimension.
                If (strFaceTOPutBlockLength = strCheckview) And (BlockLengthDimensioned = False) Then
                    If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = True) Then
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        ' Probes upward along view Y at the far face's X and appends the edge to
                        ' whatever this round has selected.
                        Do While ((boolstat = False) And (index < 100))
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockLengthDimensioned = True
                            ' Placement follows the Top or Bottom rule with oOtherEdge's view X, and
                            ' firstTime is cleared so the width step below only adds its edge.
                            If (firstTime) Then
                                If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Top) Then
                                    If YDir > 0 Then
                                        LocY = (oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE
                                    Else
                                        LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                    End If
                                Else
                                    If YDir > 0 Then
                                        LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE
                                    Else
                                        LocY = (oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

                ' Width repeats the length steps. If length already created the dimension in this
                ' round, firstTime is False and width only adds its edge.
                If (strFaceTOPutBlockWidth = strCheckview) And (BlockWidthDimensioned = False) Then
                    If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = True) Then
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While ((boolstat = False) And (index < 100))
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), (oOriginInView.ArrayData(1)) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockWidthDimensioned = True
                            If (firstTime) Then
                                If (DrawingSetting.FaceTop_Xdim = VerticalDimPositionEnum.Top) Then
                                    If YDir > 0 Then
                                        LocY = (oNextPtInView.ArrayData(1)) + DIMSHIFTVALUE
                                    Else
                                        LocY = (oOriginInView.ArrayData(1)) + DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                    End If
                                Else
                                    If YDir > 0 Then
                                        LocY = (oOriginInView.ArrayData(1)) - DIMSHIFTVALUE
                                    Else
                                        LocY = (oNextPtInView.ArrayData(1)) - DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(3, (oOtherEdge.ArrayData(0)), LocY, 0.0#) = 0) Then
                                    End If
                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If
            End If

            ' Both collections are dropped once the vertical pass is done. The horizontal pass
            ' creates new ones.
            oPtsOnOtherSide = Nothing 'Release memory
            oCavityNameOtherSide = Nothing 'Release memory
            DrawingDocumentObj.SetPickMode()

            '=====================================================================================================================================
            ' Dimensions along the x direction of the view
            '=====================================================================================================================================

            oCavityListOnFace = New CCavityList
            ' Same preparation as the vertical pass, but sorted by view Y, so cavities on one row
            ' sit together for grouping.
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            oCavityListOnFace.SortByCoordinateY() 'OrdinateY
            ' The direction probe now uses (XDir, 0, 0), so oNextPtInView becomes the far block
            ' end along the view's horizontal axis. oOriginInView is reused unchanged.
            dPoint(0) = XDir
            dPoint(1) = 0.0#
            dPoint(2) = 0.0#
            oTPt1 = SWMathUtil.CreatePoint((dPoint))
            oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse())

            dPoint(0) = 0.0#
            dPoint(1) = 0.0#
            dPoint(2) = 0.0#
            oTPt2 = SWMathUtil.CreatePoint((dPoint))
            oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse())
            ' Same scale argument and model-to-view round trip as in the vertical pass.
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
            oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)
            ' Signed step along view X. Example: origin X 0.30 and far X 0.18 give -0.0012, so
            ' index 99 probes at 0.1812.
            dimIncre = ((oNextPtInView.ArrayData(0)) - (oOriginInView.ArrayData(0))) / 100

            '=====================================================================================================================================
            ' select edge in manifold block along its x dir
            '=====================================================================================================================================

            ' select the edge in Block Length  direction 
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                ' The axis choice is swapped from the vertical pass: Z moves when the length runs
                ' along view X, and X moves otherwise.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(3 - 1)
                dotherEdgeData(1) = (oOrigin.ArrayData(1))
                dotherEdgeData(0) = (oOrigin.ArrayData(0))
                ' Same Z choice by origin code as in the vertical pass: codes "1", "2", "5" and
                ' "6" take entry 2, the rest entry 5.
                If ((strOrigin = "1") Or (strOrigin = "2") Or (strOrigin = "5") Or (strOrigin = "6")) Then

                    dotherEdgeData(2) = vBoundingBoxForManifold((2))

                Else

                    dotherEdgeData(2) = vBoundingBoxForManifold((5))


                End If

            Else

                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(3 - 1)
                dotherEdgeData(1) = (oOrigin.ArrayData(1))
                dotherEdgeData(2) = (oOrigin.ArrayData(2))
                ' Same X choice by origin code: codes "1", "4", "5" and "8" take entry 3, the rest
                ' entry 0.
                If ((strOrigin = "1") Or (strOrigin = "4") Or (strOrigin = "5") Or (strOrigin = "8")) Then

                    dotherEdgeData(0) = vBoundingBoxForManifold((3))

                Else

                    dotherEdgeData(0) = vBoundingBoxForManifold((0))


                End If

            End If

            ' In the horizontal pass only this point's view Y is used, as the probe line and
            ' placement Y for the length and width edges.
            oOtherEdge = SWMathUtil.CreatePoint((dotherEdgeData))
            oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            boolstat = False
            index = 4
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            ' Edge probe along view X from index 99 down to 4 at the origin's view Y, replacing
            ' the selection.
            index = 99
            Do While ((boolstat = False) And (index > 3))
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0)) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index - 1
            Loop
            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If

            ' firstTime and both collections are reset, so this pass's queued points and their
            ' "Index-" keys start again from 1.
            firstTime = True
            oPtsOnOtherSide = New Collection 'Temporary collection to as point location at other side of manifold in case we need to dimension at other 
            oCavityNameOtherSide = New Collection

            If (notFound = False) Then
                'Changed to increase precision of selection
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                ' Same grouping with the axes swapped. Consecutive cavities sharing view Y form
                ' one row, and minOrd and maxOrd track its smallest and largest view X.
                For i = 1 To oCavityListOnFace.getCount()
                    minOrd = (oCavityListOnFace.getCenterPoint(i).ArrayData(0))
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True
                    If (j <= oCavityListOnFace.getCount()) Then
                        Do While ((j <= oCavityListOnFace.getCount()) And (SameCoord = True))
                            ' Rows are matched by IsTendsToZero on the Y difference.
                            If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(1) - oCavityListOnFace.getCenterPoint(j).ArrayData(1)) Then
                                If (minOrd > (oCavityListOnFace.getCenterPoint(j).ArrayData(0))) Then
                                    minOrd = (oCavityListOnFace.getCenterPoint(j).ArrayData(0))
                                End If
                                If (maxOrd < (oCavityListOnFace.getCenterPoint(j).ArrayData(0))) Then
                                    maxOrd = (oCavityListOnFace.getCenterPoint(j).ArrayData(0))
                                End If
                                j = j + 1
                            Else
                                SameCoord = False
                            End If
                        Loop
                    End If

                    ' The row's view Y is the placement Y for this pass's dimension.
                    LocY = (oCavityListOnFace.getCenterPoint(i).ArrayData(1))
                    ' Left places the text DIMSHIFTVALUE below the origin's view X when XDir is
                    ' positive, and below the far point's otherwise. It selects the row's point at
                    ' maxOrd.
                    If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Left) Then
                        If XDir > 0 Then
                            LocX = (oOriginInView.ArrayData(0)) - DIMSHIFTVALUE
                        Else

                            LocX = (oNextPtInView.ArrayData(0)) - DIMSHIFTVALUE
                        End If
                        If (DrawingSetting.DimAllCavity = False) Then
                            If (oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                ' Selects at maxOrd on the row's Y and Z with Append True. A
                                ' failure lists the row's first cavity.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                End If
                                If (firstTime) Then
                                    ' Type code 2 is used for every ordinate in this horizontal
                                    ' pass.
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'Display for all cavities
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                            End If
                            If (firstTime) Then
                                If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Right) Then
                        ' Right offsets the text DIMSHIFTVALUE in +X past the far point when XDir is
                        ' positive, and past the origin otherwise.
                        If XDir > 0 Then
                            LocX = (oNextPtInView.ArrayData(0)) + DIMSHIFTVALUE
                        Else

                            LocX = (oOriginInView.ArrayData(0)) + DIMSHIFTVALUE

                        End If
                        If (DrawingSetting.DimAllCavity = False) Then
                            If (oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                ' Right selects the row's point at minOrd.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                End If
                                If (firstTime) Then
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else 'Display for all cavities
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                            End If
                            If (firstTime) Then
                                If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                End If
                                firstTime = False
                            End If
                        End If

                    ElseIf (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.BothSides) Then
                        ' BothSides along X: with XDir positive, a row whose minOrd is closer to the
                        ' origin than its maxOrd is to the far point is dimensioned now, at origin
                        ' X minus DIMSHIFTVALUE, from its maxOrd point. Otherwise its minOrd point
                        ' is queued.
                        If XDir > 0 Then
                            ' Example with origin X 0.10 and far X 0.30: a row from 0.12 to 0.20
                            ' compares 0.02 with 0.10 and is dimensioned now. A row from 0.25 to
                            ' 0.28 compares 0.15 with 0.02 and is queued.
                            If Math.Abs(minOrd - (oOriginInView.ArrayData(0))) < Math.Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                                LocX = (oOriginInView.ArrayData((0))) - DIMSHIFTVALUE
                                If (DrawingSetting.DimAllCavity = False) Then
                                    If (oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If (firstTime) Then
                                            If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'Display for all cavities
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If (firstTime) Then
                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            ElseIf (DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                ' The queued array keeps the row's Y and Z with minOrd as X. Its
                                ' key and its reset to Nothing follow the vertical pass.
                                ReDim Preserve oCoordOfPtForOtherSide(3 - 1)
                                oCoordOfPtForOtherSide(0) = minOrd
                                oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count.ToString))
                                oCoordOfPtForOtherSide = Nothing
                            End If

                        Else
                            ' With XDir not positive, rows nearer the far point are queued at
                            ' maxOrd, and the rest are dimensioned now, at origin X plus
                            ' DIMSHIFTVALUE, from their minOrd point.
                            If Math.Abs(minOrd - (oNextPtInView.ArrayData(0))) < Math.Abs(maxOrd - (oOriginInView.ArrayData(0))) Then
                                If (DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(3 - 1)
                                    oCoordOfPtForOtherSide(0) = maxOrd
                                    oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count.ToString))
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                ' Placement X sits DIMSHIFTVALUE past the origin in +X.
                                LocX = (oOriginInView.ArrayData((0))) + DIMSHIFTVALUE
                                If (DrawingSetting.DimAllCavity = False) Then
                                    If (oCavityListOnFace.getIsDimensionedFromThisCav(i)) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                        End If
                                        If (firstTime) Then
                                            If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                            End If
                                            firstTime = False
                                        End If
                                    End If
                                Else 'Display for all cavities
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, (oCavityListOnFace.getCenterPoint(i).ArrayData(1)), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionA, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If (firstTime) Then
                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0.0#) = 0) Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Skips the rest of the row. Example: if cavities 2 to 4 share a Y, j ends at
                    ' 5, i is set to 4, and Next resumes at 5.
                    i = j - 1

                Next

                ' The length is dimensioned in this pass only when it does not run along view X.
                ' oOtherEdge's view Y is the probe line and the placement Y.
                If (strFaceTOPutBlockLength = strCheckview) And (BlockLengthDimensioned = False) Then
                    If (firstTime = False) Then 'Only once we will be able to dimension block length & width
                        If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = False) Then
                            boolstat = False
                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                            Do While ((boolstat = False) And (index < 100))
                                ' Probes from index 4 upward along view X on the far face's Y line
                                ' and appends the edge. If all 96 probes miss,
                                ' BlockLengthDimensioned stays False.
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), (oOtherEdge.ArrayData(1)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1
                            Loop
                            If boolstat = True Then
                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                                BlockLengthDimensioned = True
                                ' Placement X follows the Left or Right rule of the row ordinates,
                                ' and placement Y is the far face's view Y.
                                If (firstTime) Then
                                    If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Left) Then
                                        If XDir > 0 Then
                                            LocX = (oOriginInView.ArrayData(0)) - DIMSHIFTVALUE
                                        Else

                                            LocX = (oNextPtInView.ArrayData(0)) - DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                        End If
                                    Else
                                        If XDir > 0 Then
                                            LocX = (oNextPtInView.ArrayData(0)) + DIMSHIFTVALUE
                                        Else

                                            LocX = (oOriginInView.ArrayData(0)) + DIMSHIFTVALUE
                                        End If

                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                        End If


                                    End If
                                    firstTime = False
                                End If

                            End If
                        End If
                    End If

                End If

                ' Width repeats the length steps using oBlockWidthPoint and BlockWidthDimensioned.
                If (strFaceTOPutBlockWidth = strCheckview) And (BlockWidthDimensioned = False) Then
                    If (firstTime = False) Then 'Only once we will be able to dimension block length & width
                        ' Taken here only when the width does not run along view X, complementing
                        ' the vertical pass.
                        If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = False) Then
                            boolstat = False
                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                            Do While ((boolstat = False) And (index < 100))
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), (oOtherEdge.ArrayData(1)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1
                            Loop
                            If boolstat = True Then
                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                                BlockWidthDimensioned = True
                                If (firstTime) Then
                                    If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Left) Then
                                        If XDir > 0 Then
                                            LocX = (oOriginInView.ArrayData(0)) - DIMSHIFTVALUE
                                        Else

                                            LocX = (oNextPtInView.ArrayData(0)) - DIMSHIFTVALUE
                                        End If

                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                        End If
                                    Else
                                        If XDir > 0 Then
                                            LocX = (oNextPtInView.ArrayData(0)) + DIMSHIFTVALUE
                                        Else

                                            LocX = (oOriginInView.ArrayData(0)) + DIMSHIFTVALUE
                                        End If
                                        If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                        End If

                                    End If
                                    firstTime = False
                                End If
                            End If

                        End If
                    End If
                End If

            End If
            ' Releases this pass's transformed list.
            oCavityListOnFace = Nothing
            DrawingDocumentObj.SetPickMode()

            ' BothSides far-side round along X: the edge is selected again, the queued points are
            ' appended, and one dimension is created beyond the far point.
            If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.BothSides) Then

                ' Reset so the queued rows get a dimension of their own.
                firstTime = True

                DrawingDocumentObj.ActivateView(oDrgView.Name)

                '=====================================================================================================================================
                ' select edge in manifold block along its x dir
                '=====================================================================================================================================

                boolstat = False
                index = 4
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                ' dimIncre still holds this pass's horizontal step, so this probe repeats the
                ' first horizontal edge search.
                index = 99
                Do While ((boolstat = False) And (index > 3))
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", (oOriginInView.ArrayData(0)) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index - 1
                Loop
                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If

                ' A missed edge skips the queued points without listing them as missing.
                If (notFound = False) Then
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    'Dimension the points collected for the other side of the manifold view
                    For i = 1 To oPtsOnOtherSide.Count
                        ' Entries and their "Index-" keys line up by 1-based position, as in the
                        ' vertical round.
                        ocoord = oPtsOnOtherSide(i)
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            AddCavityToList(missingCavityCollectionA, oCavityNameOtherSide("Index-" & i.ToString))
                        End If
                        ' Placement Y is the first queued point's Y. Placement X is DIMSHIFTVALUE
                        ' beyond the far point.
                        If (firstTime) Then
                            If XDir > 0 Then
                                ' With XDir positive the offset is in +X. The else branch offsets
                                ' DIMSHIFTVALUE in -X.
                                If (oModelDocExtension.AddOrdinateDimension(2, ((oNextPtInView.ArrayData(0))) + DIMSHIFTVALUE, ocoord(1), 0.0#) = 0) Then
                                End If
                            Else
                                If (oModelDocExtension.AddOrdinateDimension(2, ((oNextPtInView.ArrayData(0))) - DIMSHIFTVALUE, ocoord(1), 0.0#) = 0) Then
                                End If

                            End If
                            firstTime = False

                        End If
                    Next
                End If

                ' This round can add the length when the main horizontal round did not set the
                ' flag. With an empty queue, firstTime is still True and the edge triggers the
                ' dimension.
                If (strFaceTOPutBlockLength = strCheckview) And (BlockLengthDimensioned = False) Then
                    If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) = False) Then
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While ((boolstat = False) And (index < 100))
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), (oOtherEdge.ArrayData(1)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockLengthDimensioned = True
                            If (firstTime) Then
                                If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Left) Then
                                    If XDir > 0 Then
                                        LocX = (oOriginInView.ArrayData(0)) - DIMSHIFTVALUE
                                    Else

                                        LocX = (oNextPtInView.ArrayData(0)) - DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = (oNextPtInView.ArrayData(0)) + DIMSHIFTVALUE
                                    Else

                                        LocX = (oOriginInView.ArrayData(0)) + DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                    End If

                                End If
                                firstTime = False
                            End If
                        End If
                    End If

                End If

                ' Width follows the same steps with oBlockWidthPoint and BlockWidthDimensioned.
                If (strFaceTOPutBlockWidth = strCheckview) And (BlockWidthDimensioned = False) Then
                    If (IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) = False) Then
                        boolstat = False
                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                        Do While ((boolstat = False) And (index < 100))
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), (oOtherEdge.ArrayData(1)), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        Loop
                        If boolstat = True Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockWidthDimensioned = True
                            If (firstTime) Then
                                If (DrawingSetting.FaceTop_Ydim = HorizontalDimPositionEnum.Left) Then
                                    If XDir > 0 Then
                                        LocX = (oOriginInView.ArrayData(0)) - DIMSHIFTVALUE
                                    Else

                                        LocX = (oNextPtInView.ArrayData(0)) - DIMSHIFTVALUE
                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                    End If
                                Else
                                    If XDir > 0 Then
                                        LocX = (oNextPtInView.ArrayData(0)) + DIMSHIFTVALUE
                                    Else

                                        LocX = (oOriginInView.ArrayData(0)) + DIMSHIFTVALUE

                                    End If
                                    If (oModelDocExtension.AddOrdinateDimension(2, LocX, (oOtherEdge.ArrayData((1))), 0.0#) = 0) Then
                                    End If

                                End If
                                firstTime = False
                            End If
                        End If
                    End If
                End If

            End If
            oPtsOnOtherSide = Nothing 'Release memory
            ' Selection mode is restored and the selection cleared, so nothing the probes selected
            ' stays selected after the method returns.
            DrawingDocumentObj.SetPickMode()
            DrawingDocumentObj.ClearSelection2((True))

        End If



    End Sub

#End Region


End Class
