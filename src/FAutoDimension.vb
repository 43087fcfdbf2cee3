#Region "Namespace Imports"

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTReadCavityData965.Extensions.classes

#End Region

''' <summary>
''' Dialog that adds ordinate dimensions to the cavity features of a drawing, with only one copy
''' open at a time. GetInstance builds the form only while the shared myInstance is empty, and
''' FormClosed clears it again. The constructor accepts only drawing documents for which MAutoDim
''' allows the operation. It then finds the part behind the drawing, reads its length unit, and
''' refuses virtual cavity designs by leaving isInitialised False, so Load closes the form at once.
''' Load reads the saved settings into objSettings and copies them onto the controls. The Create
''' Dimensions button saves the controls, reads the settings again, checks the minimum text
''' offset, and wraps the work in one undo object with some preferences switched off. Depending
''' on DimensioningOption, the work is then handed to CreateViews.DimensionBlock or to CAutoDimImpl.
''' </summary>
Public Class FAutoDimension

#Region "Member Variables"

    ''' <summary>
    ''' Set for any document, so that ShowForm can parent the dialog that Load then closes; used
    ''' for preference toggles, dialog parenting and returning focus to the application window.
    ''' </summary>
    Private SWAppObj As SldWorks
    ''' <summary>
    ''' The drawing that receives the dimensions; it stays Nothing for any other document type.
    ''' </summary>
    Private oDrawingDoc As ModelDoc2
    ''' <summary>
    ''' Part behind the drawing, resolved through LayoutVariables; it is handed to both dimensioning
    ''' paths and to the options dialog.
    ''' </summary>
    Private oPartDoc As ModelDoc2
    ''' <summary>
    ''' Chooses which offset field is shown, checked and converted: swMM uses DimTextOffsetMM, and
    ''' every other unit uses the inch field DimTextOffset.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' Single-instance guard: while it holds a form, GetInstance returns Nothing; FormClosed sets
    ''' it back to Nothing.
    ''' </summary>
    Private Shared myInstance As FAutoDimension
    Private FAccessCode As String
    ''' <summary>
    ''' Loaded in Load and again in the create and options handlers; ApplySettings reads it,
    ''' SaveSettings writes it, and it stays Nothing if GetSettings throws on the first load.
    ''' </summary>
    Private objSettings As WELRITODrawingGenerator965.SettingFields
    ''' <summary>
    ''' Shared by all instances: created lazily in the constructor, replaceable through
    ''' SetResourceManager, and cleared on close, so the next constructor builds a fresh one.
    ''' </summary>
    Private Shared resManager As ResManager
	Private  unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    Private isKeyDown As Boolean = True
    ''' <summary>
    ''' Read by Load to decide whether the form stays open; it is True only after the drawing,
    ''' access and virtual-mode checks have run.
    ''' </summary>
    Private isInitialised As Boolean=False

#End Region

#Region "Other subroutines"

    ''' <summary>
    ''' Builds the controls and localizes them, then validates the application and document; any
    ''' failed check leaves isInitialised False, which makes Load close the form.
    ''' </summary>
    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal AccessCode As String)
        '''''''''
        ''''PURPOSE:
        ''''     Default subroutine that initializes forms and controls
        InitializeComponent()

        ' Created only when none exists, so a manager supplied earlier through SetResourceManager
        ' is kept.
        If resManager Is Nothing Then
            ' RES MANAGER: Create the resource manager object and set the current culture
            resManager = New ResManager()
        End If
        'Update to local language display string from resource file' 
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Tooltips are localized separately from control texts because they live on ToolTip1
        ' rather than on the controls.
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        ' Both references must be present; otherwise no field is set and the form closes on Load.
        If value IsNot Nothing And oDocument IsNot Nothing Then
            ' Only drawing documents go on; a part or assembly leaves oDrawingDoc unset.
            SWAppObj = value
            If oDocument.GetType = swDocumentTypes_e.swDocDRAWING Then
                oDrawingDoc = oDocument
                'CHECK ACCESS
                If MAutoDim.IsOperationAllowed(SWAppObj, AccessCode) Then
                    ' LayoutVariables is used here only to find the associated part and its unit,
                    ' and it is released after the checks.
                    Dim oLayoutVariables As New LayoutVariables(SWAppObj, Nothing)

                    'Get base part or assembly associated with this drawing
                    oPartDoc = oLayoutVariables.GetAssociatedPartDocument(oDrawingDoc)

                    'Get measuremnt units for this document
                    If oPartDoc IsNot Nothing Then
                        ' The unit comes from the part rather than from the drawing, so offsets
                        ' are judged in the part's units.
                        LengthUnit = oLayoutVariables.getMDToolsUnitOfMeasurement(SWAppObj, oPartDoc, True)
                        isInitialised = True
                        FAccessCode = AccessCode
                    End If

                    'warning for Virtual Cavity
                    If oPartDoc Is Nothing Then
                        ' No part behind the drawing: the flag stays False and Load closes the form.
                    ElseIf LayoutVariables.IsVirtualMode(SWAppObj, oPartDoc, False) Then
                        ' Virtual cavity designs are refused with a message, and the flag is
                        ' cleared so that Load closes the dialog.
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportVirtualCavityDesign"), MsgBoxStyle.Information, "MDTools 965")
                        isInitialised = False
                    Else
                        isInitialised = True
                    End If

                    'Release resources
                    oLayoutVariables = Nothing
                Else
                    ' Access refused: the flag stays False and the form closes when it loads.
                    Try
                        isInitialised = False
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a new form only if none is open; a second call while the dialog is open returns
    ''' Nothing, so callers must check the result before calling ShowForm.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal AccessCode As String) As FAutoDimension
        If myInstance Is Nothing Then
            myInstance = New FAutoDimension(value, oDocument, AccessCode)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' If the constructor's checks failed, Close here raises FormClosed, which releases myInstance
    ''' so that a later GetInstance can succeed.
    ''' </summary>
    Private Sub FAutoDimension_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If isInitialised Then

            ' A failure to read the settings is swallowed, which leaves objSettings at its
            ' previous value.
            Try
                Dim objSettingData As New WELRITODrawingGenerator965.Settings
                objSettings = objSettingData.GetSettings()
                objSettingData = Nothing
            Catch ex As Exception

            End Try

            ' Must run after GetSettings, because it copies objSettings into the offset box and
            ' the radio buttons.
            ShowSettings()

            ' Positions the dialog relative to the application window once the controls are
            ' filled.
            CommonFunctions.SetDialogPosition(Me, Me.SWAppObj, False, False)

        Else
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns focus to the application window, disposes the singleton, and drops all document
    ''' references, including the shared resource manager.
    ''' </summary>
    Private Sub FAutoDimension_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Try
            CommonFunctions.SetForegroundWindow(SWAppObj.Frame.GetHWnd)
            myInstance.Dispose()
            myInstance = Nothing
            SWAppObj = Nothing
            oDrawingDoc = Nothing
            oPartDoc = Nothing
            resManager = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' Even if cleanup throws, the guard is cleared so that the command can open a new
            ' dialog later.
            myInstance = Nothing
            GC.Collect()
        End Try


    End Sub

    ''' <summary>
    ''' Shows the form modelessly, owned by the application's main window through its handle;
    ''' SWAppObj must already be set.
    ''' </summary>
    Public Sub ShowForm()
        Show(New SolidWorksWindow(SWAppObj.Frame.GetHWnd()))
    End Sub

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Close()
    End Sub

    Private Sub CmdFaceOrigin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdFaceOrigin.Click
    End Sub

    ''' <summary>
    ''' Copies each face's saved X position (VerticalDimPositionEnum: BothSides, Top or Bottom) and
    ''' Y position (HorizontalDimPositionEnum: BothSides, Left or Right) onto the radio buttons.
    ''' Faces A to F map to Top, Front, Bottom, Left, Right and Back. A value matching none of the
    ''' cases leaves the current choice, which the designer sets to Bothsides.
    ''' </summary>
    Private Sub ApplySettings()

        Try
            Me.CheckDimAllCavities.Checked = objSettings.DimAllCavity

            If objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptAXBothsides.Checked = True
            ElseIf objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptAXTop.Checked = True
            ElseIf objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptAXBottom.Checked = True
            End If

            If objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptAYBothsides.Checked = True
            ElseIf objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptAYLeft.Checked = True
            ElseIf objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptAYRight.Checked = True
            End If

            If objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptBXBothsides.Checked = True
            ElseIf objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptBXTop.Checked = True
            ElseIf objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptBXBottom.Checked = True
            End If

            If objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptBYBothsides.Checked = True
            ElseIf objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptBYLeft.Checked = True
            ElseIf objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptBYRight.Checked = True
            End If

            If objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptCXBothsides.Checked = True
            ElseIf objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptCXTop.Checked = True
            ElseIf objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptCXBottom.Checked = True
            End If

            If objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptCYBothsides.Checked = True
            ElseIf objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptCYLeft.Checked = True
            ElseIf objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptCYRight.Checked = True
            End If

            If objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptDXBothsides.Checked = True
            ElseIf objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptDXTop.Checked = True
            ElseIf objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptDXBottom.Checked = True
            End If

            If objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptDYBothsides.Checked = True
            ElseIf objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptDYLeft.Checked = True
            ElseIf objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptDYRight.Checked = True
            End If

            If objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptEXBothsides.Checked = True
            ElseIf objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptEXTop.Checked = True
            ElseIf objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptEXBottom.Checked = True
            End If

            If objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptEYBothsides.Checked = True
            ElseIf objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptEYLeft.Checked = True
            ElseIf objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptEYRight.Checked = True
            End If

            If objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides Then
                Me.OptFXBothsides.Checked = True
            ElseIf objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top Then
                Me.OptFXTop.Checked = True
            ElseIf objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom Then
                Me.OptFXBottom.Checked = True
            End If

            If objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides Then
                Me.OptFYBothsides.Checked = True
            ElseIf objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left Then
                Me.OptFYLeft.Checked = True
            ElseIf objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right Then
                Me.OptFYRight.Checked = True
            End If
        Catch myException As Exception
            ' On any error, every face falls back to Bothsides on both axes and the all-cavities
            ' option is cleared, so the form still shows a complete choice.
            Err.Clear()
            Me.CheckDimAllCavities.Checked = False
            Me.OptAXBothsides.Checked = True
            Me.OptAYBothsides.Checked = True
            Me.OptBXBothsides.Checked = True
            Me.OptBYBothsides.Checked = True
            Me.OptCXBothsides.Checked = True
            Me.OptCYBothsides.Checked = True
            Me.OptDXBothsides.Checked = True
            Me.OptDYBothsides.Checked = True
            Me.OptEXBothsides.Checked = True
            Me.OptEYBothsides.Checked = True
            Me.OptFXBothsides.Checked = True
            Me.OptFYBothsides.Checked = True
        End Try

    End Sub

    ''' <summary>
    ''' Reverse of ApplySettings: reads the checked radio button of each face into objSettings,
    ''' stores the offset text, and then persists everything. Errors at each stage are swallowed, so
    ''' a failed save leaves the stored settings as they were.
    ''' </summary>
    Private Sub SaveSettings()

        Try
            objSettings.DimAllCavity = Me.CheckDimAllCavities.Checked

            If Me.OptAXBothsides.Checked = True Then
                objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptAXTop.Checked = True Then
                objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptAXBottom.Checked = True Then
                objSettings.FaceTop_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptAYBothsides.Checked = True Then
                objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptAYLeft.Checked = True Then
                objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptAYRight.Checked = True Then
                objSettings.FaceTop_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If

            If Me.OptBXBothsides.Checked = True Then
                objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptBXTop.Checked = True Then
                objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptBXBottom.Checked = True Then
                objSettings.FaceFront_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptBYBothsides.Checked = True Then
                objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptBYLeft.Checked = True Then
                objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptBYRight.Checked = True Then
                objSettings.FaceFront_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If

            If Me.OptCXBothsides.Checked = True Then
                objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptCXTop.Checked = True Then
                objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptCXBottom.Checked = True Then
                objSettings.FaceBottom_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptCYBothsides.Checked = True Then
                objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptCYLeft.Checked = True Then
                objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptCYRight.Checked = True Then
                objSettings.FaceBottom_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If

            If Me.OptDXBothsides.Checked = True Then
                objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptDXTop.Checked = True Then
                objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptDXBottom.Checked = True Then
                objSettings.FaceLeft_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptDYBothsides.Checked = True Then
                objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptDYLeft.Checked = True Then
                objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptDYRight.Checked = True Then
                objSettings.FaceLeft_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If

            If Me.OptEXBothsides.Checked = True Then
                objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptEXTop.Checked = True Then
                objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptEXBottom.Checked = True Then
                objSettings.FaceRight_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptEYBothsides.Checked = True Then
                objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptEYLeft.Checked = True Then
                objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptEYRight.Checked = True Then
                objSettings.FaceRight_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If

            If Me.OptFXBothsides.Checked = True Then
                objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.BothSides
            ElseIf Me.OptFXTop.Checked = True Then
                objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Top
            ElseIf Me.OptFXBottom.Checked = True Then
                objSettings.FaceBack_Xdim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.VerticalDimPositionEnum.Bottom
            End If

            If Me.OptFYBothsides.Checked = True Then
                objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.BothSides
            ElseIf Me.OptFYLeft.Checked = True Then
                objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Left
            ElseIf Me.OptFYRight.Checked = True Then
                objSettings.FaceBack_Ydim = WELRITODrawingGenerator965.CommonEnumsAndFunctions.HorizontalDimPositionEnum.Right
            End If
            Try
                ' The text is converted implicitly into the field of the part's unit, as
                ' ShowSettings shows it; non-numeric text throws, is ignored here, and
                ' the earlier value is kept.
                If LengthUnit = swLengthUnit_e.swMM Then
                    objSettings.DimTextOffsetMM = Me.TextOffSet.Text
                Else
                    objSettings.DimTextOffset = Me.TextOffSet.Text
                End If
            Catch myexception As Exception
            End Try

            ' Persisting is wrapped on its own, so a storage failure does not undo the in-memory
            ' changes made above.
            Try
                Dim objSettingData As New WELRITODrawingGenerator965.Settings()
                objSettingData.SaveSettings(objSettings)
                objSettingData = Nothing
            Catch ex As Exception
                'if any error occured whilr saving data in registry.....
            End Try

        Catch ex As Exception
            'if any error occured whilr saving data in registry.....
        End Try

    End Sub

    ''' <summary>
    ''' Runs the whole dimensioning pass and then closes the dialog, whichever path is taken.
    ''' </summary>
    Private Sub CmdStartAutoDimensioning_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdStartAutoDimensioning.Click

        'Get saved settings and apply for stared auto dimensioning
        Try
            ' The choices on the form are saved first, then the settings are read back, so that
            ' the run and the next dialog use what the user chose here.
            SaveSettings()
            Dim objSettingData As New WELRITODrawingGenerator965.Settings()
            objSettings = objSettingData.GetSettings()
            objSettingData = Nothing
            ShowSettings()
        Catch ex As Exception

        End Try

        ' Minimum offset check per unit: millimetre parts need at least 5 in DimTextOffsetMM, and
        ' others need at least 0.2 in DimTextOffset. For example, 4.5 mm shows the message and
        ' closes the dialog before any change is made to the drawing.
        If LengthUnit = swLengthUnit_e.swMM Then
            If objSettings.DimTextOffsetMM < 5 Then
                MsgBox(resManager.GetString("DimensionOffsetValueCannotBeLessThan") & resManager.GetString("A5") & " " & resManager.GetString("mm"), MsgBoxStyle.OkOnly, "MDTools 965")
                Close()
                Exit Sub
            End If
        Else
            If objSettings.DimTextOffset < 0.2 Then
                MsgBox(resManager.GetString("DimensionOffsetValueCannotBeLessThan") & resManager.GetString("A02") & " " & resManager.GetString("in1"), MsgBoxStyle.OkOnly, "MDTools 965")
                Close()
                Exit Sub
            End If
        End If

        ' Kept separately so that the document toggle saved below can be restored on this
        ' reference at the end.
        Dim orgDrawingDoc As ModelDoc2
        orgDrawingDoc = oDrawingDoc
        Dim OldAutoDimTitlesrMode As Boolean
        Dim bRet As Boolean

        Try
            ' The document's current value for toggle 198 is saved and then switched off for the
            ' run; both paths put the saved value back.
            OldAutoDimTitlesrMode = oDrawingDoc.GetUserPreferenceToggle(198)
            bRet = oDrawingDoc.SetUserPreferenceToggle(198, False)
        Catch ex As Exception
        End Try

        If Not oDrawingDoc Is Nothing Then

            'entering undo area to disable unndo button till dimensioning is complete
            oDrawingDoc.Extension.StartRecordingUndoObject()
            ' During the run, new entities go straight into the database without being displayed
            ' one by one; both paths reverse these two settings afterwards.
            oDrawingDoc.SetDisplayWhenAdded(False)
            oDrawingDoc.SetAddToDB(True)

            oDrawingDoc.ActiveView.SuppressWaitCursorDuringRedraw = False
            ' StartDrawing is paired with EndDrawing in each branch below; called late-bound
            ' through CObj.
            CObj(oDrawingDoc).StartDrawing()

            ' The application-wide prompt for a dimension value is saved in MAutoDim and switched
            ' off, so creating many dimensions raises no input box. Each branch restores it.
            MAutoDim.ToggleInputDimOnCreate = SWAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate)
            SWAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, False)


            If objSettings.DimensioningOption = WELRITODrawingGenerator965.CommonEnumsAndFunctions.DimensionTypeEnum.DimensionFromDefaultOrigin Then
                'Using same commands for DimensionFromDefaultOrigin option also, as it is very similar to DimensionBlocks option.
                Label8.Visible = True
                ' The status text is painted through Refresh and DoEvents before the long blocking
                ' call, which would otherwise keep the label blank.
                LabelStatus2.Visible = False
                LabelStatus1.Text = resManager.GetString("AutoDimensioning")
                Me.Refresh()
                Application.DoEvents()
                Dim objCreateViews As WELRITOCreateViews965.CreateViews
                objCreateViews = New WELRITOCreateViews965.CreateViews(SWAppObj, oDrawingDoc, "1000")
                Dim offset As Double
                ' The API expects metres: 5 mm becomes 5 × 0.001 = 0.005, and 0.2 in becomes 0.2 ×
                ' 0.0254 = 0.00508.
                If LengthUnit = swLengthUnit_e.swMM Then
                    offset = objSettings.DimTextOffsetMM * 0.001
                Else
                    offset = objSettings.DimTextOffset * 0.0254
                End If

                objCreateViews.DimensionBlock(oPartDoc, oDrawingDoc, offset)
                SWAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, MAutoDim.ToggleInputDimOnCreate)

                ' The rebuild, EndDrawing, graphics and flag restores, and closing the undo object
                ' under a localized name make the whole pass a single undo step.
                oDrawingDoc.EditRebuild3()
                CObj(oDrawingDoc).EndDrawing()
                oDrawingDoc.ActiveView.EnableGraphicsUpdate = True
                oDrawingDoc.SetDisplayWhenAdded(True)
                oDrawingDoc.SetAddToDB(False)

                oDrawingDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                oDrawingDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AutoDimension1"))

                ' A second rebuild after the undo object is closed; its errors are ignored.
                Try
                    oDrawingDoc.EditRebuild3()
                Catch ex As Exception
                End Try

                Try
                    ' The document toggle is restored here because Exit Sub skips the shared tail
                    ' at the end of the method.
                    bRet = orgDrawingDoc.SetUserPreferenceToggle(198, OldAutoDimTitlesrMode)
                Catch ex As Exception
                End Try
                orgDrawingDoc = Nothing
                Me.Close()
                Exit Sub
            Else
                ' The buttons are disabled because DoEvents below could otherwise let a second
                ' click start another pass.
                Me.btnConfigOptions.Enabled = False
                Me.CmdStartAutoDimensioning.Enabled = False
                Me.CmdCancel.Enabled = False
                Me.CmdFaceOrigin.Enabled = False

                Label8.Visible = True
                LabelStatus1.Text = resManager.GetString("Readingcavitydata")
                ' The status starts at 0 followed by a localized suffix; CAutoDimImpl receives
                ' this form and can update these labels while it runs.
                LabelStatus2.Text = "0" & resManager.GetString("A9")
                Me.Refresh()
                Application.DoEvents()

                Dim objAutoDim As CAutoDimImpl
                objAutoDim = New CAutoDimImpl(SWAppObj, oDrawingDoc, oPartDoc, LengthUnit, Me)
                ' The engine works from the freshly read settings object, which holds the radio
                ' button states saved above.
                objAutoDim.DrawingSetting = objSettings
                objAutoDim.AutoDimension()
                objAutoDim = Nothing

                Me.CmdStartAutoDimensioning.Enabled = True
                Me.CmdCancel.Enabled = True
                Me.CmdFaceOrigin.Enabled = True
                Me.btnConfigOptions.Enabled = True

                ' Restores the saved prompt toggle, then finishes the undo object the same way as
                ' the other branch.
                SWAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swInputDimValOnCreate, MAutoDim.ToggleInputDimOnCreate)
                If Not oDrawingDoc is Nothing Then
                    oDrawingDoc.EditRebuild3()
                    CObj(oDrawingDoc).EndDrawing()
                    oDrawingDoc.ActiveView.EnableGraphicsUpdate = True
                    oDrawingDoc.SetDisplayWhenAdded(True)
                    oDrawingDoc.SetAddToDB(False)

                    oDrawingDoc.ActiveView.SuppressWaitCursorDuringRedraw = True
                    oDrawingDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AutoDimension1"))
                End If
            End If
        End If

        ' Common tail for the branch above, and for a drawing reference that is Nothing: restores
        ' the document toggle and closes the dialog.
        Try
            bRet = orgDrawingDoc.SetUserPreferenceToggle(198, OldAutoDimTitlesrMode)
        Catch ex As Exception
        End Try
        orgDrawingDoc = Nothing
		Close()
    End Sub

    ''' <summary>
    ''' Called from Load, the create handler and the options button.
    ''' It fills the offset box with the unit's field and then applies the face options, so
    ''' objSettings must be loaded first.
    ''' </summary>
    Private Sub ShowSettings()

        If LengthUnit = swLengthUnit_e.swMM Then
            TextOffSet.Text = CStr(objSettings.DimTextOffsetMM)
        Else
            TextOffSet.Text = CStr(objSettings.DimTextOffset)
        End If
        ApplySettings()
    End Sub

    Private Sub TextOffSet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextOffSet.TextChanged
        ' Every edit of the offset box is checked by the shared numeric validator in MAutoDim.
        MAutoDim.ValidateNumericData(TextOffSet)
    End Sub

    Private Sub TextOffSet_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextOffSet.Enter
        ' Entering the box selects its text, so typing replaces the old offset.
        MAutoDim.selectTextInFormField(TextOffSet)
    End Sub
