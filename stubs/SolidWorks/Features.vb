' Stand-in for the CAD system's API: the part's feature tree and what hangs off it (Entity, Feature, Sketch,
' SketchPoint, Dimension, BodyFolder, Body2, Face2, Edge, RefPlane, Attribute, AttributeDef, Parameter).
' Lengths are metres (the model file's millimetres are converted on load).

Namespace SolidWorks.Interop.sldworks

    Public Class Entity
        Friend Sub New()
        End Sub
    End Class

    Public Class Feature
        Inherits Entity

        Friend ReadOnly Doc As ModelDoc2
        Friend ReadOnly TypeName As String
        Friend ParentFeature As Feature
        Friend Id As Integer
        Friend Suppressed As Boolean
        Friend ParentNames As String() = New String() {}
        Friend Specific As Object
        Friend ReadOnly SubFeatures As New List(Of Feature)
        Friend ReadOnly Faces As New List(Of Face2)
        Friend ReadOnly Dimensions As New Dictionary(Of String, Dimension)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal doc As ModelDoc2, ByVal typeName As String, ByVal name As String)
            Me.Doc = doc
            Me.TypeName = typeName
            Me.Name = name
        End Sub

        Public Property Name As String

        Public Function GetTypeName() As String
            Return TypeName
        End Function

        Private ReadOnly Property Siblings As List(Of Feature)
            Get
                Return If(ParentFeature Is Nothing, Doc.Features, ParentFeature.SubFeatures)
            End Get
        End Property

        Private Function NextSibling() As Feature
            Dim list As List(Of Feature) = Siblings
            Dim i As Integer = list.IndexOf(Me)
            Return If(i >= 0 AndAlso i + 1 < list.Count, list(i + 1), Nothing)
        End Function

        Public Function GetNextFeature() As Feature
            Return NextSibling()
        End Function

        Public Function GetFirstSubFeature() As Feature
            Return If(SubFeatures.Count > 0, SubFeatures(0), Nothing)
        End Function

        Public Function GetNextSubFeature() As Feature
            If ParentFeature Is Nothing Then Return Nothing
            Return NextSibling()
        End Function

        ' BodyFolder, Attribute or RefPlane; a sketch returns itself.
        Public Overridable Function GetSpecificFeature2() As Object
            Return Specific
        End Function

        Friend Function IsSuppressedInTree() As Boolean
            Dim f As Feature = Me
            While f IsNot Nothing
                If f.Suppressed Then Return True
                f = f.ParentFeature
            End While
            Return False
        End Function

        ' One Boolean per configuration asked for (one when none are named).
        Public Function IsSuppressed2(ByVal opts As Integer, ByVal config_names As Object) As Object
            Dim n As Integer = 1
            If config_names IsNot Nothing AndAlso TypeOf config_names Is Array Then n = Math.Max(1, CType(config_names, Array).Length)
            Dim r(n - 1) As Object
            For i As Integer = 0 To n - 1
                r(i) = IsSuppressedInTree()
            Next
            Return r
        End Function

        Public Function GetID() As Integer
            Return Id
        End Function

        Public Function GetFaces() As Object
            If Faces.Count = 0 Then Return Nothing
            Return Faces.Cast(Of Object).ToArray()
        End Function

        Public Function GetParents() As Object
            Dim found As New List(Of Object)
            For Each n As String In ParentNames
                Dim f As Feature = Doc.FeatureByName(n)
                If f IsNot Nothing Then found.Add(f)
            Next
            If found.Count = 0 Then Return Nothing
            Return found.ToArray()
        End Function

        ' A named dimension such as "D1" (or "D1@Sketch1").
        Public Function Parameter(ByVal name As String) As Dimension
            Dim key As String = name.Split("@"c)(0)
            Dim d As Dimension = Nothing
            Dimensions.TryGetValue(key, d)
            Return d
        End Function

        ''' <summary>
        ''' The mark argument is ignored here; in SolidWorks the selection carries the mark value.
        ''' </summary>
        Public Function Select2(ByVal append As Boolean, ByVal mark As Object) As Boolean
            If Not append Then Doc.ClearSelection2(True)
            Doc.Selection.Add(New SelItem("FEATURE", Me, Nothing, 0, 0, Nothing))
            Return True
        End Function

        Friend Sub Remove()
            Siblings.Remove(Me)
        End Sub

    End Class

    Public Class Sketch
        Inherits Feature

        Friend ReadOnly Points As New List(Of SketchPoint)

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String)
            MyBase.New(doc, "ProfileFeature", name)
        End Sub

        ''' <summary>
        ''' One object serves as both feature and sketch here, so code that treats a feature as its
        ''' sketch works in this stub but not in SolidWorks, where the two are separate objects.
        ''' </summary>
        Public Overrides Function GetSpecificFeature2() As Object
            Return Me
        End Function

        Public Function GetSketchPoints2() As Object
            Return Points.Cast(Of Object).ToArray()
        End Function

    End Class

    ' Model-space position in metres.
    Public Class SketchPoint
        ''' <summary>
        ''' These coordinates are in model space here, while SolidWorks gives a sketch point's X, Y
        ''' and Z in the sketch's own coordinate system.
        ''' </summary>
        Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    Public Class Dimension
        Friend SystemValue As Double

        Friend Sub New(ByVal value As Double)
            SystemValue = value
        End Sub

        ''' <summary>
        ''' This stub returns one value whatever configurations are named; SolidWorks returns one
        ''' value per configuration asked for.
        ''' </summary>
        Public Function GetSystemValue3(ByVal whichConfigurations As Integer, ByVal config_names As Object) As Object
            Return New Double() {SystemValue}
        End Function
    End Class

    Public Class BodyFolder
        Friend ReadOnly Bodies As New List(Of Body2)

        Friend Sub New()
        End Sub

        Public Function GetBodies() As Object
            If Bodies.Count = 0 Then Return Nothing
            Return Bodies.Cast(Of Object).ToArray()
        End Function
    End Class

    Public Class Body2
        ' xmin, ymin, zmin, xmax, ymax, zmax in metres.
        Friend ReadOnly Box As Double()

        Friend Sub New(ByVal box As Double())
            Me.Box = box
        End Sub

        Public Function GetBodyBox() As Object
            Return Box.Clone()
        End Function
    End Class

    Public Class Face2
        Private ReadOnly normalVector As Double()
        Private ReadOnly edges As New List(Of Edge)

        Friend Sub New(ByVal normal As Double(), ByVal edgeCount As Integer)
            normalVector = normal
            ' Each face gets edges of its own, so no edge is shared between faces, unlike a solid
            ' body in SolidWorks, where an edge bounds two faces.
            For i As Integer = 1 To edgeCount
                edges.Add(New Edge())
            Next
        End Sub

        Public ReadOnly Property Normal As Object
            Get
                Return normalVector.Clone()
            End Get
        End Property

        Public Function GetEdges() As Object
            Return edges.Cast(Of Object).ToArray()
        End Function
    End Class

    ' Display keeps the edge's highlight state in the three public properties.
    Public Class Edge
        Friend Sub New()
        End Sub

        Public Property HighlightStyle As Integer
        Public Property HighlightColor As Double() = New Double() {0, 0, 0}
        Public Property IsHighlighted As Boolean

        Public Sub Display(ByVal style As Integer, ByVal r As Double, ByVal g As Double, ByVal b As Double, ByVal onFlag As Boolean)
            HighlightStyle = style
            HighlightColor = New Double() {r, g, b}
            IsHighlighted = onFlag
        End Sub
    End Class

    Public Class RefPlane
        Private ReadOnly normalVector As Double()

        Friend Sub New(ByVal normal As Double())
            normalVector = normal
        End Sub

        ' Nine values; 6..8 are the plane's normal (0..5 are not kept by this stand-in and read 0).
        Public Function GetRefPlaneParams() As Object
            Dim r(8) As Double
            Array.Copy(normalVector, 0, r, 6, 3)
            Return r
        End Function
    End Class

    Public Class Attribute
        Friend ReadOnly OwnerFeature As Feature
        Friend ReadOnly Params As New List(Of Parameter)

        Friend Sub New(ByVal owner As Feature)
            OwnerFeature = owner
        End Sub

        Public Function GetParameter(ByVal name As String) As Parameter
            Return Params.Find(Function(p) String.Equals(p.ParamName, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' Removes the attribute's feature from the tree.
        Public Function Delete(ByVal confirm As Boolean) As Boolean
            OwnerFeature.Remove()
            Return True
        End Function
    End Class

    Public Class Parameter
        Friend ReadOnly ParamName As String
        Private value As String

        Friend Sub New(ByVal name As String, ByVal value As String)
            ParamName = name
            Me.value = value
        End Sub

        Public Function GetStringValue() As String
            Return value
        End Function

        ''' <summary>
        ''' The configuration arguments are ignored in this stub: one value serves every
        ''' configuration.
        ''' </summary>
        Public Function SetStringValue2(ByVal stringValue As String, ByVal configurationOption As Integer, ByVal configurationName As String) As Boolean
            value = stringValue
            Return True
        End Function
    End Class

    Public Class AttributeDef
        Private ReadOnly paramNames As New List(Of String)
        Private registered As Boolean

        Friend Sub New()
        End Sub

        Public Function AddParameter(ByVal nameIn As String, ByVal type As Integer, ByVal defaultValue As Double, ByVal options As Integer) As Boolean
            If paramNames.Contains(nameIn, StringComparer.OrdinalIgnoreCase) Then Return False
            paramNames.Add(nameIn)
            Return True
        End Function

        Public Function Register() As Boolean
            registered = True
            Return True
        End Function

        ' Makes a new "Attribute" feature carrying the defined parameters: on the part when the owner is the
        ' document, as a sub-feature when it is a feature. Nothing before Register or when the name is taken.
        Public Function CreateInstance5(ByVal ownerDoc As Object, ByVal ownerObj As Object, ByVal nameIn As String, ByVal options As Integer, ByVal configurationOption As Integer) As Attribute
            Dim doc As ModelDoc2 = TryCast(ownerDoc, ModelDoc2)
            If Not registered OrElse doc Is Nothing OrElse doc.FeatureByName(nameIn) IsNot Nothing Then Return Nothing
            Dim parent As Feature = TryCast(ownerObj, Feature)
            If parent Is Nothing AndAlso Not TypeOf ownerObj Is ModelDoc2 Then Return Nothing
            Dim f As New Feature(If(parent Is Nothing, CType(ownerObj, ModelDoc2), parent.Doc), "Attribute", nameIn)
            f.Id = f.Doc.NewFeatureId()
            Dim a As New Attribute(f)
            For Each p As String In paramNames
                a.Params.Add(New Parameter(p, ""))
            Next
            f.Specific = a
            If parent Is Nothing Then
                f.Doc.Features.Add(f)
            Else
                f.ParentFeature = parent
                parent.SubFeatures.Add(f)
            End If
            Return a
        End Function
    End Class

End Namespace
