' Stand-in for the companion drawing-generator library (VESTDrawingGenerator965): the dimensioning settings
' (SettingFields), their per-user storage (Settings: an XML file JalmeTia\DrawingSettings.xml under the user's
' application-data folder), the shared enums (CommonEnumsAndFunctions) and the drawing options dialog
' (DrawingGenerator.MDToolsDrawingSettings). Names the add-in only imports are declared empty.

Namespace VESTDrawingGenerator965.CommonEnumsAndFunctions

    ''' <summary>X-dimension text side: Top = 1 (text above), Bottom = 2 (below), BothSides = 0 (split).</summary>
    Public Enum VerticalDimPositionEnum
        BothSides = 0 : Top = 1 : Bottom = 2
    End Enum

    ''' <summary>Y-dimension text side: Left = 1, Right = 2, BothSides = 0.</summary>
    Public Enum HorizontalDimPositionEnum
        BothSides = 0 : Left = 1 : Right = 2
    End Enum

    Public Enum DimensionTypeEnum
        DimensionCavities = 0
        DimensionFromDefaultOrigin = 1
    End Enum

    Public Module MClearDimensions
    End Module
    Public Module MViewLayoutCheck
    End Module
    Public Module MMachiningAtts
    End Module
    Public Module MFileOperations
        Public Class Variables
        End Class
    End Module

End Namespace