#End Region

    ''' <summary>
    ''' KeyPreview lets the form see keys first. The key code comes from the shared value stored by
    ''' From_KeyDown, which fires before KeyPress. Return starts dimensioning, Tab moves focus by
    ''' the stored shift state, and Escape cancels.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Keys.Return = CommonFunctions.KeyPressKeyCode Then
            e.Handled = True
            CmdStartAutoDimensioning.PerformClick()
        ElseIf Keys.Tab = CommonFunctions.KeyPressKeyCode Then
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf Keys.Escape = CommonFunctions.KeyPressKeyCode Then
            e.Handled = True
            CmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Stored for From_KeyPress, whose arguments carry only the character and not the key code
        ' or Shift.
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        ' SHIFT-TAB is the same as TAB except for the KeyCode property so
        ' you determine if the TAB key is being used by checking them both
        CommonFunctions.notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Opens the drawing options dialog at the cavity inspection page, owned by this form. The
    ''' choices on the form are saved before it opens, and what it saves is shown on the form after.
    ''' </summary>
    Private Sub btnConfigOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigOptions.Click

        CommonFunctions.SetForegroundWindow(SWAppObj.Frame.GetHWnd)
        SaveSettings()
        Dim dlgGen As New WELRITODrawingGenerator965.DrawingGenerator(SWAppObj)
        dlgGen.MDToolsDrawingSettings(oPartDoc, WELRITODrawingGenerator965.DrawingGenerator.DefaultPage.pgCavityInspection, Me, "")
        dlgGen = Nothing
        objSettings = New WELRITODrawingGenerator965.Settings().GetSettings()
        ShowSettings()

    End Sub

    Private Sub FAutoDimension_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Replaces the shared manager; when called before the constructor, the constructor keeps it
    ''' instead of creating its own, and closing the form clears it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

End Class
