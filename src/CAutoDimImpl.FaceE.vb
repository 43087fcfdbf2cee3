Option Explicit On

Imports VESTReadCavityData965
Imports SolidWorks.Interop.sldworks

Imports VestLocalization.CLocalization
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions
Imports VESTCreateViews965
Partial Public Class CAutoDimImpl

    ''' <summary>
    ''' Adds ordinate dimensions to the view named "E" in two passes that share one datum corner.
    ''' The first pass sorts cavities by view X and picks one centre for each distinct X. The second
    ''' pass sorts them by view Y and picks one centre for each distinct Y. Each chain starts by
    ''' selecting a block edge and calls AddOrdinateDimension once; later points are only appended
    ''' to the selection. Some groups are deferred into oPtsOnOtherSide and dimensioned in a second
    ''' chain from the same edge. Failed picks go to missingCavityCollectionE.
    ''' </summary>
    Private Sub DimesionFaceE()
        ' "E" Face; "E" face has only one Horizontal/Vertical view
        Dim strViewName As String
        ' The returned name is also compared later against strFaceTOPutBlockHeight and
        ' strFaceTOPutBlockWidth, and there it is used as is, without UCaseN.
        strViewName = GetMDToolsViewName(SWAppObj, oDrgView)
        ' Both sides go through UCaseN before they are compared. For any other view the whole body
        ' is skipped and the drawing is left unchanged.
        If UCaseN(strViewName) = UCaseN("E") Then '
            ''''''''''''''''''''''''''''''''
            'Prepare for all cavity dimensions in face-E
            ''''''''''''''''''''''''''''''''
            Dim oCavityNameOtherSide As Collection
            ' oCavityNameOtherSide maps the key "Index-n" to the cavity name of the nth entry in oPtsOnOtherSide.
            ' This lets a deferred point that fails to select later still be reported by name. It
            ' is created again before the second pass.
            oCavityNameOtherSide = New Collection

            ' Activates the view so that the SelectByID2 calls below act on it at view
            ' coordinates.
            DrawingDocumentObj.ActivateView(oDrgView.Name)
            ''''''''''''''''''''''''
            '''Prepare for all cavity dimensions in Face View
            '''''''''''''''''''''''''''''
            oCavityListOnFace = New CCavityList
            ' The working list is a new copy filled from oCavityListOnFaceTemp, so the transform
            ' and sort below change only this copy. The same rebuild happens before the second
            ' pass, because this copy is released after the first.
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            ' Moves the centre points into drawing-view coordinates with oTransform. This is the
            ' same frame used by oOriginInView, oNextPtInView and every SelectByID2 position.
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            ' Sorting by view X places cavities with equal X next to each other, and the grouping
            ' scan in the loop below depends on that. Without the sort, one X value could form
            ' several groups and be picked more than once.
            oCavityListOnFace.SortByCoordinateX()
            Dim dZoomCenterX, dZoomCenterY As Double
            ''''''''''''''
            ' Bring origin point in the upper right view---- use for dimension datum
            ''''''''''''''''''''''''''''''''
            'modifide follow manifold orgin change of 9.65 version
            Select Case oLayoutVariables.ManifoldOriginRightView
                ' Chooses the block corner used as datum from the right-view origin setting, and
                ' each of the four values maps to its own corner code. A value matching no case
                ' leaves strOrigin and oOrigin as these shared fields already held them.
                Case "1"
                    strOrigin = "6"
                    ' GetOriginPtFromBlock gets the corner code and the manifold bounding box and
                    ' returns a model-space point that becomes oOrigin.
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "4"
                    strOrigin = "2"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "3"
                    strOrigin = "3"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
                Case "2"
                    strOrigin = "7"
                    oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            End Select


            ' Maps the model-space datum corner into view coordinates. Every edge probe and every
            ' placement of dimension text below is measured from this point.
            oOriginInView = oOrigin.MultiplyTransform(Me.oTransform)

            ' GetManifoldAxisInDrawingView fills XDir and YDir. Below, their signs choose between
            ' the datum and the opposite boundary, and their values become components of the probe
            ' points.
            GetManifoldAxisInDrawingView(SWAppObj, oTransform, strViewName, XDir, YDir)
            ''''''''''''''''''''
            ' Bring dimensions for
            '''''''''''''''''''''''''''
            dPoint(0) = 0
            ' dPoint is a shared buffer that is reused for each point built here and before the
            ' second pass. Here it holds (0, YDir, 0).
            dPoint(1) = YDir
            dPoint(2) = 0
            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            ' Both probe points are taken back to model space with the inverse transform, because
            ' GetNextPointInBlock works with the model-space corner and bounding box.
            oTPt1 = oTPt1.MultiplyTransform(Me.oTransform.Inverse)

            dPoint(0) = 0
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            ' The second probe point is the view origin (0, 0, 0), also taken back to model space.
            ' Together with the first it describes the view's Y axis in model terms.
            oTPt2 = oTPt2.MultiplyTransform(Me.oTransform.Inverse)

            ' The block point that comes back is mapped into the view. Below it serves as the
            ' limit opposite oOriginInView along view Y, both for the probe step and for choosing
            ' which side LocY falls on.
            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, (Me.oTransform.ArrayData(12)))
            oNextPtInView = oNextPtInView.MultiplyTransform(Me.oTransform)


            ' The probe step is one hundredth of the distance from the datum to that point along
            ' view Y. For example, datum Y 0.10 and next point Y 0.16 give a step of 0.0006. A
            ' probe at index 99 then sits 0.0594 from the datum and one at index 4 sits 0.0024
            ' from it.
            dimIncre = ((oNextPtInView.ArrayData(1)) - (oOriginInView.ArrayData(1))) / 100
            ''''''''''''''
            ''''''''''''''
            ''


            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                ' Builds a point on the block's opposite edge by keeping two coordinates of the
                ' datum corner and replacing the third with a bounding-box entry. Setting the
                ' array to Nothing and then using ReDim Preserve gives a fresh three-element array
                ' each time.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                ' Corner codes "1", "2", "5" and "6" take box entry 2 for model Z, and the other
                ' codes take entry 5. For instance, a right-view setting of "4" gives strOrigin
                ' "2" and so entry 2, while "3" gives strOrigin "3" and so entry 5.
                If (strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6") Then
                    dotherEdgeData(2) = vBoundingBoxForManifold(2)
                Else
                    dotherEdgeData(2) = vBoundingBoxForManifold(5)

                End If

            Else
                ' When the width does not run along view X, the roles swap. Model Z is kept from
                ' the corner, and model Y comes from box entry 1 for codes "1" to "4" or from
                ' entry 4 otherwise.
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                If (strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2") Then
                    dotherEdgeData(1) = vBoundingBoxForManifold(1)
                Else
                    dotherEdgeData(1) = vBoundingBoxForManifold(4)

                End If

            End If

            ' The opposite-edge point is moved into view coordinates, and the block height and
            ' width probes below start from it.
            oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
            oOtherEdge = oOtherEdge.MultiplyTransform(Me.oTransform)
            ''
            boolstat = DrawingDocumentObj.ActivateView(oDrgView.Name)
            index = 4
            boolstat = False
            ' Graphics updates are switched on just long enough to zoom to the whole view outline
            ' and redraw once, then switched off again. vOutLine(0) and (1) give one corner of the
            ' outline and (2) and (3) the opposite corner.
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            ''
            dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
            ' dZoomCenterX and dZoomCenterY hold the centre of the view outline. They stay fixed for the rest of the sub
            ' and centre every tight zoom window used before sketch points are picked.
            dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2
            ''
            index = 99
            ' Probes for an edge along view Y from the datum, starting 99 steps away and moving
            ' toward it. The first hit ends the loop. At most 96 probes are tried, ending at 4
            ' steps, so the corner itself is never probed.
            While boolstat = False And index > 3
                ' Append is False, so a hit replaces any current selection and the edge becomes
                ' the first selected entity of the chain.
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index - 1
            End While
            ' notFound records whether any probe hit an edge. When none did, this pass selects and
            ' dimensions no cavity at all.
            If boolstat Then


                notFound = False
            Else
                notFound = True
            End If
            ' firstTime stays True until the chain's single AddOrdinateDimension call has been
            ' made. Later code uses it both to make that call only once and, through Not
            ' firstTime, to tell that a chain has been started.
            firstTime = True
            ' oPtsOnOtherSide collects the first pass's deferred points, and each entry is a
            ' three-element array of view coordinates.
            oPtsOnOtherSide = New Collection
            ''
            If Not (notFound) Then
                ' Zooms to a window 0.002 wide and 0.002 high around the outline centre before the
                ' sketch points are picked.
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' Each turn of the loop handles one group of cavities that share a view X. At the
                ' end of the turn the loop variable is moved to the group's last member, so Next
                ' starts at the following group.
                For i = 1 To oCavityListOnFace.getCount
                    'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                    ' minOrd and maxOrd start at the Y of the group's first cavity and widen as
                    ' more equal-X members are found.
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True
                    If j <= oCavityListOnFace.getCount Then
                        ' The scan depends on the sort. It stops at the first cavity whose X
                        ' difference IsTendsToZero rejects, and j then points one past the group.
                        While j <= oCavityListOnFace.getCount And (SameCoord)

                            ' For example, centres (0.02, 0.05), (0.02, 0.01), (0.02, 0.03) and
                            ' (0.04, 0.02) make a first group with minOrd 0.01, maxOrd 0.05 and j
                            ' = 4. Only one point is selected for X 0.02.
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
                        End While
                    End If
                    ' LocX, the cavity X, is used as the text position only when the chain's first
                    ' dimension is created. Later cavities are only selected.
                    LocX = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    ' With the Top setting, LocY is DIMSHIFTVALUE greater than the datum Y
                    ' when YDir is negative, or than the next point's Y otherwise. Each group is
                    ' picked at its lowest Y, minOrd.
                    If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Top Then
                        If YDir < 0 Then
                            LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                        Else
                            LocY = oNextPtInView.ArrayData(1) + DIMSHIFTVALUE
                        End If
                        ' Unless DimAllCavity is set, a group is dimensioned only when
                        ' getIsDimensionedFromThisCav is true for its first cavity. The flags of
                        ' the other members are never read.
                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                ' Append is True, so the sketch point joins the datum edge and the
                                ' points already selected.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    ' A failed pick does not stop the loop. The cavity name goes
                                    ' into missingCavityCollectionE and the next group is handled.
                                    AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                End If
                                If firstTime Then
                                    ' The chain's only AddOrdinateDimension call runs right after
                                    ' the first point is picked. After it, later points are only
                                    ' selected, until SetPickMode resets picking after the loop.
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If ' ends firsttime dimensioning
                            End If
                        Else
                            ' With DimAllCavity set, every group is picked in the same way,
                            ' without the flag check.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                            End If

                            If firstTime Then

                                ' The chain is created after the first point even when that
                                ' point's own pick has just failed.
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Bottom Then
                        ' The Bottom setting mirrors Top. LocY is DIMSHIFTVALUE
                        ' below the other boundary, and each group is picked at its highest Y,
                        ' maxOrd.
                        If YDir < 0 Then
                            LocY = oNextPtInView.ArrayData(1) - DIMSHIFTVALUE
                        Else
                            LocY = oOriginInView.ArrayData(1) - DIMSHIFTVALUE
                        End If

                        If Not DrawingSetting.DimAllCavity Then
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                ' maxOrd here gives the highest-Y member of the group.
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                End If

                                If firstTime Then
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If ' ends firsttime dimensioning
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                            End If
                            If firstTime Then
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.BothSides Then
                        ' The BothSides setting splits the groups between two chains. Groups nearer
                        ' the datum are picked now, and groups nearer the opposite boundary are
                        ' deferred to a chain built after the loop. The sign of YDir decides which
                        ' extreme of a group is compared against which boundary.
                        If YDir < 0 Then
                            ' For example, with datum Y 0.10, next Y 0.00 and a group from 0.02 to
                            ' 0.04: |0.02 - 0.00| = 0.02 is less than |0.04 - 0.10| = 0.06, so the
                            ' group is deferred and stored at its maxOrd, 0.04.
                            If Math.Abs(minOrd - oNextPtInView.ArrayData(1)) < Math.Abs(maxOrd - oOriginInView.ArrayData(1)) Then
                                ' Deferred groups pass through the same DimAllCavity or flag
                                ' filter, tested once here.
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ' The array variable is set to Nothing after each Add, so
                                    ' ReDim Preserve then creates a new array. Each collection
                                    ' entry therefore keeps its own coordinates and later groups
                                    ' cannot overwrite them.
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                    oCoordOfPtForOtherSide(1) = maxOrd
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    ' The new entry's 1-based position becomes the "Index-" key
                                    ' under which oCavityNameOtherSide stores the cavity name. It matches the
                                    ' index used when the deferred chain is picked.
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ''initialize collection in which PtsOnOtherSide added ;Following three line added
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count()).ToString)
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            Else
                                ' Groups kept in this chain are picked at minOrd, and LocY is
                                ' DIMSHIFTVALUE greater than the datum Y.
                                LocY = oOriginInView.ArrayData(1) + DIMSHIFTVALUE
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        ' The first group to reach this point starts the chain, so
                                        ' in this setting the dimension text sits at the X of the
                                        ' first non-deferred group.
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                        End If
                                        If firstTime Then
                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If ' ends firsttime dimensioning
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                    End If
                                    If firstTime Then
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If


                                End If
                            End If
                        Else
                            ' For non-negative YDir the comparison is mirrored. For example, with
                            ' datum Y 0.00, next Y 0.10 and a group 0.02 to 0.03, |0.02| = 0.02 is
                            ' less than |0.03 - 0.10| = 0.07, so the group is dimensioned now. A
                            ' group 0.08 to 0.09 gives 0.08 against 0.01 and is deferred at 0.08.
                            If Math.Abs(minOrd - oOriginInView.ArrayData(1)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(1)) Then
                                ' LocY moves away from the datum by DIMSHIFTVALUE times YDir, so
                                ' both the sign and the size of YDir set the offset. YDir 1 puts
                                ' it DIMSHIFTVALUE below the datum Y.
                                LocY = oOriginInView.ArrayData(1) - (DIMSHIFTVALUE * YDir)
                                If Not DrawingSetting.DimAllCavity Then
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                        ' Groups dimensioned now in this branch are picked at
                                        ' maxOrd, the member closer to the datum side here.
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                        End If
                                        If firstTime Then
                                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If ' ends firsttime dimensioning
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                    End If
                                    If firstTime Then
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If ' ends firsttime dimensioning
                                End If
                            Else
                                ' Deferred groups in this branch keep minOrd, the end nearer the
                                ' opposite boundary.
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                    oCoordOfPtForOtherSide(1) = minOrd
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ''initialize collection in which PtsOnOtherSide added 
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count()).ToString)
                                    oCoordOfPtForOtherSide = Nothing
                                End If


                            End If
                        End If

                    End If
                    ' Jumps to the group's last member. After a three-cavity group starting at 1,
                    ' j is 4, so i becomes 3 and Next moves on to 4. For a single-cavity group, j
                    ' = i + 1 and i is unchanged.
                    i = j - 1
                Next i '  for i = 1 to oCavityListOnFace.getCount

                ''''''''''''''
                'Dimension Other Side Ordinates for views having only one view
                'modification start to deal with the case for the vertical same coordinate

                If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                    ' The block height edge is added here only when this view was chosen for it,
                    ' it has not been dimensioned yet, and a chain was started in this pass. The
                    ' edge then joins that chain.
                    If Not firstTime Then
                        'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                            ' The shared flag is set before the edge is searched. Even a failed
                            ' search therefore keeps the later height blocks in this sub from
                            ' running.
                            BlockHeightDimensioned = True

                            boolstat = False

                            ' index restarts at 4 and counts up to 99. This probe starts near the
                            ' opposite-edge point and moves away from it in steps of dimIncre
                            ' along view Y.
                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                            While boolstat = False And index < 100

                                ' Append is True, so the edge is added to the selection that
                                ' already holds the datum and the picked cavity points.
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1

                            End While

                            If boolstat Then

                                ' After a hit the tight zoom around the outline centre is
                                ' restored.
                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                                If firstTime Then
                                    If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Top Then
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

                                End If 'if firstTime
                            End If 'boolstat
                        End If
                    End If
                End If
                ' The same steps for the block width. In this first pass, height and width are
                ' handled only when IsBlockDimensionAlongXDirInThisView reports that they run
                ' along view X.
                If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                    If Not firstTime Then
                        'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                            BlockWidthDimensioned = True


                            boolstat = False

                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True

                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                            While boolstat = False And index < 100

                                ' The width probe starts from the same opposite-edge point as the
                                ' height probe, stepping along view Y.
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1

                            End While

                            If boolstat Then


                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)


                                If firstTime Then
                                    If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Top Then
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

                                End If 'if firstTime
                            End If 'boolstat
                        End If
                    End If
                End If

                'modification end
            End If '  end  notfound check no cavity is dimensioned on face
            ' The sorted copy is released, and the second pass builds a new one.
            oCavityListOnFace = Nothing
            ''set the pickmode to default so that user can manually select the entities
            DrawingDocumentObj.SetPickMode()

            ' The first pass's deferred chain exists only under the BothSides setting, the only
            ' FaceRight_Xdim value that fills oPtsOnOtherSide.
            If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.BothSides Then
                '''''
                'For face-E
                '''''
                DrawingDocumentObj.ActivateView(oDrgView.Name)
                boolstat = False
                index = 4
                ' Bring following only for the 1st time this barrier face is visited
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                ' Zooms back out to the whole outline so that the datum edge can be found again by
                ' the same probe.
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                '

                ''
                index = 99
                ' The datum edge is found again from index 99 downward. Append False drops the
                ' selection left by the first chain, so the deferred points form a separate chain.
                While boolstat = False And index > 3
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index - 1
                End While
                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If
                ' firstTime is reset so that this chain gets its own AddOrdinateDimension call.
                firstTime = True
                If Not (notFound) Then

                    'Zoom In to the Block 
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    ''
                    For i = 1 To oPtsOnOtherSide.Count
                        ''coord is the coordinates on other side's ordinte to be dimensioned    

                        ocoord = oPtsOnOtherSide(i)
                        ' Each stored point is picked at its saved view coordinates and appended
                        ' to the new datum selection.
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            ' The cavity name is looked up with the same "Index-" key used when
                            ' the point was stored.
                            AddCavityToList(missingCavityCollectionE, oCavityNameOtherSide("Index-" & i.ToString))
                        End If

                        If firstTime Then
                            ' The text X is offset by 0.0127 from the datum X.
                            LocX = oOriginInView.ArrayData(0) - 0.0127
                            ' The text Y is DIMSHIFTVALUE beyond the next point's Y, below it for
                            ' negative YDir and above it otherwise.
                            If YDir < 0 Then
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) - DIMSHIFTVALUE, 0) = 0 Then
                                End If
                            Else
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, oNextPtInView.ArrayData(1) + DIMSHIFTVALUE, 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If
                    Next



                End If

                ''''''
                'Dimension Block Height point and wisth base edges for Face-E

                If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                    ' Here the height edge does not depend on Not firstTime. If no deferred point
                    ' started a chain, firstTime is still True and the edge, appended to the
                    ' current selection, receives the AddOrdinateDimension call itself.
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        BlockHeightDimensioned = True

                        boolstat = False

                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        ' A redraw at the full outline comes before the probe, as in every edge
                        ' search of this sub.
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While boolstat = False And index < 100

                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1

                        End While

                        If boolstat Then

                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                            If firstTime Then
                                ' Under the Top setting the same LocY rule as the first
                                ' chain is used, and every other setting uses the Bottom
                                ' rule. The text X comes from the opposite-edge point.
                                If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Top Then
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
                            End If 'if firstTime
                        End If 'boolstat
                    End If
                End If
                ' The same rules apply to the block width, still requiring that it runs along view
                ' X.
                If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                        BlockWidthDimensioned = True

                        boolstat = False

                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While boolstat = False And index < 100

                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOtherEdge.ArrayData(1) + (index * dimIncre), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1

                        End While

                        If boolstat Then


                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)


                            If firstTime Then


                                If DrawingSetting.FaceRight_Xdim = VerticalDimPositionEnum.Top Then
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

                            End If 'if firstTime
                        End If        'boolstat
                    End If
                End If


                ''''''''''''''
                ''''''
            End If
            ' The deferred list of the first pass is released, and the second pass fills a new
            ' one.
            oPtsOnOtherSide = Nothing
            ''set the pickmode to default so that user can manually select the entities
            DrawingDocumentObj.SetPickMode()

            ''''''''''''''''''''
            '''Prepare for all cavity dimensions in Face View
            '''''''''''''''''''''''''''''
            oCavityListOnFace = New CCavityList
            ' The working list is rebuilt from oCavityListOnFaceTemp, because the previous copy
            ' was set to Nothing.
            oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
            TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
            ' Sorting by view Y groups cavities that share a view Y for the second pass.
            oCavityListOnFace.SortByCoordinateY()

            ' This time the probe pair describes the view's X axis, (XDir, 0, 0) and the view
            ' origin, both taken back to model space.
            dPoint(0) = XDir
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt1 = SWMathUtil.CreatePoint(dPoint)
            oTPt1 = oTPt1.MultiplyTransform(Me.oTransform.Inverse)

            dPoint(0) = 0
            dPoint(1) = 0
            dPoint(2) = 0
            oTPt2 = SWMathUtil.CreatePoint(dPoint)
            oTPt2 = oTPt2.MultiplyTransform(Me.oTransform.Inverse)

            oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, (Me.oTransform.ArrayData(12)))
            ' The returned point, mapped into the view, is the limit opposite the datum along view
            ' X. It replaces the view-Y point of the first pass.
            oNextPtInView = oNextPtInView.MultiplyTransform(Me.oTransform)

            ' For example, datum X 0.30 and next X 0.22 give a step of -0.0008, so the probes move
            ' toward smaller X.
            dimIncre = ((oNextPtInView.ArrayData(0)) - (oOriginInView.ArrayData(0))) / 100

            ' The opposite-edge point swaps roles relative to the first pass. When the width runs
            ' along view X, model Y is replaced from box entry 1 or 4; otherwise model Z is
            ' replaced from entry 2 or 5.
            If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(2) = oOrigin.ArrayData(2)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                If (strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2") Then
                    dotherEdgeData(1) = vBoundingBoxForManifold(1)
                Else
                    dotherEdgeData(1) = vBoundingBoxForManifold(4)
                End If
            Else
                dotherEdgeData = Nothing
                ReDim Preserve dotherEdgeData(2)
                dotherEdgeData(1) = oOrigin.ArrayData(1)
                dotherEdgeData(0) = oOrigin.ArrayData(0)
                If (strOrigin = "1" Or strOrigin = "2" Or strOrigin = "5" Or strOrigin = "6") Then
                    dotherEdgeData(2) = vBoundingBoxForManifold(2)
                Else
                    dotherEdgeData(2) = vBoundingBoxForManifold(5)
                End If
            End If

            oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
            ' The point is mapped into the view and is used by the second pass's height and width
            ' probes.
            oOtherEdge = oOtherEdge.MultiplyTransform(Me.oTransform)

            DrawingDocumentObj.ActivateView(oDrgView.Name)

            '''''''''''''''''''''''
            ''manifold Face View cavity list preparation starts here
            '''''''''''''''''''''''''
            boolstat = False

            index = 4
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
            ''
            While boolstat = False And index < 100
                ' This probe runs along view X from 4 steps up to 99, the reverse order of the
                ' first pass. Append is False, so the edge starts a new chain.
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            End While
            ' The tight zoom is applied whether or not an edge was hit.
            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If
            firstTime = True
            ' New collections for the second pass's deferrals mean the keys start again at
            ' "Index-1".
            oPtsOnOtherSide = New Collection
            oCavityNameOtherSide = New Collection

            If Not (notFound) Then

                ' Grouping works as in the first pass but on equal view Y, with minOrd and maxOrd
                ' tracking the smallest and largest X in the group.
                For i = 1 To oCavityListOnFace.getCount

                    'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                    minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                    maxOrd = minOrd
                    j = i + 1
                    SameCoord = True

                    If j <= oCavityListOnFace.getCount Then
                        While j <= oCavityListOnFace.getCount And (SameCoord)

                            ' The scan stops at the first cavity whose Y difference IsTendsToZero
                            ' rejects.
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
                        End While
                    End If

                    ' LocY starts as the cavity Y but is replaced by the datum Y plus 0.0127 when
                    ' the chain's dimension is created.
                    LocY = oCavityListOnFace.getCenterPoint(i).ArrayData(1)

                    ' With the Left setting, LocX is DIMSHIFTVALUE below the datum X when
                    ' XDir is positive, or below the next point's X otherwise. Each group is
                    ' picked at maxOrd.
                    If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Left Then
                        If XDir > 0 Then
                            LocX = oOriginInView.ArrayData(0) - DIMSHIFTVALUE
                        Else
                            LocX = oNextPtInView.ArrayData(0) - DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then
                            'modified start phase XIV 2.6
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                End If
                                If firstTime Then
                                    ' The text Y is fixed at 0.0127 from the datum Y, whichever
                                    ' cavity starts the chain.
                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                            End If
                            If firstTime Then

                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If

                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Right Then
                        ' With the Right setting, LocX is DIMSHIFTVALUE above the next point's
                        ' X for positive XDir, or above the datum X otherwise. Each group is
                        ' picked at minOrd.
                        If XDir > 0 Then
                            LocX = oNextPtInView.ArrayData(0) + DIMSHIFTVALUE
                        Else
                            LocX = oOriginInView.ArrayData(0) + DIMSHIFTVALUE
                        End If
                        If Not DrawingSetting.DimAllCavity Then
                            'modified start phase XIV 2.6
                            If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If boolstat = False Then
                                    AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                End If
                                '' Bring the ordinate dimension datum  from block
                                If firstTime Then

                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If

                                    firstTime = False
                                End If
                            End If
                        Else
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If boolstat = False Then
                                AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                            End If
                            ''''
                            ''Bring ordinate dimenions from block 11/11/2011
                            If firstTime Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If

                                firstTime = False
                            End If
                        End If
                    ElseIf DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.BothSides Then
                        ' The BothSides setting splits groups between a near chain and a deferred
                        ' chain, as BothSides does in the first pass, but along view X.
                        If XDir > 0 Then
                            ' For example, datum X 0.00, next X 0.20 and a group from 0.03 to 0.05
                            ' give |0.03| = 0.03 against |0.05 - 0.20| = 0.15, so the group is
                            ' picked now at maxOrd 0.05. A group 0.16 to 0.18 gives 0.16 against
                            ' 0.02 and is deferred at minOrd 0.16.
                            If Math.Abs(minOrd - oOriginInView.ArrayData(0)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                                ''''''''' Again modified start phase xi dates 20/10/2008
                                LocX = oOriginInView.ArrayData(0) - (DIMSHIFTVALUE * XDir)

                                ' LocX, set just above, moves away from the datum X by
                                ' DIMSHIFTVALUE times XDir.
                                If Not DrawingSetting.DimAllCavity Then

                                    'modified start phase xii 20dec2008
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                        End If
                                        If firstTime Then
                                            LocY = oOriginInView.ArrayData(1) + 0.0127
                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If ' ends firsttime dimensioning
                                        'modified end.
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                    End If
                                    If firstTime Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If ' ends firsttime dimensioning

                                End If
                            Else
                                ' Deferred groups here store minOrd, using the same fresh-array
                                ' pattern and "Index-" key as before.
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = minOrd
                                    oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ''initialize collection in which PtsOnOtherSide added 
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count()).ToString)
                                    oCoordOfPtForOtherSide = Nothing
                                End If
                            End If
                        Else
                            ' When XDir is not positive, the comparison is reversed. Deferred
                            ' groups keep maxOrd, and groups picked now use minOrd.
                            If Math.Abs(minOrd - oNextPtInView.ArrayData(0)) < Math.Abs(maxOrd - oOriginInView.ArrayData(0)) Then
                                If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    ReDim Preserve oCoordOfPtForOtherSide(2)
                                    oCoordOfPtForOtherSide(0) = maxOrd
                                    oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                    oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                    oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                    ''initialize collection in which PtsOnOtherSide added ;Following three line added
                                    oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & (oPtsOnOtherSide.Count()).ToString)
                                    oCoordOfPtForOtherSide = Nothing

                                End If
                            Else
                                ''''''''' Again modified start phase xi dates 20/10/2008
                                LocX = oOriginInView.ArrayData(0) - (DIMSHIFTVALUE * XDir)


                                'modified start phase XIV 2.6

                                If Not DrawingSetting.DimAllCavity Then

                                    'modified start phase xii 20dec2008
                                    If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                        ' A near group in this branch is picked at minOrd, its
                                        ' member closest to the datum side.
                                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                        If boolstat = False Then
                                            AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                        End If
                                        If firstTime Then
                                            LocY = oOriginInView.ArrayData(1) + 0.0127
                                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                            End If
                                            firstTime = False
                                        End If ' ends firsttime dimensioning
                                        'modified end.
                                    End If
                                Else
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If boolstat = False Then
                                        AddCavityToList(missingCavityCollectionE, oCavityListOnFace.getCavityName(i))

                                    End If
                                    If firstTime Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If ' ends firsttime dimensioning
                                End If

                            End If
                        End If
                    End If
                    '

                    i = j - 1
                Next i

                '' Dimension the E side Right most point from cavity top left point
                'Other Side Ordinates
                'modification start to deal with the case for the vertical same coordinate
                ' Horizontal same coordinate condition modified for consisitancy 06/10/2008
                If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                    ' In the second pass the height edge is handled only when
                    ' IsBlockDimensionAlongXDirInThisView reports false. Because this is the
                    ' complement of the first pass's condition, at most one pass can take each
                    ' edge.
                    If Not firstTime Then
                        'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                        If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                            BlockHeightDimensioned = True

                            boolstat = False

                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                            While boolstat = False And index < 100

                                ' This probe steps along view X from the opposite-edge point,
                                ' starting 4 steps away.
                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1

                            End While

                            If boolstat Then

                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                                If firstTime Then

                                    ' With the Left setting, LocX follows that chain's
                                    ' rule. Every other setting uses the Right rule. The text Y
                                    ' comes from the opposite-edge point.
                                    If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Left Then ''''06/10/2008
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

                                End If 'if firstTime
                            End If        'boolstat
                        End If
                    End If
                End If
                ' The same steps apply to the block width when it does not run along view X.
                If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                    If Not firstTime Then
                        'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                        If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                            BlockWidthDimensioned = True

                            boolstat = False

                            index = 4
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                            DrawingDocumentObj.GraphicsRedraw2()
                            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                            While boolstat = False And index < 100

                                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                                index = index + 1

                            End While

                            If boolstat Then


                                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)


                                If firstTime Then


                                    If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Left Then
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

                                End If 'if firstTime
                            End If        'boolstat
                        End If
                    End If
                End If
            End If

            ' The second-pass copy of the cavity list is released.
            oCavityListOnFace = Nothing

            ''set the pickmode to default so that user can manually select the entities
            DrawingDocumentObj.SetPickMode()

            ' The second pass's deferred chain exists only under the BothSides setting, the only
            ' FaceRight_Ydim value that fills oPtsOnOtherSide in this pass.
            If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.BothSides Then
                '''''
                'For face-E
                '''''
                DrawingDocumentObj.ActivateView(oDrgView.Name)
                boolstat = False
                index = 4
                ' firstTime is reset before the probe so that this chain makes its own
                ' AddOrdinateDimension call.
                firstTime = True
                ' Bring following only for the 1st time this barrier face is visited
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                DrawingDocumentObj.GraphicsRedraw2()
                DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                '

                ''
                While boolstat = False And index < 100
                    ' The datum edge is found again with the same upward probe along view X.
                    ' Append False drops the earlier chain's selection.
                    boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                    index = index + 1
                End While
                If boolstat Then
                    notFound = False
                Else
                    notFound = True
                End If
                If Not (notFound) Then

                    'Zoom In to the Block 
                    DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                    ''
                    For i = 1 To oPtsOnOtherSide.Count
                        ''coord is the coordinates on other side's ordinte to be dimensioned    

                        ocoord = oPtsOnOtherSide(i)
                        ' Each deferred point is appended at its stored coordinates.
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)
                        If boolstat = False Then
                            ' A failed pick is reported under the cavity name stored with the same
                            ' key.
                            AddCavityToList(missingCavityCollectionE, oCavityNameOtherSide("Index-" & i.ToString))
                        End If

                        If firstTime Then
                            ''''''' Again modified start phase xi dates 20/10/2008
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            ' The text X is DIMSHIFTVALUE past the next point's X, on the higher
                            ' side for positive XDir and the lower side otherwise. The text Y is
                            ' the datum Y plus 0.0127.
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

                '' Dimension the right most point in face view from other side ordinate remaining cavity points
                'Other Side Ordinates
                '' Horizontal same coordinate condition modified for consisitancy 06/10/2008
                If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                    'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        ' As in the first deferred section, this height block does not require an
                        ' existing chain. With no deferred points, firstTime is still True and the
                        ' edge receives the dimension call.
                        BlockHeightDimensioned = True

                        boolstat = False

                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While boolstat = False And index < 100

                            ' The probe again steps along view X from the opposite-edge point.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1

                        End While

                        If boolstat Then

                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                            If firstTime Then

                                If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Left Then ''''06/10/2008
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

                            End If 'if firstTime
                        End If        'boolstat
                    End If
                End If
                ' The same steps apply to the block width in the BothSides deferred section.
                If strFaceTOPutBlockWidth = strViewName And Not BlockWidthDimensioned Then
                    'for each cavity point on drawing of this face Xcordinate get the corrosponding bounding values
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockWidthPoint, oBlockOriginPoint) Then
                        BlockWidthDimensioned = True

                        boolstat = False

                        index = 4
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While boolstat = False And index < 100

                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOtherEdge.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1

                        End While

                        If boolstat Then


                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)


                            If firstTime Then


                                If DrawingSetting.FaceRight_Ydim = HorizontalDimPositionEnum.Left Then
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

                            End If 'if firstTime
                        End If        'boolstat
                    End If
                End If
            End If
            ' The second pass's deferred list is released.
            oPtsOnOtherSide = Nothing
            ''set the pickmode to default so that user can manually select the entities
            DrawingDocumentObj.SetPickMode()
            ' Clears everything still selected from the last chain, so no selection remains when
            ' the sub returns.
            DrawingDocumentObj.ClearSelection2(True)
        End If
    End Sub

End Class
