Imports VESTDrawingGenerator965.CommonEnumsAndFunctions.MClearDimensions
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions.MViewLayoutCheck
Imports VESTDrawingGenerator965.MSketchFunctions
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions.MMachiningAtts
Imports VESTDrawingGenerator965.MFileOperations
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions.MFileOperations
Imports VESTDrawingGenerator965.CommonEnumsAndFunctions.MFileOperations.Variables
Imports VESTDrawingGenerator965.CLayoutVariables
Imports VESTDrawingGenerator965.CLFrontView
Imports VESTDrawingGenerator965.CLTopView
Imports VESTDrawingGenerator965.CLSideView
Imports VESTDrawingGenerator965.CGASideSealView
Imports VESTDrawingGenerator965.COtherView

Partial Public Class CAutoDimImpl
#Region "Dimension Face B"

    ''' <summary>
    ''' Places two chains of ordinate dimensions on drawing view "B" of the manifold block,
    ''' working from class fields set before the call. The first chain groups cavity centres
    ''' that share a view X and measures them along view Y from the block edge through a chosen
    ''' corner; the second groups centres that share a view Y and measures them along view X.
    ''' Each pass copies the cavity list into view coordinates and sorts it, probes for the base
    ''' edge, then selects one sketch point per group. With the BothSides setting, groups
    ''' nearer the far side are deferred to a second chain on the same base edge.
    ''' </summary>
    Private Sub DimesionFaceB()
        Dim strViewName As String
        Dim oCavityNameOtherSide As Collection
        Dim dZoomCenterX As Double
        Dim dZoomCenterY As Double

        ' Both names pass through UCaseN before they are compared, so only view "B" is
        ' processed; any other view returns before anything is selected or added.
        strViewName = MAutoDim.GetMDToolsViewName(SWAppObj, oDrgView)
        If UCaseN(strViewName) <> UCaseN("B") Then
            Return
        End If

        ' Maps each deferred point's position in oPtsOnOtherSide, keyed "Index-n", to its
        ' cavity name, so a failed selection in the deferred chain can still be reported by
        ' name.
        oCavityNameOtherSide = New Collection

        DrawingDocumentObj.ActivateView(oDrgView.Name)
        ' Each pass starts from a new list filled from oCavityListOnFaceTemp and moved into
        ' view coordinates, because each pass sorts the list along its own axis.
        oCavityListOnFace = New CCavityList
        oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)
        TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
        ' Sorting by view X puts cavities that share an X value next to each other, which the
        ' grouping loop below depends on: it only compares consecutive entries.
        oCavityListOnFace.SortByCoordinateX()


        'GET THE ORIGIN FOR DIMENSIONS  

        Select Case oLayoutVariables.ManifoldOriginFrontView

            ' The layout's front-view origin setting is mapped to a corner code for
            ' GetOriginPtFromBlock: "1" gives "5", "4" gives "1", "3" gives "2" and "2" gives
            ' "6". Any other value matches no case and leaves strOrigin and oOrigin as they
            ' were before this call.
            Case "1"
                strOrigin = "5"
                oOrigin = MAutoDim.GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

            Case "4"
                strOrigin = "1"
                oOrigin = MAutoDim.GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

            Case "3"
                strOrigin = "2"
                oOrigin = MAutoDim.GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

            Case "2"
                strOrigin = "6"
                oOrigin = MAutoDim.GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)

        End Select
        ' oOrigin stays in model coordinates for GetNextPointInBlock and the opposite-edge
        ' point; oOriginInView is the same corner in view coordinates, used for every probe
        ' and text placement below.
        oOriginInView = oOrigin.MultiplyTransform(oTransform)
        ' Below, only the signs of YDir (this pass) and XDir (second pass) are tested, to
        ' choose between the origin line and the far-point line when placing dimension text;
        ' YDir also builds the direction point next.
        GetManifoldAxisInDrawingView(SWAppObj, oTransform, strViewName, XDir, YDir)

        ' The point (0, YDir, 0) in view space is taken back to model space; paired with
        ' oTPt2, the model image of the view origin, it gives GetNextPointInBlock the view's Y
        ' direction in model coordinates.
        dPoint(0) = 0.0#
        dPoint(1) = YDir
        dPoint(2) = 0.0#
        oTPt1 = SWMathUtil.CreatePoint(dPoint)
        oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)

        dPoint(0) = 0.0#
        dPoint(1) = 0.0#
        dPoint(2) = 0.0#
        oTPt2 = SWMathUtil.CreatePoint(dPoint)
        oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)

        '==Call function to get vector pointing towards manifold
        oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
        ' Element 12 of a SOLIDWORKS MathTransform's ArrayData is its scale factor. The
        ' returned point, mapped into the view, is the far limit opposite the origin along
        ' view Y: it bounds the probe range and is the other candidate line for dimension
        ' text.
        oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)

        '==Create other point for making edge of block for selecting   
        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
            'apr9'16
            ReDim Preserve dotherEdgeData(2)
            ' When the block dimension runs along model X here, the opposite-edge point keeps
            ' the origin's model Y and Z and takes its X from bounding-box element 3 for
            ' corner codes 1, 4, 5 and 8, element 0 for any other code.
            dotherEdgeData(1) = oOrigin.ArrayData(1)
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "5" Or strOrigin = "8" Then
                dotherEdgeData(0) = vBoundingBoxForManifold(3)
            Else
                dotherEdgeData(0) = vBoundingBoxForManifold(0)
            End If
        Else
            ' Otherwise it keeps the origin's model X and Z and takes Y from element 1 for
            ' corner codes 1, 4, 3 and 2, element 4 otherwise. ReDim Preserve only guarantees
            ' three slots; all three are written in both branches.
            ReDim Preserve dotherEdgeData(2)
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2" Then
                dotherEdgeData(1) = vBoundingBoxForManifold(1)
            Else
                dotherEdgeData(1) = vBoundingBoxForManifold(4)
            End If
        End If

        ' Once mapped into the view, only this point's view X is used in this pass, as the
        ' line along which the opposite block edge is probed.
        oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
        oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)

        ' Signed hundredth of the view-Y distance from origin to far point. Example: origin at
        ' y 0.10 and far point at 0.20 give 0.001, so probes with index 4 to 99 run from 0.104
        ' to 0.199 and never reach the far side.
        dimIncre = (oNextPtInView.ArrayData(1) - oOriginInView.ArrayData(1)) / 100

        ''''---------------- Dimension from bloack -------------

        DrawingDocumentObj.ActivateView(oDrgView.Name)

        ' Starting at index 4 keeps the first probe 4% of the span away from the origin corner
        ' rather than on it; the loop ends after index 99, so at most 96 probes are made.
        boolstat = False
        index = 4

        ' The probes select by model position, so the whole view outline is brought into sight
        ' and redrawn first, with vOutLine(0), vOutLine(1) and vOutLine(2), vOutLine(3) as the
        ' two corners; graphics updates are switched off again straight after.
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
        DrawingDocumentObj.GraphicsRedraw2()
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

        ' (dZoomCenterX, dZoomCenterY) is the centre of the view outline; later a window only 0.002 wide around it
        ' is zoomed to before the cavity points are selected.
        dZoomCenterX = (vOutLine(0) + vOutLine(2)) / 2
        dZoomCenterY = (vOutLine(1) + vOutLine(3)) / 2

        ' Walks a line through the origin parallel to view Y, one dimIncre step at a time,
        ' until an edge is hit. Append is False, so the edge found replaces any earlier
        ' selection and is the first item selected, the zero reference for the ordinate.
        While Not (boolstat) And (index < 100)
            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
            index = index + 1
        End While

        ' If no edge turns up in 96 probes, notFound skips the whole first-axis chain,
        ' including the block length and height attempts nested inside it.
        If boolstat Then
            notFound = False
        Else
            notFound = True
        End If

        '=====initializing Collection
        firstTime = True
        ' Deferred points are stored as three-element arrays in view coordinates; firstTime
        ' stays True until the chain's first AddOrdinateDimension call.
        oPtsOnOtherSide = New Collection
        If Not notFound Then
            'centerhere
            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
            For i = 1 To oCavityListOnFace.getCount
                ' Each group starts at cavity i; minOrd and maxOrd will hold the lowest and
                ' highest view Y among the cavities sharing its X.
                minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                maxOrd = minOrd
                'centerhere

                j = i + 1
                SameCoord = True
                If j <= oCavityListOnFace.getCount Then

                    ' Extends the group over following cavities whose X differs from cavity
                    ' i's by an amount IsTendsToZero accepts, stopping at the first that does
                    ' not. Example: X values 0.01, 0.01, 0.03 with Y 0.02, 0.05, 0.04 give,
                    ' for i = 1, minOrd 0.02, maxOrd 0.05 and j = 3.
                    While j <= oCavityListOnFace.getCount And SameCoord
                        If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(0) - _
                                                  oCavityListOnFace.getCenterPoint(j).ArrayData(0)) Then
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

                ' Top: the text line is DIMSHIFTVALUE past the origin line when YDir is
                ' negative, otherwise past the far-point line, and each group is picked at its
                ' lowest Y, minOrd.
                If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Top Then
                    If YDir < 0 Then
                        LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                    Else
                        LocY = oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                    End If
                    ' Unless DimAllCavity is set, a group is dimensioned only if its first
                    ' cavity, i, is flagged by getIsDimensionedFromThisCav; the flags of the
                    ' other cavities in the group are not read.
                    If Not DrawingSetting.DimAllCavity Then

                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                            ' One sketch point per group is appended to the edge selection, at
                            ' the group's X and minOrd with cavity i's Z, so cavities stacked
                            ' at one X share a single ordinate.
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If Not boolstat Then
                                ' A point that cannot be selected is recorded under the name
                                ' of cavity i, even when minOrd came from another cavity of
                                ' the group.
                                AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime Then
                                ' Only the first selected point triggers AddOrdinateDimension,
                                ' with type 3 and text 0.0127 less than the origin's view X;
                                ' later groups of the pass are only selected, and SetPickMode
                                ' is called after the loop.
                                LocX = oOriginInView.ArrayData(0) - 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    Else
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                        End If
                        If firstTime Then
                            LocX = oOriginInView.ArrayData(0) - 0.0127
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If

                ElseIf DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Bottom Then
                    ' Bottom mirrors Top: the text line sits DIMSHIFTVALUE short of the
                    ' far-point line when YDir is negative, else short of the origin line, and
                    ' each group is picked at its highest Y, maxOrd.
                    If YDir < 0 Then
                        LocY = oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                    Else
                        LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                    End If
                    If Not DrawingSetting.DimAllCavity Then

                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime Then
                                LocX = oOriginInView.ArrayData(0) - 0.0127
                                If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False
                            End If
                        End If
                    Else
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                        End If
                        If firstTime Then
                            LocX = oOriginInView.ArrayData(0) - 0.0127
                            If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False
                        End If
                    End If

                ElseIf DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.BothSides Then
                    ' BothSides splits the groups between two chains by nearness to each block
                    ' side. With YDir negative, a group whose minOrd is closer to the
                    ' far-point line than its maxOrd is to the origin line is deferred; the
                    ' rest are dimensioned now from the origin side.
                    If YDir < 0 Then
                        If Math.Abs(minOrd - oNextPtInView.ArrayData(1)) < Math.Abs(maxOrd - oOriginInView.ArrayData(1)) Then
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                ' The deferred point is the group's maxOrd end, at the group's
                                ' X and cavity i's Z, and it is stored under the same
                                ' DimAllCavity-or-flag rule used for groups dimensioned at
                                ' once.
                                ReDim Preserve oCoordOfPtForOtherSide(2)

                                oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                oCoordOfPtForOtherSide(1) = maxOrd
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                ' The key is the point's 1-based position in oPtsOnOtherSide,
                                ' so the deferred loop finds the cavity name with the same
                                ' index i; the count only grows, so keys never repeat within a
                                ' pass.
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)
                                ' The Collection holds a reference to the array just added;
                                ' erasing the variable makes the next ReDim Preserve allocate
                                ' a new array instead of overwriting a stored point.
                                Erase oCoordOfPtForOtherSide
                            End If
                        Else

                            ' Groups kept in this chain get their text DIMSHIFTVALUE past the
                            ' origin line and are picked at minOrd.
                            LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then

                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime Then
                                        LocX = oOriginInView.ArrayData(0) - 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime Then
                                    LocX = oOriginInView.ArrayData(0) - 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        End If
                    Else
                        If Math.Abs(minOrd - oOriginInView.ArrayData(1)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(1)) Then
                            LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then

                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime Then
                                        LocX = oOriginInView.ArrayData(0) - 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else
                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", oCavityListOnFace.getCenterPoint(i).ArrayData(0), maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime Then
                                    LocX = oOriginInView.ArrayData(0) - 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(3, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                ReDim Preserve oCoordOfPtForOtherSide(2)

                                oCoordOfPtForOtherSide(0) = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                                oCoordOfPtForOtherSide(1) = minOrd
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)

                                Erase oCoordOfPtForOtherSide
                            End If
                        End If
                    End If
                End If
                ' Skips the rest of the group: Next adds one, so the loop resumes at j, the
                ' first cavity with a different X. The loop's upper bound was fixed when the
                ' loop started.
                i = j - 1
            Next

            ' The block length is tried only in the view named by strFaceTOPutBlockLength,
            ' only while BlockLengthDimensioned is False, only after this chain has a
            ' dimension (Not firstTime), and only when IsBlockDimensionAlongXDirInThisView is
            ' True.
            If strFaceTOPutBlockLength = strViewName And Not BlockLengthDimensioned Then
                If Not firstTime Then
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            ' Probes a line through the opposite-edge point's view X, stepping
                            ' view Y as for the base edge; Append is True, so the edge found
                            ' joins the open selection rather than replacing it.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            ' Setting BlockLengthDimensioned once an edge is picked stops any
                            ' later attempt from probing for the length again.
                            BlockLengthDimensioned = True
                            If firstTime Then
                                If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    End If
                                End If


                                firstTime = False
                            End If

                        End If
                    End If
                End If
            End If

            ' Same as the length case but tested with oBlockHeightPoint; it probes the same
            ' opposite-edge line, since oOtherEdge was built from the length point.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                If Not firstTime Then
                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockHeightDimensioned = True
                            If firstTime Then
                                If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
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


        End If

        ' The sorted list is dropped here; the second axis rebuilds it from
        ' oCavityListOnFaceTemp with a different sort.
        oCavityListOnFace = Nothing

        ' Pick mode is restored once the first chain's selections are done, before any
        ' deferred chain begins.
        DrawingDocumentObj.SetPickMode
        ' The deferred chain runs only for BothSides; it finds the same base edge with a fresh
        ' probe, Append False, so its selection starts from the edge alone.
        If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.BothSides Then

            DrawingDocumentObj.ActivateView(oDrgView.Name)

            boolstat = False
            index = 4

            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

            While Not (boolstat) And (index < 100)
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            End While

            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If

            If Not notFound Then
                'centerhere
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                ' A new chain: the first deferred point selected triggers its
                ' AddOrdinateDimension.
                firstTime = True
                For i = 1 To oPtsOnOtherSide.Count
                    ocoord = oPtsOnOtherSide.Item(i)

                    ' Each stored point is appended after the base edge in the order it was
                    ' deferred; an empty oPtsOnOtherSide gives no dimension in this loop.
                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)

                    If Not boolstat Then
                        ' The cavity name is read from oCavityNameOtherSide under the same "Index-i"
                        ' key it was stored with.
                        AddCavityToList(missingCavityCollectionB, oCavityNameOtherSide("Index-" & i.ToString))
                    End If
                    If firstTime Then

                        ' The deferred chain's text line is DIMSHIFTVALUE from the far-point
                        ' line, minus when YDir is negative and plus otherwise, with X 0.0127
                        ' less than the origin's view X.
                        If YDir < 0 Then
                            If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - 0.0127, oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE, 0) = 0 Then
                            End If
                        Else
                            If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - 0.0127, oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE, 0) = 0 Then
                            End If
                        End If


                        firstTime = False

                    End If
                Next

                ' Unlike the first chain, no Not firstTime test guards the block edges here:
                ' when nothing was deferred, firstTime is still True and a found edge makes
                ' this block call AddOrdinateDimension itself with type 3.
                If strFaceTOPutBlockLength = strViewName And Not BlockLengthDimensioned Then

                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockLengthDimensioned = True
                            If firstTime Then
                                If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                                    End If
                                End If


                                firstTime = False
                            End If

                        End If
                    End If


                End If

                ' The height block follows the same rules; if the length block already made
                ' the call, firstTime is False and the height edge is only appended.
                If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then


                    If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOtherEdge.ArrayData(0), oOriginInView.ArrayData(1) + (index * dimIncre), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockHeightDimensioned = True
                            If firstTime Then
                                If DrawingSetting.FaceFront_Xdim = VerticalDimPositionEnum.Top Then
                                    If YDir < 0 Then
                                        LocY = oOriginInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oNextPtInView.ArrayData(1) + MAutoDim.DIMSHIFTVALUE
                                    End If
                                    If oModelDocExtension.AddOrdinateDimension(3, oOtherEdge.ArrayData(0), LocY, 0) = 0 Then
                                    End If
                                Else
                                    If YDir < 0 Then
                                        LocY = oNextPtInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocY = oOriginInView.ArrayData(1) - MAutoDim.DIMSHIFTVALUE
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
        End If

        ' The deferred points are dropped, and the selection is cleared before the second axis
        ' starts.
        oPtsOnOtherSide = Nothing

        DrawingDocumentObj.ClearSelection2(True)
        DrawingDocumentObj.SetPickMode

        ' The second axis works on a new copy sorted by view Y, so cavities sharing a Y sit
        ' next to each other for grouping.
        oCavityListOnFace = New CCavityList
        oCavityListOnFaceTemp.CopyCavityData(oCavityListOnFace)

        TransformCavityPointsToDrawing(oCavityListOnFace, oTransform)
        oCavityListOnFace.SortByCoordinateY()


        'GET THE ORIGIN FOR DIMENSIONS  
        dPoint(0) = XDir
        dPoint(1) = 0.0#
        dPoint(2) = 0.0#
        ' Here the direction point is (XDir, 0, 0), so GetNextPointInBlock works along the
        ' view's X axis from the same origin corner.
        oTPt1 = SWMathUtil.CreatePoint(dPoint)
        oTPt1 = oTPt1.MultiplyTransform(oTransform.Inverse)

        dPoint(0) = 0.0#
        dPoint(1) = 0.0#
        dPoint(2) = 0.0#
        oTPt2 = SWMathUtil.CreatePoint(dPoint)
        oTPt2 = oTPt2.MultiplyTransform(oTransform.Inverse)

        'Call function to get vector pointing towards manifold
        oNextPtInView = GetNextPointInBlock(oTPt1, oTPt2, oOrigin, vBoundingBoxForManifold, oTransform.ArrayData(12))
        ' The far point now bounds the probes and text lines along view X.
        oNextPtInView = oNextPtInView.MultiplyTransform(oTransform)

        '==Create other point for making edge of block for selecting   
        If IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
            'apr9'16
            ReDim Preserve dotherEdgeData(2)
            ' The opposite-edge rule is swapped relative to the first axis: when the block
            ' dimension runs along model X, this point keeps X and Z and takes Y from element
            ' 1 or 4; otherwise it keeps Y and Z and takes X from element 3 or 0, by the same
            ' corner-code sets.
            dotherEdgeData(0) = oOrigin.ArrayData(0)
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "3" Or strOrigin = "2" Then
                dotherEdgeData(1) = vBoundingBoxForManifold(1)
            Else
                dotherEdgeData(1) = vBoundingBoxForManifold(4)
            End If
        Else
            ReDim Preserve dotherEdgeData(2)
            dotherEdgeData(1) = oOrigin.ArrayData(1)
            dotherEdgeData(2) = oOrigin.ArrayData(2)
            If strOrigin = "1" Or strOrigin = "4" Or strOrigin = "5" Or strOrigin = "8" Then
                dotherEdgeData(0) = vBoundingBoxForManifold(3)
            Else
                dotherEdgeData(0) = vBoundingBoxForManifold(0)
            End If
        End If

        ' In this pass only the point's view Y is used, as the line along which the block edge
        ' is probed.
        oOtherEdge = SWMathUtil.CreatePoint(dotherEdgeData)
        oOtherEdge = oOtherEdge.MultiplyTransform(oTransform)


        ' Example: origin x 0.30 and far point x 0.10 give -0.002, so the probes step toward
        ' decreasing X.
        dimIncre = (oNextPtInView.ArrayData(0) - oOriginInView.ArrayData(0)) / 100


        ''''---------------- Dimension from bloack -------------

        DrawingDocumentObj.ActivateView(oDrgView.Name)

        boolstat = False
        index = 4

        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
        DrawingDocumentObj.GraphicsRedraw2()
        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False


        ' The base edge is searched along a line through the origin parallel to view X,
        ' replacing any selection.
        While Not (boolstat) And (index < 100)
            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
            index = index + 1
        End While

        If boolstat Then
            notFound = False
        Else
            notFound = True
        End If

        firstTime = True
        oPtsOnOtherSide = New Collection
        ' The name map restarts along with the deferred list, so "Index-1" again names the
        ' first deferred point of this axis.
        oCavityNameOtherSide = Nothing
        oCavityNameOtherSide = New Collection

        If Not notFound Then
            'centerhere
            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
            For i = 1 To oCavityListOnFace.getCount
                ' Groups cavities sharing a view Y, tracking their lowest and highest view X
                ' in minOrd and maxOrd.
                minOrd = oCavityListOnFace.getCenterPoint(i).ArrayData(0)
                maxOrd = minOrd
                'centerhere

                j = i + 1
                SameCoord = True
                If j <= oCavityListOnFace.getCount Then

                    While j <= oCavityListOnFace.getCount And SameCoord
                        If oUtility.IsTendsToZero(oCavityListOnFace.getCenterPoint(i).ArrayData(1) - _
                                                  oCavityListOnFace.getCenterPoint(j).ArrayData(1)) Then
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
                LocY = oCavityListOnFace.getCenterPoint(i).ArrayData(1)


                ' Left: the text line is DIMSHIFTVALUE less than the origin's view X when
                ' XDir is positive, else less than the far point's, and each group is picked
                ' at its highest X, maxOrd.
                If DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.Left Then
                    If XDir > 0 Then
                        LocX = oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE

                    Else
                        LocX = oNextPtInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                    End If

                    If Not DrawingSetting.DimAllCavity Then

                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime Then
                                ' The first point triggers AddOrdinateDimension with type 2,
                                ' text 0.0127 above the origin's view Y, overwriting the
                                ' cavity Y assigned to LocY earlier.
                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False

                            End If
                        End If
                    Else

                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                        End If
                        If firstTime Then
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False

                        End If

                    End If


                ElseIf DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.Right Then
                    ' Right mirrors Left: the text line is DIMSHIFTVALUE past the far point
                    ' when XDir is positive, else past the origin, and groups are picked at
                    ' minOrd.
                    If XDir > 0 Then
                        LocX = oNextPtInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE

                    Else
                        LocX = oOriginInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                    End If

                    If Not DrawingSetting.DimAllCavity Then

                        If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then
                            boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                            If Not boolstat Then
                                AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                            End If
                            If firstTime Then
                                LocY = oOriginInView.ArrayData(1) + 0.0127
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                End If
                                firstTime = False

                            End If
                        End If
                    Else
                        boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                        If Not boolstat Then
                            AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                        End If
                        If firstTime Then
                            LocY = oOriginInView.ArrayData(1) + 0.0127
                            If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                            End If
                            firstTime = False

                        End If

                    End If
                ElseIf DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.BothSides Then
                    ' BothSides splits groups as it does on the other axis. With XDir
                    ' positive, a group whose minOrd lies closer to the origin than its maxOrd
                    ' lies to the far point is dimensioned now at maxOrd; otherwise its minOrd
                    ' end is deferred.
                    If XDir > 0 Then
                        If Math.Abs(minOrd - oOriginInView.ArrayData(0)) < Math.Abs(maxOrd - oNextPtInView.ArrayData(0)) Then
                            LocX = oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then

                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else

                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", maxOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime Then
                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If
                        Else
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = minOrd
                                oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)

                                Erase oCoordOfPtForOtherSide
                            End If
                        End If
                    Else
                        ' With XDir zero or negative the roles swap. Example: origin x 0.30,
                        ' far x 0.10, group 0.12 to 0.15: 0.02 < 0.15, so the group is
                        ' deferred at maxOrd; otherwise it is dimensioned now at minOrd, text
                        ' DIMSHIFTVALUE past the origin.
                        If Math.Abs(minOrd - oNextPtInView.ArrayData(0)) < Math.Abs(maxOrd - oOriginInView.ArrayData(0)) Then
                            If DrawingSetting.DimAllCavity Or oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                ReDim Preserve oCoordOfPtForOtherSide(2)
                                oCoordOfPtForOtherSide(0) = maxOrd
                                oCoordOfPtForOtherSide(1) = oCavityListOnFace.getCenterPoint(i).ArrayData(1)
                                oCoordOfPtForOtherSide(2) = oCavityListOnFace.getCenterPoint(i).ArrayData(2)
                                oPtsOnOtherSide.Add(oCoordOfPtForOtherSide)
                                oCavityNameOtherSide.Add(oCavityListOnFace.getCavityName(i), "Index-" & oPtsOnOtherSide.Count.ToString)

                                Erase oCoordOfPtForOtherSide
                            End If
                        Else

                            LocX = oOriginInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                            If Not DrawingSetting.DimAllCavity Then

                                If oCavityListOnFace.getIsDimensionedFromThisCav(i) Then

                                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                    If Not boolstat Then
                                        AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                    End If
                                    If firstTime Then
                                        LocY = oOriginInView.ArrayData(1) + 0.0127
                                        If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                        End If
                                        firstTime = False
                                    End If
                                End If
                            Else

                                boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", minOrd, oCavityListOnFace.getCenterPoint(i).ArrayData(1), oCavityListOnFace.getCenterPoint(i).ArrayData(2), True, 0, Nothing, 0)
                                If Not boolstat Then
                                    AddCavityToList(missingCavityCollectionB, oCavityListOnFace.getCavityName(i))
                                End If
                                If firstTime Then
                                    LocY = oOriginInView.ArrayData(1) + 0.0127
                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, LocY, 0) = 0 Then
                                    End If
                                    firstTime = False
                                End If
                            End If

                        End If
                    End If
                End If


                ' As on the first axis, the loop resumes at the first cavity with a different
                ' Y.
                i = j - 1
            Next


            ' On this axis the block length is taken only when
            ' IsBlockDimensionAlongXDirInThisView is False, the opposite of the first axis, so
            ' a view handles the length in at most one of its two passes.
            If strFaceTOPutBlockLength = strViewName And Not BlockLengthDimensioned Then
                If Not firstTime Then
                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            ' The edge probe steps view X along the opposite-edge line,
                            ' appending the edge to the selection.
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockLengthDimensioned = True
                            If firstTime Then
                                If DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.Left Then
                                    If XDir > 0 Then
                                        LocX = oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocX = oNextPtInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                    End If

                                    If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                    End If

                                Else
                                    If XDir > 0 Then
                                        LocX = oNextPtInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                                    Else
                                        LocX = oOriginInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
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

            ' The height is tried under the same conditions; on success its edge stays
            ' appended and BlockHeightDimensioned is set.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then
                If Not firstTime Then


                    If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                        boolstat = False
                        index = 4

                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                        DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                        DrawingDocumentObj.GraphicsRedraw2()
                        DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                        While Not (boolstat) And (index < 100)
                            boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                            index = index + 1
                        End While

                        If boolstat Then
                            DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                            BlockHeightDimensioned = True
                            If firstTime Then
                                firstTime = False
                            End If

                        End If
                    End If


                End If

            End If


        End If


        ' The list is released and pick mode restored before any deferred chain of this axis.
        oCavityListOnFace = Nothing

        DrawingDocumentObj.SetPickMode

        ' The BothSides deferred chain resets firstTime before probing, and the block checks below
        ' sit outside the base-edge test, so they run even if no base edge is found.
        If DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.BothSides Then

            DrawingDocumentObj.ActivateView(oDrgView.Name)
            firstTime = True

            boolstat = False
            index = 4

            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
            DrawingDocumentObj.GraphicsRedraw2()
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

            While Not (boolstat) And (index < 100)
                boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOriginInView.ArrayData(1), oOriginInView.ArrayData(2), False, 0, Nothing, 0)
                index = index + 1
            End While

            If boolstat Then
                notFound = False
            Else
                notFound = True
            End If

            If Not notFound Then
                'centerhere
                DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)

                For i = 1 To oPtsOnOtherSide.Count
                    ocoord = oPtsOnOtherSide.Item(i)

                    ' Deferred points are appended after the base edge in the order they were
                    ' stored.
                    boolstat = oModelDocExtension.SelectByID2("", "EXTSKETCHPOINT", ocoord(0), ocoord(1), ocoord(2), True, 0, Nothing, 0)

                    If Not boolstat Then
                        AddCavityToList(missingCavityCollectionB, oCavityNameOtherSide("Index-" & i.ToString))
                    End If
                    If firstTime Then
                        ' Text sits 0.0127 above the origin's view Y and DIMSHIFTVALUE from
                        ' the far point's view X, plus when XDir is positive, minus otherwise.
                        LocY = oOriginInView.ArrayData(1) + 0.0127 'apr12
                        If XDir > 0 Then
                            If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                            End If
                        Else
                            If oModelDocExtension.AddOrdinateDimension(2, oNextPtInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE, LocY, 0) = 0 Then
                            End If
                        End If

                        firstTime = False
                    End If
                Next
            End If

            ' With no firstTime gate, if nothing was deferred a found length edge calls
            ' AddOrdinateDimension with type 2, text at the opposite-edge line's view Y and X
            ' picked from the far point or origin by XDir's sign.
            If strFaceTOPutBlockLength = strViewName And Not BlockLengthDimensioned Then
                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockLengthPoint, oBlockOriginPoint) Then
                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                    While Not (boolstat) And (index < 100)
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    End While

                    If boolstat Then
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        BlockLengthDimensioned = True
                        If firstTime Then
                            If DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir > 0 Then
                                    LocX = oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                End If

                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If

                            Else
                                If XDir > 0 Then
                                    LocX = oNextPtInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                                End If
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                            firstTime = False
                        End If

                    End If
                End If


            End If

            ' The height is handled the same way, on the same opposite-edge line.
            If strFaceTOPutBlockHeight = strViewName And Not BlockHeightDimensioned Then

                If Not IsBlockDimensionAlongXDirInThisView(oTransform, oBlockHeightPoint, oBlockOriginPoint) Then
                    boolstat = False
                    index = 4

                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False

                    While Not (boolstat) And (index < 100)
                        boolstat = oModelDocExtension.SelectByID2("", "EDGE", oOriginInView.ArrayData(0) + (index * dimIncre), oOtherEdge.ArrayData(1), oOriginInView.ArrayData(2), True, 0, Nothing, 0)
                        index = index + 1
                    End While

                    If boolstat Then
                        DrawingDocumentObj.ViewZoomTo2(dZoomCenterX - 0.001, dZoomCenterY - 0.001, 0, dZoomCenterX + 0.001, dZoomCenterY + 0.001, 0)
                        BlockHeightDimensioned = True
                        If firstTime Then
                            If DrawingSetting.FaceFront_Ydim = HorizontalDimPositionEnum.Left Then
                                If XDir > 0 Then
                                    LocX = oOriginInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                Else
                                    LocX = oNextPtInView.ArrayData(0) - MAutoDim.DIMSHIFTVALUE
                                End If

                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If

                            Else
                                If XDir > 0 Then
                                    LocX = oNextPtInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                                Else
                                    LocX = oOriginInView.ArrayData(0) + MAutoDim.DIMSHIFTVALUE
                                End If
                                If oModelDocExtension.AddOrdinateDimension(2, LocX, oOtherEdge.ArrayData(1), 0) = 0 Then
                                End If
                            End If
                        End If

                    End If
                End If
            End If


        End If

        ' Final cleanup leaves the document in pick mode with nothing selected.
        oPtsOnOtherSide = Nothing

        DrawingDocumentObj.SetPickMode
        DrawingDocumentObj.ClearSelection2(True)

    End Sub
#End Region

End Class
