' Stand-in for UPLib's OBJ reader (UPLib can't be had): the vertices, texture coordinates and
' faces of a Wavefront OBJ file.
Public Structure UV
    Public U As Single
    Public V As Single
End Structure

Public Class OBJVertex
    Public iVert As Integer ' 0-based, into Verts
    Public iUV As Integer ' 0-based, into UVs
End Class

Public Class OBJPolygon
    Public Verts As New List(Of OBJVertex)
    Public Material As String ' the usemtl in force
End Class

Public Class OBJ
    Public Verts As New List(Of Vector)
    Public UVs As New List(Of UV)
    Public Polys As New List(Of OBJPolygon)

    Public Sub New(file As String)
        Dim material As String = ""
        Dim num As Func(Of String, Single) = Function(s) Single.Parse(s, Globalization.CultureInfo.InvariantCulture)
        ' OBJ indexes count from 1, or back from the last one where negative
        Dim index As Func(Of String, Integer, Integer) = Function(s, count) If(CInt(s) < 0, count + CInt(s), CInt(s) - 1)
        For Each line As String In IO.File.ReadLines(file)
            Dim parts As String() = line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Continue For
            Select Case parts(0)
                Case "v"
                    Verts.Add(New Vector(num(parts(1)), num(parts(2)), num(parts(3))))
                Case "vt"
                    UVs.Add(New UV With {.U = num(parts(1)), .V = If(parts.Length > 2, num(parts(2)), 0)})
                Case "usemtl"
                    material = line.Trim().Substring(6).Trim()
                Case "f"
                    ' Corners: v, v/vt, v//vn or v/vt/vn
                    Dim poly As New OBJPolygon With {.Material = material}
                    For Each corner As String In parts.Skip(1)
                        Dim ids As String() = corner.Split("/"c)
                        poly.Verts.Add(New OBJVertex With {.iVert = index(ids(0), Verts.Count),
                                                           .iUV = If(ids.Length > 1 AndAlso ids(1) <> "", index(ids(1), UVs.Count), -1)})
                    Next
                    Polys.Add(poly)
            End Select
        Next
        ' Corners with no texture coordinate get one of 0, 0
        Dim missing As List(Of OBJVertex) = Polys.SelectMany(Function(p) p.Verts).Where(Function(v) v.iUV = -1).ToList()
        For Each corner As OBJVertex In missing
            corner.iUV = UVs.Count
        Next
        If missing.Count > 0 Then UVs.Add(New UV)
    End Sub
End Class
