' Stand-in for the companion localisation library (VestLocalization): ResManager reads the English strings file
' JalmeTia.Strings.xml (shipped with the add-in, beside the assemblies) and applies its entries to forms.
' File format: <strings><string key="...">text</string>...<control name="ControlName" text="..." tooltip="..."/></strings>
Namespace VestLocalization

    Public Class ResManager
        Private Const FileName As String = "JalmeTia.Strings.xml"
        Private ReadOnly strings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly texts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly tips As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            Dim path As String = Nothing
            For Each dir As String In {IO.Path.GetDirectoryName(GetType(ResManager).Assembly.Location), AppDomain.CurrentDomain.BaseDirectory}
                If dir <> "" AndAlso IO.File.Exists(IO.Path.Combine(dir, FileName)) Then path = IO.Path.Combine(dir, FileName) : Exit For
            Next
            If path IsNot Nothing Then Load(path)
        End Sub

        ''' <summary>Reads the given strings file (another language) instead of the one beside the add-in.</summary>
        Public Sub New(ByVal path As String)
            Load(path)
        End Sub

        Private Sub Load(ByVal path As String)
            Dim root As Xml.Linq.XElement = Xml.Linq.XElement.Load(path)
            For Each e As Xml.Linq.XElement In root.Elements("string")
                strings(CStr(e.Attribute("key"))) = e.Value
            Next
            For Each e As Xml.Linq.XElement In root.Elements("control")
                If e.Attribute("text") IsNot Nothing Then texts(CStr(e.Attribute("name"))) = CStr(e.Attribute("text"))
                If e.Attribute("tooltip") IsNot Nothing Then tips(CStr(e.Attribute("name"))) = CStr(e.Attribute("tooltip"))
            Next
        End Sub

        ''' <summary>The text for a key; the key itself when the file lacks it.</summary>
        Public Function GetString(ByVal key As String) As String
            Dim s As String = Nothing
            If strings.TryGetValue(key, s) Then Return s
            Return key
        End Function

        ''' <summary>Sets the text of every control (nested too) the file names; the caption from a string keyed by it.</summary>
        Public Sub UpdateFromResourceFile(ByVal controls As Windows.Forms.Control.ControlCollection, ByRef caption As String)
            Dim s As String = Nothing
            If caption IsNot Nothing AndAlso strings.TryGetValue(caption, s) Then caption = s
            For Each c As Windows.Forms.Control In controls
                If texts.TryGetValue(c.Name, s) Then c.Text = s
                UpdateFromResourceFile(c.Controls, Nothing)
            Next
        End Sub

        ''' <summary>Sets the tooltip of every control (nested too) the file gives one for.</summary>
        Public Sub UpdateToolTipFromResourseFile(ByVal controls As Windows.Forms.Control.ControlCollection, ByVal toolTip As Windows.Forms.ToolTip)
            Dim s As String = Nothing
            For Each c As Windows.Forms.Control In controls
                If tips.TryGetValue(c.Name, s) Then toolTip.SetToolTip(c, s)
                UpdateToolTipFromResourseFile(c.Controls, toolTip)
            Next
        End Sub
    End Class

    Public Class CLocalization
    End Class

End Namespace