Namespace VESTDrawingGenerator965

    Public Module MSketchFunctions
    End Module
    Public Module MFileOperations
    End Module
    Public Module CommonFunctions
    End Module
    Public Class CLayoutVariables
    End Class
    Public Class CLFrontView
    End Class
    Public Class CLTopView
    End Class
    Public Class CLSideView
    End Class
    Public Class CGASideSealView
    End Class
    Public Class COtherView
    End Class

    ''' <summary>Dimensioning settings; a new instance holds the defaults.</summary>
    Public Class SettingFields
        Public DimAllCavity As Boolean = False
        Public DimTextOffset As Double = 0.2      ' inches
        Public DimTextOffsetMM As Double = 5      ' millimetres
        Public DimensioningOption As CommonEnumsAndFunctions.DimensionTypeEnum = CommonEnumsAndFunctions.DimensionTypeEnum.DimensionCavities
        Public FaceTop_Xdim, FaceFront_Xdim, FaceBottom_Xdim, FaceLeft_Xdim, FaceRight_Xdim, FaceBack_Xdim As CommonEnumsAndFunctions.VerticalDimPositionEnum
        Public FaceTop_Ydim, FaceFront_Ydim, FaceBottom_Ydim, FaceLeft_Ydim, FaceRight_Ydim, FaceBack_Ydim As CommonEnumsAndFunctions.HorizontalDimPositionEnum
    End Class

    ''' <summary>Loads and saves SettingFields in the user's application-data folder.</summary>
    Public Class Settings
        Friend Shared ReadOnly Property FilePath As String
            Get
                Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalmeTia", "DrawingSettings.xml")
            End Get
        End Property

        Public Function GetSettings() As SettingFields
            Dim s As New SettingFields
            If Not IO.File.Exists(FilePath) Then Return s
            Dim root As Xml.Linq.XElement = Xml.Linq.XElement.Load(FilePath)
            For Each f As Reflection.FieldInfo In GetType(SettingFields).GetFields()
                Dim e As Xml.Linq.XElement = root.Element(f.Name)
                If e Is Nothing Then Continue For
                If f.FieldType.IsEnum Then
                    f.SetValue(s, [Enum].ToObject(f.FieldType, CInt(e.Value)))
                Else
                    f.SetValue(s, Convert.ChangeType(e.Value, f.FieldType, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            Return s
        End Function

        Public Function SaveSettings(ByVal fields As SettingFields) As Boolean
            Dim root As New Xml.Linq.XElement("DrawingSettings")
            For Each f As Reflection.FieldInfo In GetType(SettingFields).GetFields()
                Dim v As Object = f.GetValue(fields)
                If f.FieldType.IsEnum Then v = CInt(v)
                root.Add(New Xml.Linq.XElement(f.Name, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
            Next
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            root.Save(FilePath)
            Return True
        End Function
    End Class

    ''' <summary>Opens the drawing options dialog.</summary>
    Public Class DrawingGenerator
        Public Enum DefaultPage
            pgCavityInspection = 0
        End Enum

        Private ReadOnly app As SldWorks

        Public Sub New(ByVal swApp As SldWorks)
            app = swApp
        End Sub

        ''' <summary>Shows the options dialog modally, owned by the caller's window; OK saves, Cancel does not.
        ''' Controls (by Name): txtDimTextOffset (in the part's unit), chkDimAllCavity, optDimensionCavities,
        ''' optDimensionFromDefaultOrigin, opt{A..F}XBothSides/Top/Bottom, opt{A..F}YBothSides/Left/Right,
        ''' btnOK, btnCancel. Returns True when saved.</summary>
        Public Function MDToolsDrawingSettings(ByVal oPartDoc As ModelDoc2, ByVal page As DefaultPage, ByVal owner As Windows.Forms.IWin32Window, ByVal strOption As String) As Boolean
            Dim isMM As Boolean = New VESTReadCavityData965.Extensions.classes.LayoutVariables(app, oPartDoc).getMDToolsUnitOfMeasurement(app, oPartDoc, True) = swLengthUnit_e.swMM
            Using dlg As New DrawingOptionsForm(New Settings().GetSettings(), isMM)
                Return dlg.ShowDialog(owner) = Windows.Forms.DialogResult.OK
            End Using
        End Function
    End Class

    Friend Class DrawingOptionsForm
        Inherits Windows.Forms.Form

        Private Shared ReadOnly Faces() As String = {"A", "Top", "B", "Front", "C", "Bottom", "D", "Left", "E", "Right", "F", "Back"}
        Private ReadOnly fields As SettingFields
        Private ReadOnly isMM As Boolean
        Private ReadOnly txtOffset As New Windows.Forms.TextBox With {.Name = "txtDimTextOffset"}
        Private ReadOnly chkAll As New Windows.Forms.CheckBox With {.Name = "chkDimAllCavity", .Text = "Dimension All Cavities", .AutoSize = True}

        Public Sub New(ByVal s As SettingFields, ByVal mm As Boolean)
            fields = s : isMM = mm
            Name = "DrawingOptions" : Text = "Drawing Options"
            FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
            MinimizeBox = False : MaximizeBox = False : ShowInTaskbar = False
            StartPosition = Windows.Forms.FormStartPosition.CenterParent
            ClientSize = New Drawing.Size(560, 400)

            Controls.Add(New Windows.Forms.Label With {.Text = "Dimension text offset (" & If(mm, "mm", "in") & "):", .Location = New Drawing.Point(12, 15), .AutoSize = True})
            txtOffset.SetBounds(180, 12, 60, 20)
            txtOffset.Text = CStr(If(mm, s.DimTextOffsetMM, s.DimTextOffset))
            Controls.Add(txtOffset)
            chkAll.Location = New Drawing.Point(280, 14) : chkAll.Checked = s.DimAllCavity
            Controls.Add(chkAll)

            Dim grpOpt As New Windows.Forms.GroupBox With {.Name = "grpDimensioningOption", .Text = "Dimensioning", .Bounds = New Drawing.Rectangle(12, 42, 536, 48)}
            AddRadio(grpOpt, "optDimensionCavities", "Dimension cavities", 10, s.DimensioningOption = CommonEnumsAndFunctions.DimensionTypeEnum.DimensionCavities)
            AddRadio(grpOpt, "optDimensionFromDefaultOrigin", "Dimension block from default origin", 200, s.DimensioningOption = CommonEnumsAndFunctions.DimensionTypeEnum.DimensionFromDefaultOrigin)
            Controls.Add(grpOpt)

            For i As Integer = 0 To 5
                Dim L As String = Faces(2 * i), nm As String = Faces(2 * i + 1)
                Dim grp As New Windows.Forms.GroupBox With {.Name = "grpFace" & L, .Text = "Face " & L & " (" & nm & ")", .Bounds = New Drawing.Rectangle(12 + (i Mod 3) * 180, 96 + (i \ 3) * 130, 172, 124)}
                Dim x As Integer = CInt(FieldOf(nm, "X").GetValue(s)), y As Integer = CInt(FieldOf(nm, "Y").GetValue(s))
                Dim gx As New Windows.Forms.GroupBox With {.Text = "X-Dimension", .Bounds = New Drawing.Rectangle(6, 18, 78, 98)}
                AddRadio(gx, "opt" & L & "XBothSides", "Bothsides", 0, x = 0)
                AddRadio(gx, "opt" & L & "XTop", "Top", 1, x = 1)
                AddRadio(gx, "opt" & L & "XBottom", "Bottom", 2, x = 2)
                Dim gy As New Windows.Forms.GroupBox With {.Text = "Y-Dimension", .Bounds = New Drawing.Rectangle(88, 18, 78, 98)}
                AddRadio(gy, "opt" & L & "YBothSides", "Bothsides", 0, y = 0)
                AddRadio(gy, "opt" & L & "YLeft", "Left", 1, y = 1)
                AddRadio(gy, "opt" & L & "YRight", "Right", 2, y = 2)
                grp.Controls.Add(gx) : grp.Controls.Add(gy)
                Controls.Add(grp)
            Next

            Dim ok As New Windows.Forms.Button With {.Name = "btnOK", .Text = "OK", .Bounds = New Drawing.Rectangle(388, 362, 75, 25)}
            Dim cancel As New Windows.Forms.Button With {.Name = "btnCancel", .Text = "Cancel", .Bounds = New Drawing.Rectangle(473, 362, 75, 25), .DialogResult = Windows.Forms.DialogResult.Cancel}
            AddHandler ok.Click, AddressOf OK_Click
            Controls.Add(ok) : Controls.Add(cancel)
            AcceptButton = ok : CancelButton = cancel
        End Sub

        Private Shared Sub AddRadio(ByVal parent As Windows.Forms.Control, ByVal name As String, ByVal text As String, ByVal pos As Integer, ByVal checked As Boolean)
            Dim r As New Windows.Forms.RadioButton With {.Name = name, .Text = text, .AutoSize = True, .Checked = checked}
            r.Location = If(pos > 2, New Drawing.Point(pos, 20), New Drawing.Point(6, 20 + pos * 24))
            parent.Controls.Add(r)
        End Sub

        Private Shared Function FieldOf(ByVal faceName As String, ByVal axis As String) As Reflection.FieldInfo
            Return GetType(SettingFields).GetField("Face" & faceName & "_" & axis & "dim")
        End Function

        Private Function Checked(ByVal name As String) As Boolean
            Dim c() As Windows.Forms.Control = Controls.Find(name, True)
            Return c.Length > 0 AndAlso CType(c(0), Windows.Forms.RadioButton).Checked
        End Function

        Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs)
            If Not IsNumeric(txtOffset.Text) Then
                Windows.Forms.MessageBox.Show(Me, "Please enter a numeric value.", Text)
                Exit Sub
            End If
            If isMM Then fields.DimTextOffsetMM = CDbl(txtOffset.Text) Else fields.DimTextOffset = CDbl(txtOffset.Text)
            fields.DimAllCavity = chkAll.Checked
            fields.DimensioningOption = If(Checked("optDimensionFromDefaultOrigin"), CommonEnumsAndFunctions.DimensionTypeEnum.DimensionFromDefaultOrigin, CommonEnumsAndFunctions.DimensionTypeEnum.DimensionCavities)
            For i As Integer = 0 To 5
                Dim L As String = Faces(2 * i), nm As String = Faces(2 * i + 1)
                Dim x As Integer = If(Checked("opt" & L & "XTop"), 1, If(Checked("opt" & L & "XBottom"), 2, 0))
                Dim y As Integer = If(Checked("opt" & L & "YLeft"), 1, If(Checked("opt" & L & "YRight"), 2, 0))
                FieldOf(nm, "X").SetValue(fields, CType(x, CommonEnumsAndFunctions.VerticalDimPositionEnum))
                FieldOf(nm, "Y").SetValue(fields, CType(y, CommonEnumsAndFunctions.HorizontalDimPositionEnum))
            Next
            Dim st As New Settings
            st.SaveSettings(fields)
            DialogResult = Windows.Forms.DialogResult.OK
        End Sub
    End Class

End Namespace
