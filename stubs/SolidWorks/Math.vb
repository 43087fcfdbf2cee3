' Stand-in for the CAD system's API: the math objects (MathUtility, MathPoint, MathVector, MathTransform).
' A transform's ArrayData is 16 doubles: rotation rows 0..8 (images of the model x, y, z axes), translation
' 9..11, scale 12, then 3 unused. A point maps as p·R·scale + T, a vector as v·R·scale.

Namespace SolidWorks.Interop.sldworks

    Public Interface IMathPoint
        Property ArrayData As Object
        Function MultiplyTransform(ByVal transform As MathTransform) As MathPoint
    End Interface

    Public Interface IMathTransform
        ReadOnly Property ArrayData As Object
    End Interface

    Public Class MathUtility

        Friend Sub New()
        End Sub

        Public Function CreatePoint(ByVal arrayData As Object) As MathPoint
            Return New MathPoint(ToTriple(arrayData))
        End Function

        Public Function CreateVector(ByVal arrayData As Object) As MathVector
            Return New MathVector(ToTriple(arrayData))
        End Function

        Friend Shared Function ToTriple(ByVal data As Object) As Double()
            Dim v(2) As Double
            Dim i As Integer = 0
            For Each o As Object In CType(data, System.Collections.IEnumerable)
                If i > 2 Then Exit For
                v(i) = CDbl(o)
                i += 1
            Next
            Return v
        End Function

    End Class

    Public Class MathPoint
        Implements IMathPoint

        Private p As Double()

        Friend Sub New(ByVal data As Double())
            p = data
        End Sub

        ' A fresh Double array of 3 (x, y, z).
        Public Property ArrayData As Object Implements IMathPoint.ArrayData
            Get
                Return p.Clone()
            End Get
            Set(ByVal value As Object)
                p = MathUtility.ToTriple(value)
            End Set
        End Property

        Public Function MultiplyTransform(ByVal transform As MathTransform) As MathPoint Implements IMathPoint.MultiplyTransform
            Return New MathPoint(transform.Map(p, True))
        End Function

        Public Function AddVector(ByVal vector As MathVector) As MathPoint
            Dim v As Double() = vector.Data
            Return New MathPoint(New Double() {p(0) + v(0), p(1) + v(1), p(2) + v(2)})
        End Function

    End Class

    Public Class MathVector

        Friend ReadOnly Data As Double()

        Friend Sub New(ByVal v As Double())
            Data = v
        End Sub

        ''' <summary>
        ''' This ArrayData can only be read in this stub; in SolidWorks a vector's ArrayData can
        ''' also be set.
        ''' </summary>
        Public ReadOnly Property ArrayData As Object
            Get
                Return Data.Clone()
            End Get
        End Property

        Public Function MultiplyTransform(ByVal transform As MathTransform) As MathVector
            Return New MathVector(transform.Map(Data, False))
        End Function

        Public Function Normalise() As MathVector
            Dim l As Double = Math.Sqrt(Data(0) * Data(0) + Data(1) * Data(1) + Data(2) * Data(2))
            If l = 0 Then Return New MathVector(CType(Data.Clone(), Double()))
            Return New MathVector(New Double() {Data(0) / l, Data(1) / l, Data(2) / l})
        End Function

        Public Function Cross(ByVal other As MathVector) As MathVector
            Dim a As Double() = Data, b As Double() = other.Data
            Return New MathVector(New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)})
        End Function

        Public Function Scale(ByVal factor As Double) As MathVector
            Return New MathVector(New Double() {Data(0) * factor, Data(1) * factor, Data(2) * factor})
        End Function

    End Class

    Public Class MathTransform
        Implements IMathTransform

        Private ReadOnly d(15) As Double

        Friend Sub New(ByVal rotation As Double(), ByVal translation As Double(), ByVal scale As Double)
            Array.Copy(rotation, d, 9)
            Array.Copy(translation, 0, d, 9, 3)
            d(12) = scale
        End Sub

        ''' <summary>
        ''' This ArrayData can only be read in this stub; in SolidWorks a transform's ArrayData can
        ''' also be set, so a caller cannot change the transform through it here.
        ''' </summary>
        Public ReadOnly Property ArrayData As Object Implements IMathTransform.ArrayData
            Get
                Return d.Clone()
            End Get
        End Property

        Public Function Inverse() As MathTransform
            Dim r As Double() = d
            Dim det As Double = r(0) * (r(4) * r(8) - r(5) * r(7)) - r(1) * (r(3) * r(8) - r(5) * r(6)) + r(2) * (r(3) * r(7) - r(4) * r(6))
            Dim inv As Double() = {
                (r(4) * r(8) - r(5) * r(7)) / det, (r(2) * r(7) - r(1) * r(8)) / det, (r(1) * r(5) - r(2) * r(4)) / det,
                (r(5) * r(6) - r(3) * r(8)) / det, (r(0) * r(8) - r(2) * r(6)) / det, (r(2) * r(3) - r(0) * r(5)) / det,
                (r(3) * r(7) - r(4) * r(6)) / det, (r(1) * r(6) - r(0) * r(7)) / det, (r(0) * r(4) - r(1) * r(3)) / det}
            Dim s As Double = 1 / d(12)
            Dim t(2) As Double
            For j As Integer = 0 To 2
                t(j) = -(d(9) * inv(j) + d(10) * inv(3 + j) + d(11) * inv(6 + j)) * s
            Next
            Return New MathTransform(inv, t, s)
        End Function

        Public Function IInverse() As MathTransform
            Return Inverse()
        End Function

        ' p·R·scale, plus T for a point.
        Friend Function Map(ByVal p As Double(), ByVal isPoint As Boolean) As Double()
            Dim r(2) As Double
            For j As Integer = 0 To 2
                r(j) = (p(0) * d(j) + p(1) * d(3 + j) + p(2) * d(6 + j)) * d(12)
                If isPoint Then r(j) += d(9 + j)
            Next
            Return r
        End Function

    End Class

End Namespace
