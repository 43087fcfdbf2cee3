Imports SolidWorks.Interop.sldworks

Imports VESTReadCavityData965

Partial Public Class CAutoDimImpl

    '+++ Determining the direction of the manifold.
    '--- Determining the direction of the manifold.

#Region " Local Functions "

    'Deleting the existing dimensions
    Private Sub DeletePreviousDimensions(ByVal oDDoc As ModelDoc2, ByVal oView As SolidWorks.Interop.sldworks.View, ByVal oLayer As Layer)

        Dim vAnnotations As Object
        Dim bAnnoSelected As Boolean, bDimExist As Boolean
        Dim oAnnotation As Annotation
        Dim i As Integer

        ' Every exception is swallowed, so a failure part way through ends the sub with no report
        ' and may leave annotations selected.
        Try
            ' A view with no annotations is skipped, and it is not activated either.
            If oView.GetAnnotationCount > 0 Then

                bDimExist = False
                bAnnoSelected = False

                'Activating the view so that the object is assosicated with this view
                bAnnoSelected = oDDoc.ActivateView(oView.GetName2)
                vAnnotations = oView.GetAnnotations

                ' Select3 below appends to the selection, so the selection is cleared first to
                ' make EditDelete remove only annotations on this layer.
                oDDoc.ClearSelection2(True)

                ' If GetAnnotations returns no array, LBound throws and the Catch ends the sub.
                For i = LBound(vAnnotations) To UBound(vAnnotations)

                    oAnnotation = vAnnotations(i)

                    ' Annotations are matched only by their layer name string, so annotations on
                    ' any other layer are left alone.
                    If (oAnnotation.Layer = oLayer.Name) Then

                        bAnnoSelected = oAnnotation.Select3(True, Nothing)

                        If bAnnoSelected = True Then
                            bDimExist = True
                        End If


                    End If

                Next

                ' EditDelete runs only when at least one Select3 call succeeded, so an empty
                ' selection never triggers a delete.
                If bDimExist = True Then
                    
                    oDDoc.EditDelete()

                End If

                ' Clears the selection again so that later steps start with nothing selected.
                oDDoc.ClearSelection2(True)

            End If
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same activate, clear and select-by-layer pattern as DeletePreviousDimensions,
    ''' then jogs every selected dimension in a single call.
    ''' </summary>
    Private Sub JogAllDimensions(ByVal oDDoc As ModelDoc2, ByVal oView As SolidWorks.Interop.sldworks.View, ByVal oLayer As SolidWorks.Interop.sldworks.Layer)
        Dim vAnnotations As Object
        Dim oAnnotation As Annotation
        Dim i As Integer

        Try
            If oView.GetAnnotationCount > 0 Then

                'Activating the view so that the object is assosicated with this view
                bret = oDDoc.ActivateView(oView.GetName2)


                vAnnotations = oView.GetAnnotations

                oDDoc.ClearSelection2(True)

                For i = LBound(vAnnotations) To UBound(vAnnotations)

                    oAnnotation = vAnnotations(i)

                    If (oAnnotation.Layer = oLayer.Name) Then

                        ' The selection result is ignored, so JogDimension still runs when nothing
                        ' on the layer could be selected.
                        oAnnotation.Select3(True, Nothing)

                    End If

                Next

                bret = oModelDocExtension.JogDimension(False, 0)

                oDDoc.ClearSelection2(True)

            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' These helpers return words with spaces on both sides so they can be joined straight into a
    ''' message. Any count of 1 or less, including 0 and negatives, gives the singular form.
    ''' </summary>
    Private Function GetCavityString(ByVal NumberofCavities As Integer) As String
        If NumberofCavities > 1 Then
            GetCavityString = " cavities "
        Else
            GetCavityString = " cavity "
        End If
    End Function
    Private Function GetPointString(ByVal NumberofCavities As Integer) As String
        If NumberofCavities > 1 Then
            GetPointString = " points "
        Else
            GetPointString = " point "
        End If
    End Function
    Private Function GetIsAreString(ByVal NumberofCavities As Integer) As String
        If NumberofCavities > 1 Then
            GetIsAreString = " are "
        Else
            GetIsAreString = " is "
        End If
    End Function

    ''' <summary>
    ''' Returns the feature name unchanged.
    ''' </summary>
    Private Function getCavityName(ByVal CavityFeatureName As String) As String
        getCavityName = CavityFeatureName
    End Function

    'This function will transform all the ccavityist center point to the drawing final location
    Private Sub TransformCavityPointsToDrawing(ByRef oCavityList As CCavityList, ByVal oTransform As MathTransform)

        ' The counter is Short, so a list holding more than 32767 cavities would overflow the
        ' loop.
        Dim i As Short

        Dim oPt As MathPoint

        ' The list is indexed from 1 to getCount, inclusive.
        For i = 1 To oCavityList.getCount

            ' Lets the UI process pending messages between cavities.
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()

            ' A cavity that is already flagged keeps its flag and is transformed. Any other cavity
            ' is flagged and transformed only when DimAllCavity is set. A cavity in neither case
            ' keeps its model-space centre point.
            If oCavityList.getIsDimensionedFromThisCav(i) Then

                oCavityList.setIsDimensionedFromThisCavity(i, True)

                oPt = oCavityList.getCenterPoint(i)
                ' MultiplyTransform returns a new point, so the result has to be written back with
                ' setCenterPoint.
                oPt = oPt.MultiplyTransform(oTransform)
                oCavityList.setCenterPoint(i, oPt)

            ElseIf DrawingSetting.DimAllCavity Then

                oCavityList.setIsDimensionedFromThisCavity(i, True)

                oPt = oCavityList.getCenterPoint(i)
                oPt = oPt.MultiplyTransform(oTransform)
                oCavityList.setCenterPoint(i, oPt)

            End If

        Next
        oPt = Nothing

    End Sub

    '+++ START : ProjPlane
    'this may or may not have to move into the ccavitydata class.
    Public Function GetManifoldAxisInDrawingView(ByVal oApp As SldWorks, _
                                                 ByVal oTransform As MathTransform, _
                                                 ByVal oViewName As String, ByRef XDir As Short, ByRef YDir As Short)

        '+++ Determining the direction of the manifold.
        Dim ManifoldVariables As New VESTReadCavityData965.Extensions.classes.LayoutVariables(Nothing, Nothing)
        Dim dpoint() As Double
        ReDim dpoint(2)
        Dim oPt1 As MathPoint, oPt2 As MathPoint

        ' Each view letter from A to F reads its own origin setting, which picks a unit-component
        ' direction vector. For example, view "B" with setting "4" gives (1, -1, 0). An unknown
        ' view name or setting leaves the vector at (0, 0, 0), which later yields XDir = YDir = 0.
        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("A") Then
            Select Case ManifoldVariables.ManifoldOriginTopView
                Case "1" : dpoint(0) = 1.0 : dpoint(1) = 0.0 : dpoint(2) = -1.0
                Case "4" : dpoint(0) = 1.0 : dpoint(1) = 0.0 : dpoint(2) = 1.0
                Case "3" : dpoint(0) = -1.0 : dpoint(1) = 0.0 : dpoint(2) = 1.0
                Case "2" : dpoint(0) = -1.0 : dpoint(1) = 0.0 : dpoint(2) = -1.0
            End Select
        End If

        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("B") Then
            Select Case ManifoldVariables.ManifoldOriginFrontView
                Case "1" : dpoint(0) = 1.0 : dpoint(1) = 1.0 : dpoint(2) = 0.0
                Case "4" : dpoint(0) = 1.0 : dpoint(1) = -1.0 : dpoint(2) = 0.0
                Case "3" : dpoint(0) = -1.0 : dpoint(1) = -1.0 : dpoint(2) = 0.0
                Case "2" : dpoint(0) = -1.0 : dpoint(1) = 1.0 : dpoint(2) = 0.0
            End Select
        End If

        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("C") Then
            Select Case ManifoldVariables.ManifoldOriginBottomView
                Case "1" : dpoint(0) = 1.0 : dpoint(1) = 0.0 : dpoint(2) = 1.0
                Case "4" : dpoint(0) = 1.0 : dpoint(1) = 0.0 : dpoint(2) = -1.0
                Case "3" : dpoint(0) = -1.0 : dpoint(1) = 0.0 : dpoint(2) = -1.0
                Case "2" : dpoint(0) = -1.0 : dpoint(1) = 0.0 : dpoint(2) = 1.0
            End Select
        End If

        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("D") Then
            Select Case ManifoldVariables.ManifoldOriginLeftView
                Case "1" : dpoint(0) = 0.0 : dpoint(1) = 1.0 : dpoint(2) = 1.0
                Case "4" : dpoint(0) = 0.0 : dpoint(1) = -1.0 : dpoint(2) = 1.0
                Case "3" : dpoint(0) = 0.0 : dpoint(1) = -1.0 : dpoint(2) = -1.0
                Case "2" : dpoint(0) = 0.0 : dpoint(1) = 1.0 : dpoint(2) = -1.0
            End Select
        End If

        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("E") Then
            Select Case ManifoldVariables.ManifoldOriginRightView
                Case "1" : dpoint(0) = 0.0 : dpoint(1) = 1.0 : dpoint(2) = -1.0
                Case "4" : dpoint(0) = 0.0 : dpoint(1) = -1.0 : dpoint(2) = -1.0
                Case "3" : dpoint(0) = 0.0 : dpoint(1) = -1.0 : dpoint(2) = 1.0
                Case "2" : dpoint(0) = 0.0 : dpoint(1) = 1.0 : dpoint(2) = 1.0
            End Select
        End If

        If CommonFunctions.UCaseN(oViewName) = CommonFunctions.UCaseN("F") Then
            Select Case ManifoldVariables.ManifoldOriginRearView
                Case "1" : dpoint(0) = -1.0 : dpoint(1) = 1.0 : dpoint(2) = 0.0
                Case "4" : dpoint(0) = -1.0 : dpoint(1) = -1.0 : dpoint(2) = 0.0
                Case "3" : dpoint(0) = 1.0 : dpoint(1) = -1.0 : dpoint(2) = 0.0
                Case "2" : dpoint(0) = 1.0 : dpoint(1) = 1.0 : dpoint(2) = 0.0
            End Select
        End If

        'transform the points so that it does the translation and rotation.
        oPt1 = SWMathUtil.CreatePoint(dpoint)
        ' Transforming the vector applies rotation, scale and translation together.
        oPt1 = oPt1.MultiplyTransform(oTransform)

        ' The origin is transformed too. Subtracting it from the vector's image cancels the
        ' translation, leaving only the rotated and scaled direction.
        dpoint(0) = 0.0 : dpoint(1) = 0.0 : dpoint(2) = 0.0
        oPt2 = SWMathUtil.CreatePoint(dpoint)
        oPt2 = oPt2.MultiplyTransform(oTransform)

        ' ArrayData(12) is the transform's scale factor, so dividing by it removes scaling.
        ' Assigning to Short rounds each component to a whole number. For example, with no
        ' rotation, (1, -1, 0) gives XDir = 1 and YDir = -1. A zero scale would overflow the
        ' conversion, and nothing here catches that.
        XDir = (oPt1.ArrayData(0) - oPt2.ArrayData(0)) / oTransform.ArrayData(12)
        YDir = (oPt1.ArrayData(1) - oPt2.ArrayData(1)) / oTransform.ArrayData(12)

        oPt1 = Nothing : oPt2 = Nothing
        ManifoldVariables = Nothing

    End Function
    '--- END : ProjPlane

    'This function will store all the location into manifoldbox based on the BM boundary box information.
    Private Function GetNextPointInBlock(ByRef oPt1 As MathPoint, ByRef oPt2 As MathPoint, ByRef oOrigin As MathPoint, _
                                         ByRef vManifoldBox As Object, _
                                         ByVal dScale As Double) As MathPoint
        Dim dpoint() As Double
        Dim oPt As MathPoint

        Dim oUtility As New VESTReadCavityData965.Extensions.classes.Utility
        ReDim dpoint(2)

        ' The tests look for a difference between the two points that, multiplied by dScale, is +1
        ' or -1 along one axis. A positive step reads box element 3, 4 or 5, and a negative step
        ' reads element 0, 1 or 2. The other two coordinates come from oOrigin. For example, an x
        ' difference of 0.5 with dScale 2 gives 1, so the result is (vManifoldBox(3), origin y,
        ' origin z). The first test that matches wins. If none match, dpoint stays at zeros.
        If oUtility.IsTendsToZero((oPt1.ArrayData(0) - oPt2.ArrayData(0)) * dScale - 1) = True Then

            dpoint(0) = vManifoldBox(3)
            dpoint(1) = oOrigin.ArrayData(1)
            dpoint(2) = oOrigin.ArrayData(2)

        ElseIf oUtility.IsTendsToZero((oPt1.ArrayData(0) - oPt2.ArrayData(0)) * dScale + 1) = True Then

            dpoint(0) = vManifoldBox(0)
            dpoint(1) = oOrigin.ArrayData(1)
            dpoint(2) = oOrigin.ArrayData(2)

        ElseIf oUtility.IsTendsToZero((oPt1.ArrayData(1) - oPt2.ArrayData(1)) * dScale - 1) = True Then

            dpoint(0) = oOrigin.ArrayData(0)
            dpoint(1) = vManifoldBox(4)
            dpoint(2) = oOrigin.ArrayData(2)

        ElseIf oUtility.IsTendsToZero((oPt1.ArrayData(1) - oPt2.ArrayData(1)) * dScale + 1) = True Then

            dpoint(0) = oOrigin.ArrayData(0)
            dpoint(1) = vManifoldBox(1)
            dpoint(2) = oOrigin.ArrayData(2)

        ElseIf oUtility.IsTendsToZero((oPt1.ArrayData(2) - oPt2.ArrayData(2)) * dScale - 1) = True Then

            dpoint(0) = oOrigin.ArrayData(0)
            dpoint(1) = oOrigin.ArrayData(1)
            dpoint(2) = vManifoldBox(5)

        ElseIf oUtility.IsTendsToZero((oPt1.ArrayData(2) - oPt2.ArrayData(2)) * dScale + 1) = True Then

            dpoint(0) = oOrigin.ArrayData(0)
            dpoint(1) = oOrigin.ArrayData(1)
            dpoint(2) = vManifoldBox(2)

        End If

        ' The point is built from model-space box and origin values, and no transform is applied
        ' here.
        oPt = SWMathUtil.CreatePoint(dpoint)

        oUtility = Nothing

        Return oPt

    End Function

#End Region


End Class
