' Stand-in for the CAD system's API: the application object (SldWorks) and its main window (Frame).
' Entry point for hosts and tests: New SldWorks(), then OpenModelFile(path), which loads the XML model file
' (part + drawing) and makes the drawing the active document.

Namespace SolidWorks.Interop.sldworks

    Public Class SldWorks
        Inherits UserPreferences

        Private ReadOnly frameWindow As New Frame()
        Private ReadOnly mathUtil As New MathUtility()
        Private ReadOnly filters As New List(Of Integer)
        Private applyFilter As Boolean
        Private activeDocument As ModelDoc2

        Public Sub New()
        End Sub

        ' Loads the model file; the drawing becomes the active document and is returned (Nothing, with the
        ' part active, when the file has no drawing).
        Public Function OpenModelFile(ByVal path As String) As DrawingDoc
            Return ModelFile.Load(Me, path)
        End Function

        Friend Sub SetActiveDoc(ByVal doc As ModelDoc2)
            activeDocument = doc
        End Sub

        Public ReadOnly Property ActiveDoc As Object
            Get
                Return activeDocument
            End Get
        End Property

        Public Function GetMathUtility() As MathUtility
            Return mathUtil
        End Function

        ' A snapshot (Integer array) of the selection types whose filter is on.
        Public Function GetSelectionFilters() As Object
            Return filters.ToArray()
        End Function

        ' Switches the filters of the given types (a snapshot or an Integer array) on or off.
        Public Sub SetSelectionFilters(ByVal selType As Object, ByVal state As Boolean)
            If selType Is Nothing Then Exit Sub
            For Each o As Object In CType(selType, System.Collections.IEnumerable)
                Dim t As Integer = CInt(o)
                If state Then
                    If Not filters.Contains(t) Then filters.Add(t)
                Else
                    filters.Remove(t)
                End If
            Next
        End Sub

        Public Function GetApplySelectionFilter() As Boolean
            Return applyFilter
        End Function

        Public Sub SetApplySelectionFilter(ByVal state As Boolean)
            applyFilter = state
        End Sub

        ' The main window; its GetHWnd gives the handle of a hidden window owned by this stand-in.
        Public Function Frame() As Object
            Return frameWindow
        End Function

        Public Property FrameState As Integer = swWindowState_e.swWindowRestored

        Public Property FrameLeft As Integer
            Get
                Return frameWindow.Left
            End Get
            Set(ByVal value As Integer)
                frameWindow.Left = value
                frameWindow.Place()
            End Set
        End Property

        Public Property FrameTop As Integer
            Get
                Return frameWindow.Top
            End Get
            Set(ByVal value As Integer)
                frameWindow.Top = value
                frameWindow.Place()
            End Set
        End Property

        Friend ReadOnly Property FrameWindowObject As Frame
            Get
                Return frameWindow
            End Get
        End Property

        Public Function DefineAttribute(ByVal name As String) As AttributeDef
            Return New AttributeDef()
        End Function

    End Class

    Public Class Frame

        Friend Left As Integer
        Friend Top As Integer
        Friend Width As Integer = 1280
        Friend Height As Integer = 800
        Private window As System.Windows.Forms.Form

        Friend Sub New()
        End Sub

        ' The window is made on first use and stays hidden; Form.Show(owner) accepts its handle.
        Public Function GetHWnd() As Integer
            If window Is Nothing Then
                window = New System.Windows.Forms.Form() With {
                    .Text = "CAD stand-in", .ShowInTaskbar = False,
                    .StartPosition = System.Windows.Forms.FormStartPosition.Manual}
                Place()
            End If
            Return CInt(window.Handle.ToInt64())
        End Function

        Friend Sub Place()
            If window IsNot Nothing Then window.Bounds = New System.Drawing.Rectangle(Left, Top, Width, Height)
        End Sub

    End Class

End Namespace
