Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Partial Public Class CAutoDimImpl

    ''' <summary>
    ''' Places cavity dimensions on the A–F face views of a manifold drawing. It checks the offset,
    ''' sets drawing preferences and measures the block's overall body box. It then reads every
    ''' revolve-cut cavity into oCavityList and gathers selection, footprint and envelope sketches,
    ''' each with a parallel collection of face letters. It hides those sketches in every view, and
    ''' for each face view shows only that face's sketches, zooms to the view and calls the matching
    ''' DimesionFace routine before hiding them again. Finally it shows all sketches again, restores
    ''' preferences and layer, and reports undimensioned centres per face.
    ''' </summary>
    Public Sub AutoDimension()

        ' Recreated on every run; item k holds the face letter of sketch k in
        ' oFootPrintEnvelopeSketchCollection, and the two are always read together by the same
        ' index.
        oFPEnvelopeFaceName = New Collection

        'Added for MDPR-592
        If LengthUnit = swLengthUnit_e.swMM Then
            ' The text offset comes from the drawing settings in the unit matching the part's
            ' length unit; it stays in millimetres or inches here and is converted to internal
            ' units only after the body box is computed.
            DIMSHIFTVALUE = DrawingSetting.DimTextOffsetMM
        Else
            DIMSHIFTVALUE = DrawingSetting.DimTextOffset
        End If
        'Added for MDPR-592
        If Not oAutoDimensionFormObj Is Nothing Then
            ' These checks run only when the form is present and exit before any document
            ' preference is changed, so nothing has to be restored on these returns.
            If Trim(oAutoDimensionFormObj.TextOffSet.Text) = "" Then
                oAutoDimensionFormObj.LabelStatus1.Text = " "
                oAutoDimensionFormObj.LabelStatus2.Text = " "
                oAutoDimensionFormObj.Refresh()
                MsgBox(resManager.GetString("PleaseEnterTheOffsetValue"), MsgBoxStyle.Information, "Auto Dimensioning")
                Exit Sub
            End If

            If Not IsNumeric(oAutoDimensionFormObj.TextOffSet.Text) Then
                oAutoDimensionFormObj.LabelStatus1.Text = " "
                oAutoDimensionFormObj.LabelStatus2.Text = " "
                oAutoDimensionFormObj.Refresh()
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "Auto Dimensioning")
                Exit Sub
            End If

            ' The positive test applies to DIMSHIFTVALUE as chosen from the drawing settings
            ' above, not to the text box value; zero or a negative offset stops the run.
            If DIMSHIFTVALUE <= 0 Then
                oAutoDimensionFormObj.LabelStatus1.Text = " "
                oAutoDimensionFormObj.LabelStatus2.Text = " "
                oAutoDimensionFormObj.Refresh()
                MsgBox(resManager.GetString("PleaseEnterOffsetValueGreaterThan") & resManager.GetString("."), MsgBoxStyle.Information, "Auto Dimensioning")
                Exit Sub
            End If
        End If

        ' From here every runtime error is ignored and execution goes on with the next statement,
        ' so a failed call leaves its variable Nothing or unchanged; the explicit Err checks below
        ' only clear the error state.
        On Error Resume Next

        Dim counter As Integer
        Dim bDisplSketch As Boolean
        Dim pLayerMgr As SolidWorks.Interop.sldworks.LayerMgr
        Dim CurrentLayer As String
        Dim CavityDimensionLayer As Layer
        Dim CurrentViewFace As String

        If Not DrawingDocumentObj Is Nothing Then

            oModelDocExtension = DrawingDocumentObj.Extension
            ' The current dimension arrow style is saved and arrowheads are switched off for every
            ' dimension this run adds; the saved style is put back near the end of this block, or
            ' before an early exit.
            CurrentArrowStyle = DrawingDocumentObj.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions)
            bret = DrawingDocumentObj.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, swArrowStyle_e.swNO_ARROWHEAD)

            'To get the handle of the model to insert dimensions.
            On Error Resume Next
            ' GetFirstView returns the sheet itself, so the next view is the first real drawing
            ' view; every later pass over the views restarts from this same view.
            oSheet = DrawingDocumentObj.GetCurrentSheet
            oDrgView = DrawingDocumentObj.GetFirstView.GetNextView

            If Err.Number <> 0 Then
                Err.Clear()
            End If

            ' Without a drawing view there is nothing to dimension.
            If oDrgView Is Nothing Then
                If Not oAutoDimensionFormObj Is Nothing Then
                    oAutoDimensionFormObj.LabelStatus1.Text = " "
                    oAutoDimensionFormObj.LabelStatus2.Text = " "
                    oAutoDimensionFormObj.Refresh()
                    MsgBox(resManager.GetString("NoViewExistsOnThisSheet"), MsgBoxStyle.Information, "Auto Dimensioning")
                End If
                bret = DrawingDocumentObj.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, CurrentArrowStyle)
                Exit Sub
            End If

            ' Sketch display is forced on so that cavity sketches can be selected, hidden and
            ' shown per view; the value saved here is restored after the final report.
            bDisplSketch = DrawingDocumentObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches)
            DrawingDocumentObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches, True)


            ' Keeps only the file name without folder and extension, e.g. a path ending in
            ' "\Block.SLDPRT" gives "Block" and "\Block.R2.SLDPRT" gives "Block.R2"; this name is
            ' part of every sketch selection string built later.
            vNameArr = Split(PartDocumentObj.GetPathName, "\")
            strPartName = vNameArr(UBound(vNameArr))
            strPartName = IO.Path.GetFileNameWithoutExtension(strPartName)


            ' Walks the feature tree to the solid body folder, whose bodies make up the manifold
            ' block.
            oFeature = PartDocumentObj.FirstFeature

            Do Until oFeature Is Nothing OrElse oFeature.GetTypeName = "SolidBodyFolder"
                oFeature = oFeature.GetNextFeature
            Loop

            If Not oFeature Is Nothing Then
                oBodyFolder = oFeature.GetSpecificFeature2

                vBodies = oBodyFolder.GetBodies
                If Not IsNothing(vBodies) Then

                    For iBodies = LBound(vBodies) To UBound(vBodies)

                        oManifoldBody = vBodies(iBodies)

                        ' The first body's box seeds the overall box and each later box widens it:
                        ' GetBodyBox returns xmin, ymin, zmin, xmax, ymax, zmax, so entries 0 to 2
                        ' keep the smaller value and 3 to 5 the larger.
                        If IsNothing(vBoundingBoxForManifold) Or iBodies = 0 Then
                            vBoundingBoxForManifold = oManifoldBody.GetBodyBox
                        Else
                            vBodyBoxArr = oManifoldBody.GetBodyBox
                            If Not IsNothing(vBodyBoxArr) Then
                                ' For example, bodies spanning x from 0 to 0.1 and from -0.02 to
                                ' 0.08 combine to x from -0.02 to 0.1.
                                If vBodyBoxArr(0) < vBoundingBoxForManifold(0) Then
                                    vBoundingBoxForManifold(0) = vBodyBoxArr(0)
                                End If

                                If vBodyBoxArr(1) < vBoundingBoxForManifold(1) Then
                                    vBoundingBoxForManifold(1) = vBodyBoxArr(1)
                                End If

                                If vBodyBoxArr(2) < vBoundingBoxForManifold(2) Then
                                    vBoundingBoxForManifold(2) = vBodyBoxArr(2)
                                End If

                                If vBodyBoxArr(3) > vBoundingBoxForManifold(3) Then
                                    vBoundingBoxForManifold(3) = vBodyBoxArr(3)
                                End If

                                If vBodyBoxArr(4) > vBoundingBoxForManifold(4) Then
                                    vBoundingBoxForManifold(4) = vBodyBoxArr(4)
                                End If

                                If vBodyBoxArr(5) > vBoundingBoxForManifold(5) Then
                                    vBoundingBoxForManifold(5) = vBodyBoxArr(5)
                                End If
                            End If
                        End If

                    Next iBodies

                End If

            Else
                ' No solid body folder means no block to measure, so the run ends.
                If Not oAutoDimensionFormObj Is Nothing Then
                    MsgBox(resManager.GetString("NoSolidBodyExistsInThePart"), MsgBoxStyle.Critical, "Auto Dimensioning")
                    oAutoDimensionFormObj.LabelStatus1.Text = " "
                    oAutoDimensionFormObj.LabelStatus2.Text = " "
                    oAutoDimensionFormObj.Refresh()
                End If
                bret = DrawingDocumentObj.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, CurrentArrowStyle)
                DrawingDocumentObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches, bDisplSketch)
                Exit Sub
            End If

            oManifoldBody = Nothing
            oBodyFolder = Nothing

            'Create Dimension Blocks for L,W,H
            oBlockOriginPoint = CreatePoint(vBoundingBoxForManifold(0), vBoundingBoxForManifold(4), vBoundingBoxForManifold(5))
            ' All four points share the corner at minimum x, maximum y and maximum z; the length
            ' point moves only to maximum x, the height point only to minimum y and the width
            ' point only to minimum z, so length, height and width run along X, Y and Z.
            oBlockLengthPoint = CreatePoint(vBoundingBoxForManifold(3), vBoundingBoxForManifold(4), vBoundingBoxForManifold(5))
            oBlockHeightPoint = CreatePoint(vBoundingBoxForManifold(0), vBoundingBoxForManifold(1), vBoundingBoxForManifold(5))
            oBlockWidthPoint = CreatePoint(vBoundingBoxForManifold(0), vBoundingBoxForManifold(4), vBoundingBoxForManifold(2))

            ' Starting empty lets the defaults after the cavity loop tell whether any cavity chose
            ' a face for the block length, width or height.
            strFaceTOPutBlockHeight = ""
            strFaceTOPutBlockLength = ""
            strFaceTOPutBlockWidth = ""

            strOrigin = oLayoutVariables.ManifoldOrigin
            ' The manifold origin named in the layout variables is resolved against the overall
            ' body box and is mapped into each face view later.
            oOrigin = GetOriginPtFromBlock(SWMathUtil, strOrigin, vBoundingBoxForManifold)
            ' Converted now so the offset matches the metre values the cavity data is read in.
            DIMSHIFTVALUE = oUtility.ChangeValueInInternalUnit(DIMSHIFTVALUE, LengthUnit)
            ' Every feature counts one step plus two spare, e.g. 48 features give 50 steps of 2
            ' percent, so the label stays below 100 until it is set explicitly after the loop.
            ProgressBarTotalValue = PartDocumentObj.GetFeatureCount + 2
            ProgressBarStep = 100 / ProgressBarTotalValue
            ProgressBarCounter = 0

            ' Configuration names are read once and passed to each feature's suppression test.
            vConfigArr = PartDocumentObj.GetConfigurationNames
            oFeature = PartDocumentObj.FirstFeature
            Do While Not oFeature Is Nothing


                ' Only revolve-cut features are treated as cavities; every other feature just
                ' advances the progress counter.
                If oFeature.GetTypeName = "RevCut" Then
                    ' Cleared per feature so a footprint sketch found for an earlier cavity is
                    ' never reused for this one.
                    oFPSketch = Nothing

                    vSuppressionState = oFeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, vConfigArr)
                    ' IsSuppressed2 returns one state per configuration; only the last entry is
                    ' compared, as text, with "True", and a suppressed cavity is skipped.
                    If vSuppressionState(UBound(vSuppressionState)) <> "True" Then

                        On Error Resume Next
                        ' The reader works in metres so its values match the body box and the
                        ' converted offset.
                        oCavityData = New WELRITOReadCavityData965.Extensions.classes.CavityData(SWAppObj, oFeature, PartDocumentObj, swLengthUnit_e.swMETER)

                        ' A cavity that cannot be prepared for reading is passed over without a
                        ' message.
                        If oCavityData.PrepareCavityForRead = True Then
                            Application.DoEvents()
                            'Check For Old Version Cavity
                            If CDbl(oCavityData.CavityVersion) < 2 Then
                                MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), vbCritical, "MDTools 965")
                                bret = DrawingDocumentObj.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, CurrentArrowStyle)
                                DrawingDocumentObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches, bDisplSketch)
                                Exit Sub
                            End If

                            ' Slots, O-rings and undercuts are never listed and none of their
                            ' sketches are gathered.
                            If Not UCaseN(Trim(oCavityData.CavityType)) = "SLOT" And Not UCaseN(Trim(oCavityData.CavityType)) = "ORING" And Not UCaseN(Trim(oCavityData.CavityType)) = "UNDERCUT" Then

                                ' Footprint cavities are keyed in the list by feature name, all
                                ' others by component ID.
                                If oCavityData.IsFootPrint = True Then
                                    oCavityList.AddCavity(oCavityData, oFeature.Name)
                                Else
                                    oCavityList.AddCavity(oCavityData, oCavityData.ComponentID)
                                End If

                                ' The block face choice and the selection sketches use the
                                ' apparent face, while footprint and envelope sketches below are
                                ' filed under FaceLocation.
                                strFace = oCavityData.ApparentFaceLocation
                                'If a location is the foot print location, set the block location
                                'If the block property is given in the CTF file, ignore it.
                                'Else set the block location according to the cavity location
                                Select Case strFace
                                    ' Length settles on B, width on D and height on B; until that
                                    ' face is seen, each cavity face that can carry the dimension
                                    ' overwrites it, so the last one wins. E.g. cavities on A then
                                    ' C give length C and width C; a later cavity on B locks
                                    ' length to B and sets height to B. A and C never set height,
                                    ' D and E never length, B and F never width.
                                    Case "A"
                                        If strFaceTOPutBlockLength <> "B" Then
                                            strFaceTOPutBlockLength = strFace
                                        End If
                                        If strFaceTOPutBlockWidth <> "D" Then
                                            strFaceTOPutBlockWidth = strFace
                                        End If
                                    Case "B"
                                        If strFaceTOPutBlockLength <> "B" Then
                                            strFaceTOPutBlockLength = strFace
                                        End If
                                        If strFaceTOPutBlockHeight <> "B" Then
                                            strFaceTOPutBlockHeight = strFace
                                        End If
                                    Case "C"
                                        If strFaceTOPutBlockLength <> "B" Then
                                            strFaceTOPutBlockLength = strFace
                                        End If
                                        If strFaceTOPutBlockWidth <> "D" Then
                                            strFaceTOPutBlockWidth = strFace
                                        End If
                                    Case "D"
                                        If strFaceTOPutBlockWidth <> "D" Then
                                            strFaceTOPutBlockWidth = strFace
                                        End If
                                        If strFaceTOPutBlockHeight <> "B" Then
                                            strFaceTOPutBlockHeight = strFace
                                        End If
                                    Case "E"
                                        If strFaceTOPutBlockWidth <> "D" Then
                                            strFaceTOPutBlockWidth = strFace
                                        End If
                                        If strFaceTOPutBlockHeight <> "B" Then
                                            strFaceTOPutBlockHeight = strFace
                                        End If
                                    Case "F"
                                        If strFaceTOPutBlockLength <> "B" Then
                                            strFaceTOPutBlockLength = strFace
                                        End If
                                        If strFaceTOPutBlockHeight <> "B" Then
                                            strFaceTOPutBlockHeight = strFace
                                        End If
                                End Select 'faceLocation

                                '------------------------------------------------------------------------------
                                'Get FootPrint Selection Sketch. The selection sketch and footprint skecth are
                                ' on the same face
                                '------------------------------------------------------------------------------
                                If oCavityData.IsFootPrint = True Then
                                    ' When the footprint ID equals the cavity's own ID the cavity
                                    ' owns the footprint, and both its footprint selection sketch
                                    ' and its cavity selection sketch are gathered; otherwise only
                                    ' the footprint selection sketch is.
                                    If UCaseN(Trim(oCavityData.FootPrintID)) = UCaseN(Trim(oCavityData.CavityID)) Then
                                        oCavityData.GetFootPrintSelectionSketch(oFPSketch)
                                        If Not oFPSketch Is Nothing Then
                                            otempSktFeat = oFPSketch
                                            ' nFound stays True while no stored sketch has the
                                            ' same trimmed, upper-cased name, so one footprint
                                            ' sketch shared by several cavities is stored once;
                                            ' e.g. with "FP1" stored, "fp1 " sets nFound False and
                                            ' nothing is added.
                                            nFound = True
                                            iCount = 1

                                            Do While nFound = True And iCount <= oFPSketchCollection.Count

                                                If UCaseN(Trim(oFPSketchCollection(iCount).Name)) = UCaseN(Trim(otempSktFeat.Name)) Then
                                                    nFound = False
                                                End If
                                                iCount = iCount + 1

                                            Loop
                                            If nFound = True Then
                                                ' Sketch and face letter are added together so
                                                ' oFPSketchCollection and
                                                ' oFPSketchCollectionFaceName stay aligned by index.
                                                oFPSketchCollection.Add(otempSktFeat)
                                                'added
                                                oFPSketchCollectionFaceName.Add(oCavityData.FaceLocation)
                                                'addded end
                                            End If
                                        End If

                                        oCavityData.GetCavitySelectionSketch(oSelSketch)
                                        If Not oSelSketch Is Nothing Then
                                            otempSktFeat = oSelSketch
                                            ' Selection sketches are not checked for duplicates;
                                            ' each goes in with its apparent face letter at the
                                            ' same index of oCavityFaceNameCollection.
                                            oCavitySelectionSketchCollection.Add(otempSktFeat)

                                            oCavityFaceNameCollection.Add(oCavityData.ApparentFaceLocation)
                                            oSelSketch = Nothing
                                        End If
                                    Else
                                        'The case if the selection sketch and footprint sketch are NOT on the same  body
                                        oCavityData.GetFootPrintSelectionSketch(oFPSketch)
                                        ' Same name check as above for a cavity using a footprint
                                        ' it does not own; its own selection sketch is not
                                        ' gathered in this branch.
                                        If Not oFPSketch Is Nothing Then
                                            otempSktFeat = oFPSketch
                                            nFound = True
                                            iCount = 1

                                            Do While nFound = True And iCount <= oFPSketchCollection.Count

                                                If UCaseN(Trim(oFPSketchCollection(iCount).Name)) = UCaseN(Trim(otempSktFeat.Name)) Then
                                                    nFound = False
                                                End If
                                                iCount = iCount + 1

                                            Loop
                                            If nFound = True Then
                                                oFPSketchCollection.Add(otempSktFeat)
                                                'added                         
                                                oFPSketchCollectionFaceName.Add(oCavityData.FaceLocation)
                                                'addded end
                                            End If
                                        End If
                                        ' footprint on spacific face 
                                    End If

                                    ' The envelope sketch is gathered for every footprint cavity,
                                    ' owner or not, unless its last suppression state reads
                                    ' "True"; envelopes are not checked for duplicates.
                                    oCavityData.GetFootPrintEnvelopeSketch(oEnvelopeSketch)
                                    If Not oEnvelopeSketch Is Nothing Then
                                        oSuppSketchFeat = oEnvelopeSketch

                                        vSuppressionState = oSuppSketchFeat.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, Nothing)
                                        If vSuppressionState(UBound(vSuppressionState)) <> "True" Then
                                            oFootPrintEnvelopeSketchCollection.Add(oSuppSketchFeat)
                                            oFPEnvelopeFaceName.Add(oCavityData.FaceLocation)
                                        End If
                                        oSuppSketchFeat = Nothing
                                        oEnvelopeSketch = Nothing
                                    End If

                                Else
                                    '*********************************************************

                                    'Cavity Option is Stored in Selection Sketch
                                    oCavityData.GetCavitySelectionSketch(oSelSketch)

                                    ' A cavity without a footprint contributes only its selection
                                    ' sketch, under its apparent face.
                                    If Not oSelSketch Is Nothing Then
                                        '**********************************************************
                                        otempSktFeat = oSelSketch
                                        oCavitySelectionSketchCollection.Add(otempSktFeat)
                                        oCavityFaceNameCollection.Add(oCavityData.ApparentFaceLocation)
                                        oSelSketch = Nothing

                                    End If

                                End If
                            End If

                        End If 'Prepare Cavity for read

                        ' An error raised while reading this feature is cleared so it does not
                        ' carry into later Err checks, and the reader is dropped before the next
                        ' feature.
                        If Err.Number <> 0 Then
                            Err.Clear()
                        End If
                        oCavityData = Nothing
                    End If
                End If ' If oFeature.GetTypeName = "RevCut" Then

                oFeature = oFeature.GetNextFeature()
                Application.DoEvents()

                ' Every feature counts here, not only cavities, matching the total set before the
                ' loop.
                ProgressBarCounter = ProgressBarCounter + 1
                If Not oAutoDimensionFormObj Is Nothing Then
                    oAutoDimensionFormObj.LabelStatus2.Text = CStr(CShort(ProgressBarCounter * ProgressBarStep)) & " %"
                End If
            Loop

            If Not oAutoDimensionFormObj Is Nothing Then
                oAutoDimensionFormObj.LabelStatus2.Text = "100 %"
                Application.DoEvents()
            End If

            ' With no qualifying cavity the block height and length fall back to face B and the
            ' width to face D.
            If strFaceTOPutBlockHeight = "" Then
                strFaceTOPutBlockHeight = "B"
            End If

            If strFaceTOPutBlockLength = "" Then
                strFaceTOPutBlockLength = "B"
            End If

            If strFaceTOPutBlockWidth = "" Then
                strFaceTOPutBlockWidth = "D"
            End If

            'flags to check if L,W,H are already dimensioned
            BlockLengthDimensioned = False
            ' All three start False for each run, so no block dimension counts as placed before
            ' the face views are processed.
            BlockWidthDimensioned = False
            BlockHeightDimensioned = False

            iViewCount = 0

            ' Only views named A to F, in any case, are counted; the count sizes the progress
            ' steps of the dimensioning pass.
            Do While Not oDrgView Is Nothing

                If UCaseN(oDrgView.Name) = UCaseN("A") Or UCaseN(oDrgView.Name) = UCaseN("B") Or UCaseN(oDrgView.Name) = UCaseN("C") Or UCaseN(oDrgView.Name) = UCaseN("D") Or UCaseN(oDrgView.Name) = UCaseN("E") Or UCaseN(oDrgView.Name) = UCaseN("F") Then
                    iViewCount = iViewCount + 1
                End If

                oDrgView = oDrgView.GetNextView
            Loop

            'You need to begin the loop raising ANOTHER three faces (Front, Top & Right) 
            'basically the selection sketches in the ABC views.

            oDrgView = DrawingDocumentObj.GetFirstView.GetNextView
            ' E.g. six face views give steps of about 16.67 percent, showing 50 percent after
            ' three views.
            ProgressBarTotalValue = iViewCount
            ProgressBarStep = 100 / ProgressBarTotalValue
            ProgressBarCounter = 0

            If Not oAutoDimensionFormObj Is Nothing Then
                oAutoDimensionFormObj.LabelStatus1.Text = resManager.GetString("AutoDimensioning")
                oAutoDimensionFormObj.LabelStatus2.Text = "0 %"
            End If

            oCavityData = Nothing

            'To create a new  layer in the drawing document
            pLayerMgr = DrawingDocumentObj.GetLayerManager
            ' The current layer is saved and put back after dimensioning; the CavityDimension
            ' layer is created on first use and made current so every added dimension lands on it.
            CurrentLayer = pLayerMgr.GetCurrentLayer
            CavityDimensionLayer = pLayerMgr.GetLayer("CavityDimension")
            If CavityDimensionLayer Is Nothing Then
                DrawingDocumentObj.CreateLayer("CavityDimension", "", 0, 0, 0, True)
                CavityDimensionLayer = pLayerMgr.GetLayer("CavityDimension")
            End If
            pLayerMgr.SetCurrentLayer("CavityDimension")

            ' First pass: each gathered sketch is hidden in the view whose name equals its face
            ' letter, so the second pass can show one face's sketches at a time.
            PartDocumentObj.ClearSelection2(True)
            countI = 1
            ' countI is the one-based position of the view after the sheet and forms the "-N"
            ' instance suffix in names such as "Sk1@Block-2@B", so it advances for every view,
            ' face view or not.
            oDrgView = DrawingDocumentObj.GetFirstView.GetNextView

            Do While Not oDrgView Is Nothing

                For countK = 1 To oCavitySelectionSketchCollection.Count

                    If UCaseN(Trim(oCavityFaceNameCollection(countK))) = oDrgView.Name Then
                        'Select by id

                        boolstat = oModelDocExtension.SelectByID2(oCavitySelectionSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        ' SelectByID2 is called with append False, so the selection holds only
                        ' this one sketch when it is hidden.
                        DrawingDocumentObj.BlankSketch()
                    End If
                Next countK

                ' Envelope sketches are hidden here and stay hidden while dimensioning; only the
                ' final pass shows them again.
                For countK = 1 To oFootPrintEnvelopeSketchCollection.Count

                    If oFPEnvelopeFaceName(countK).ToString.ToUpper = oDrgView.Name.ToUpper Then
                        'Select by id
                        boolstat = oModelDocExtension.SelectByID2(oFootPrintEnvelopeSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)

                        DrawingDocumentObj.BlankSketch()
                    End If
                Next countK

                For countK = 1 To oFPSketchCollection.Count

                    If oFPSketchCollectionFaceName(countK).ToString.ToUpper = oDrgView.Name.ToUpper Then
                        'Select by id
                        oModelDocExtension.SelectByID2(oFPSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)

                        DrawingDocumentObj.BlankSketch()
                    End If
                Next countK

                countI = countI + 1
                oDrgView = oDrgView.GetNextView

            Loop

            ' Second pass: each face view shows its own face's sketches, is dimensioned, then
            ' hides them again.
            countI = 1
            PartDocumentObj.ClearSelection2(True)
            oDrgView = DrawingDocumentObj.GetFirstView.GetNextView

            Do While Not oDrgView Is Nothing

                If UCaseN(oDrgView.Name) = UCaseN("A") Or UCaseN(oDrgView.Name) = UCaseN("B") Or UCaseN(oDrgView.Name) = UCaseN("C") Or UCaseN(oDrgView.Name) = UCaseN("D") Or UCaseN(oDrgView.Name) = UCaseN("E") Or UCaseN(oDrgView.Name) = UCaseN("F") Then

                    ' The face letter comes from the view itself rather than from its name, and a
                    ' view that yields no letter is skipped.
                    CurrentViewFace = GetMDToolsViewName(SWAppObj, oDrgView)

                    If CurrentViewFace = String.Empty Then
                        ' Jumping to vNext still advances countI, keeping the instance suffix
                        ' aligned for the views after this one.
                        GoTo vNext
                    End If

                    ' Runs before any new dimension is placed in this view and is given the
                    ' dimension layer.
                    DeletePreviousDimensions(DrawingDocumentObj, oDrgView, CavityDimensionLayer)
                    ' The model-to-view transform and the view outline on the sheet are read once
                    ' per view.
                    oTransform = oDrgView.ModelToViewTransform
                    vOutLine = oDrgView.GetOutline

                    For countK = 1 To oCavitySelectionSketchCollection.Count

                        ' Every selection sketch is selected in this view, but only those whose
                        ' apparent face equals the view's face letter are shown.
                        boolstat = oModelDocExtension.SelectByID2(oCavitySelectionSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        If UCaseN(Trim(oCavityFaceNameCollection(countK))) = CurrentViewFace Then
                            DrawingDocumentObj.UnblankSketch()
                        End If

                    Next countK

                    For countK = 1 To oFPSketchCollection.Count

                        boolstat = oModelDocExtension.SelectByID2(oFPSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                        If oFPSketchCollectionFaceName(countK).ToString.ToUpper = CurrentViewFace Then
                            DrawingDocumentObj.UnblankSketch()
                        End If

                    Next countK

                    ' Graphics updates are switched on just long enough to zoom to the view
                    ' outline, given as xmin, ymin, xmax, ymax on the sheet, and redraw, then
                    ' switched off while dimensions are added.
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
                    DrawingDocumentObj.ViewZoomTo2(vOutLine(0), vOutLine(1), 0, vOutLine(2), vOutLine(3), 0)
                    DrawingDocumentObj.GraphicsRedraw2()
                    DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = False
                    ' The manifold origin is mapped into this view's space and left in a shared
                    ' field before the face routine runs.
                    oOriginInView = oOrigin.MultiplyTransform(oTransform)
                    Application.DoEvents()

                    ProgressBarCounter = ProgressBarCounter + 1

                    If Not oAutoDimensionFormObj Is Nothing Then
                        ' The rounded percentage is capped at 100.
                        If CShort(ProgressBarCounter * ProgressBarStep) > 100 Then
                            oAutoDimensionFormObj.LabelStatus2.Text = "100 %"
                        Else
                            oAutoDimensionFormObj.LabelStatus2.Text = CStr(CShort(ProgressBarCounter * ProgressBarStep)) & " %"
                        End If
                    End If

                    ' A fresh list is filled from oCavityList with only this face's cavities and
                    ' is in place before the face routine is called.
                    oCavityListOnFaceTemp = New CCavityList
                    oCavityList.GetCavitiesOnFace(oCavityListOnFaceTemp, CurrentViewFace)

                    ' Dispatches on the face letter; a letter outside A to F dimensions nothing.
                    If UCaseN(CurrentViewFace) = UCaseN("A") Then
                        DimesionFaceA()
                    ElseIf UCaseN(CurrentViewFace) = UCaseN("B") Then
                        DimesionFaceB()
                    ElseIf UCaseN(CurrentViewFace) = UCaseN("C") Then
                        DimesionFaceC()
                    ElseIf UCaseN(CurrentViewFace) = UCaseN("D") Then
                        DimesionFaceD()
                    ElseIf UCaseN(CurrentViewFace) = UCaseN("E") Then
                        DimesionFaceE()
                    ElseIf UCaseN(CurrentViewFace) = UCaseN("F") Then
                        DimesionFaceF()
                    End If

                    ' The same sketches are hidden again so the next face view starts with none of
                    ' them visible.
                    For countK = 1 To oCavitySelectionSketchCollection.Count

                        boolstat = oModelDocExtension.SelectByID2(oCavitySelectionSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)

                        If UCaseN(Trim(oCavityFaceNameCollection(countK))) = CurrentViewFace Then
                            DrawingDocumentObj.BlankSketch()
                        End If

                    Next countK

                    For countK = 1 To oFPSketchCollection.Count

                        boolstat = oModelDocExtension.SelectByID2(oFPSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)

                        If oFPSketchCollectionFaceName(countK).ToString.ToUpper = CurrentViewFace Then
                            DrawingDocumentObj.BlankSketch()
                        End If

                    Next countK

                End If
vNext:
                ' Reached for every view, including skipped ones, and the per-face list is dropped
                ' before moving on.
                countI = countI + 1
                oCavityListOnFaceTemp = Nothing
                oDrgView = oDrgView.GetNextView
            Loop

            Application.DoEvents()

            ' Graphics are switched back on and the whole sheet is zoomed to fit before the arrow
            ' style and layer are restored.
            DrawingDocumentObj.ActiveView.EnableGraphicsUpdate = True
            DrawingDocumentObj.ViewZoomtofit2()
            If Not oAutoDimensionFormObj Is Nothing Then
                oAutoDimensionFormObj.LabelStatus2.Text = "100 %"
            End If
            bret = DrawingDocumentObj.SetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swDetailingArrowStyleForDimensions, CurrentArrowStyle)

            pLayerMgr.SetCurrentLayer(CurrentLayer)
        End If

        ' Final pass: every gathered sketch, envelopes included, is shown again in the view named
        ' after its face letter, so the drawing ends with all of them visible.
        PartDocumentObj.ClearSelection2(True)

        ' Unblanking the sketches on the appropriate faces
        countI = 1
        oDrgView = DrawingDocumentObj.GetFirstView.GetNextView

        Do While Not oDrgView Is Nothing

            For countK = 1 To oCavitySelectionSketchCollection.Count

                If UCaseN(Trim(oCavityFaceNameCollection(countK))) = oDrgView.Name Then
                    'Select by id

                    boolstat = oModelDocExtension.SelectByID2(oCavitySelectionSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    DrawingDocumentObj.UnblankSketch()
                End If
            Next countK

            For countK = 1 To oFootPrintEnvelopeSketchCollection.Count
                If oFPEnvelopeFaceName(countK).ToString.ToUpper = oDrgView.Name.ToUpper Then
                    'Select by id

                    boolstat = oModelDocExtension.SelectByID2(oFootPrintEnvelopeSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    DrawingDocumentObj.UnblankSketch()
                End If
            Next countK

            For countK = 1 To oFPSketchCollection.Count
                If oFPSketchCollectionFaceName(countK).ToString.ToUpper = oDrgView.Name.ToUpper Then
                    'Select by id

                    oModelDocExtension.SelectByID2(oFPSketchCollection(countK).Name & "@" & strPartName & "-" & countI & "@" & oDrgView.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
                    DrawingDocumentObj.UnblankSketch()
                End If
            Next countK

            countI = countI + 1

            oDrgView = oDrgView.GetNextView

        Loop

        Dim sErrString As String

        sErrString = String.Empty
        counter = 0
        ' Each face's collection of undimensioned cavity centres adds to counter and to one detail
        ' line; e.g. 2 on A and 1 on D give counter 3 with lines for Top Face and Left Face.
        If Not missingCavityCollectionA Is Nothing Then
            counter = counter + missingCavityCollectionA.Count
            If missingCavityCollectionA.Count > 0 Then
                sErrString = sErrString & vbCrLf & vbTab & "Top Face : " & missingCavityCollectionA.Count & GetCavityString(missingCavityCollectionA.Count)
            End If
        End If
        If Not missingCavityCollectionB Is Nothing Then
            counter = counter + missingCavityCollectionB.Count
            If missingCavityCollectionB.Count > 0 Then
                sErrString = sErrString & vbCrLf & vbTab & "Front Face : " & missingCavityCollectionB.Count & GetCavityString(missingCavityCollectionB.Count)
            End If
        End If
        If Not missingCavityCollectionC Is Nothing Then
            counter = counter + missingCavityCollectionC.Count
            If missingCavityCollectionC.Count > 0 Then
                sErrString = sErrString & vbCrLf & vbTab & "Bottom Face : " & missingCavityCollectionC.Count & GetCavityString(missingCavityCollectionC.Count)
            End If
        End If
        If Not missingCavityCollectionD Is Nothing Then
            counter = counter + missingCavityCollectionD.Count
            If missingCavityCollectionD.Count > 0 Then
                sErrString = sErrString & vbCrLf & vbTab & "Left Face : " & missingCavityCollectionD.Count & GetCavityString(missingCavityCollectionD.Count)
            End If
        End If
        If Not missingCavityCollectionE Is Nothing Then
            counter = counter + missingCavityCollectionE.Count
            If missingCavityCollectionE.Count > 0 Then
                sErrString = sErrString & vbCrLf & vbTab & "Right Face : " & missingCavityCollectionE.Count & GetCavityString(missingCavityCollectionE.Count)
            End If
        End If
        If Not missingCavityCollectionF Is Nothing Then
            counter = counter + missingCavityCollectionF.Count
            If missingCavityCollectionF.Count > 0 Then
                ' The face F label is built from resource strings, unlike the fixed labels used
                ' for A to E.
                sErrString = sErrString & vbCrLf & vbTab & resManager.GetString("Rear") & resManager.GetString("Face") & resManager.GetString("AS1") & missingCavityCollectionF.Count & GetCavityString(missingCavityCollectionF.Count)
            End If
        End If
        'CULTURE
        If counter > 0 Then
            ' The message appears only when at least one centre was missed; the summary takes its
            ' wording for the total from the helper functions given counter.
            Dim strFeedback As String
            'NOV-ENH42
            strFeedback = resManager.GetString("Theprogramfailedtoselectcenter") & GetPointString(counter) & resManager.GetString("of1") & " " & counter.ToString & GetCavityString(counter) & resManager.GetString("and1") & GetIsAreString(counter) & resManager.GetString("notdimensioned") & vbCrLf & resManager.GetString("Thiserroroccurswhenyouhaveoffsetorangleholesveryclosetotheparentcavitycenter") & vbCrLf & "   " & vbCrLf & "   " & vbTab & resManager.GetString("Details")

            'NOV-ENH42
            MsgBox(strFeedback & sErrString, MsgBoxStyle.Critical, resManager.GetString("AutoDimension"))
        End If

        ' Sketch display goes back to the value saved at the start and the drawing is rebuilt.
        DrawingDocumentObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swDisplaySketches, bDisplSketch)
        DrawingDocumentObj.EditRebuild()

        ' The shared fields used by this run, including the cavity list, are set to Nothing so no
        ' document object is held after the command ends.
        oCavityData = Nothing
        oCavityList = Nothing
        oCavityListOnFace = Nothing

        oCavityListOnFaceTemp = Nothing

        oFeature = Nothing
        oTransform = Nothing
        oSheet = Nothing
        oDrgView = Nothing
        oManifoldBody = Nothing
        oBodyFolder = Nothing
        oOrigin = Nothing
        oOriginInView = Nothing
        oNextPtInView = Nothing

        oSelSketch = Nothing
        oEnvelopeSketch = Nothing
        oSuppSketchFeat = Nothing
        oPtsOnOtherSide = Nothing

        oOtherEdge = Nothing
        oTPt1 = Nothing
        oTPt2 = Nothing


        oModelDocExtension = Nothing

        oBlockOriginPoint = Nothing
        oBlockLengthPoint = Nothing
        oBlockHeightPoint = Nothing
        oBlockWidthPoint = Nothing
        otempSktFeat = Nothing
        oFPSketch = Nothing
    End Sub

End Class
