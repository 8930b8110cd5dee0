' Stand-in for UPLib's geometry types (UPLib can't be had): vectors, planes, boxes and helpers.
Public Structure Vector
    Public X As Single
    Public Y As Single
    Public Z As Single

    Public Sub New(x As Single, y As Single, z As Single)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Public Shared Operator +(a As Vector, b As Vector) As Vector
        Return New Vector(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator

    Public Shared Operator -(a As Vector, b As Vector) As Vector
        Return New Vector(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator

    Public Shared Operator *(a As Vector, s As Single) As Vector
        Return New Vector(a.X * s, a.Y * s, a.Z * s)
    End Operator

    Public Shared Operator /(a As Vector, s As Single) As Vector
        Return New Vector(a.X / s, a.Y / s, a.Z / s)
    End Operator

    Public Shared Function Dot(a As Vector, b As Vector) As Single
        Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Function
End Structure

Public Structure Plane
    Public X As Single
    Public Y As Single
    Public Z As Single
    Public W As Single

    ' >= 0 in front
    Public Function Dot(p As Vector) As Single
        Return Vector.Dot(New Vector(X, Y, Z), p) - W
    End Function
End Structure

' A new box is empty (IsValid 0): its first Extend sets it, and it extends nothing.
Public Structure BoundingBox
    Public Min As Vector
    Public Max As Vector
    Public IsValid As Byte

    Public Sub Extend(p As Vector)
        Extend(New BoundingBox With {.Min = p, .Max = p, .IsValid = 1})
    End Sub

    Public Sub Extend(box As BoundingBox)
        If box.IsValid = 0 Then Return
        If IsValid = 0 Then
            Min = box.Min
            Max = box.Max
            IsValid = 1
        Else
            Min = New Vector(Math.Min(Min.X, box.Min.X), Math.Min(Min.Y, box.Min.Y), Math.Min(Min.Z, box.Min.Z))
            Max = New Vector(Math.Max(Max.X, box.Max.X), Math.Max(Max.Y, box.Max.Y), Math.Max(Max.Z, box.Max.Z))
        End If
    End Sub
End Structure

Public NotInheritable Class Utils
    Public Shared Function NumToStr(value As Single) As String
        Return value.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Sub Swap(Of T)(ByRef a As T, ByRef b As T)
        Dim c As T = a
        a = b
        b = c
    End Sub
End Class
