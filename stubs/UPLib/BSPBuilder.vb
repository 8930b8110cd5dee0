' Stand-in for UPLib's BSP builder (UPLib can't be had): builds a BSP tree from polygons, splitting
' the ones that cross a splitting plane.
Public Class BuilderVert
    Public Position As Vector
End Class

Public Class BuilderSurf
    Public iSurf As Integer ' its index in BSPBuilder.Surfs
    ' A point's texture coordinates are (point - Origin) dotted with TextureU and TextureV
    Public Origin As Vector
    Public Normal As Vector
    Public TextureU As Vector
    Public TextureV As Vector
End Class

Public Class BuilderPoly
    Public Node As BuilderNode
    Public iCoplanar As Integer ' its index in Node.Coplanars
    Public iNode As Integer ' its index in the list of BuilderNode.ToList
    Public Surf As BuilderSurf
    Public Verts As New List(Of BuilderVert)
End Class

Public Class BuilderNode
    Public Plane As Plane
    Public Back As BuilderNode
    Public Front As BuilderNode
    Public Coplanars As New List(Of BuilderPoly)

    ' Lists the polys of this node and the nodes below it; each poly's iNode is its place in list
    Public Sub ToList(list As List(Of BuilderPoly))
        For Each poly As BuilderPoly In Coplanars
            poly.iNode = list.Count
            list.Add(poly)
        Next
        If Back IsNot Nothing Then Back.ToList(list)
        If Front IsNot Nothing Then Front.ToList(list)
    End Sub
End Class

Public Class BSPBuilder
    Private Const Epsilon As Single = 0.01F
    Public Surfs As New List(Of BuilderSurf)
    Public Root As BuilderNode
    Private ReadOnly Polys As New List(Of BuilderPoly)

    ' The material is not kept: the builder's surfaces have no texture
    Public Sub AddPolygon(verts As List(Of Vector), uvs As List(Of UV), material As String)
        Dim surf As New BuilderSurf With {.iSurf = Surfs.Count, .Origin = verts(0)}
        For i As Integer = 0 To verts.Count - 1 ' Newell's normal
            Dim a As Vector = verts(i), b As Vector = verts((i + 1) Mod verts.Count)
            surf.Normal += New Vector((a.Y - b.Y) * (a.Z + b.Z), (a.Z - b.Z) * (a.X + b.X), (a.X - b.X) * (a.Y + b.Y))
        Next
        surf.Normal /= CSng(Math.Sqrt(Vector.Dot(surf.Normal, surf.Normal)))
        ' TextureU lies in the polygon's plane with e1 . TextureU = du1 and e2 . TextureU = du2,
        ' TextureV likewise; Origin is where both coordinates are 0
        Dim e1 As Vector = verts(1) - verts(0), e2 As Vector = verts(2) - verts(0)
        Dim du1 As Single = uvs(1).U - uvs(0).U, du2 As Single = uvs(2).U - uvs(0).U
        Dim dv1 As Single = uvs(1).V - uvs(0).V, dv2 As Single = uvs(2).V - uvs(0).V
        Dim a11 As Single = Vector.Dot(e1, e1), a12 As Single = Vector.Dot(e1, e2), a22 As Single = Vector.Dot(e2, e2)
        Dim gram As Single = a11 * a22 - a12 * a12, det As Single = du1 * dv2 - du2 * dv1
        If gram > Epsilon AndAlso det <> 0 Then
            surf.TextureU = (e1 * (a22 * du1 - a12 * du2) + e2 * (a11 * du2 - a12 * du1)) / gram
            surf.TextureV = (e1 * (a22 * dv1 - a12 * dv2) + e2 * (a11 * dv2 - a12 * dv1)) / gram
            surf.Origin -= e1 * ((uvs(0).U * dv2 - du2 * uvs(0).V) / det) + e2 * ((du1 * uvs(0).V - uvs(0).U * dv1) / det)
        End If
        Surfs.Add(surf)
        Polys.Add(New BuilderPoly With {.Surf = surf, .Verts = verts.Select(Function(v) New BuilderVert With {.Position = v}).ToList()})
    End Sub

    Public Sub Build()
        Root = Build(Polys)
    End Sub

    ' The first poly's plane splits the others: those on it facing its way are its coplanars
    Private Function Build(polys As List(Of BuilderPoly)) As BuilderNode
        If polys.Count = 0 Then Return Nothing
        Dim first As BuilderPoly = polys(0)
        Dim node As New BuilderNode
        node.Plane = New Plane With {.X = first.Surf.Normal.X, .Y = first.Surf.Normal.Y, .Z = first.Surf.Normal.Z,
                                     .W = Vector.Dot(first.Surf.Normal, first.Verts(0).Position)}
        Dim back As New List(Of BuilderPoly), front As New List(Of BuilderPoly)
        For Each poly As BuilderPoly In polys
            Dim d As List(Of Single) = poly.Verts.Select(Function(v) node.Plane.Dot(v.Position)).ToList()
            If d.All(Function(x) Math.Abs(x) < Epsilon) AndAlso Vector.Dot(poly.Surf.Normal, first.Surf.Normal) > 0 Then
                poly.Node = node
                poly.iCoplanar = node.Coplanars.Count
                node.Coplanars.Add(poly)
            ElseIf d.All(Function(x) x < Epsilon) Then
                back.Add(poly)
            ElseIf d.All(Function(x) x > -Epsilon) Then
                front.Add(poly)
            Else
                ' Split: points on the plane go to both halves, and each crossing edge is cut
                Dim backHalf As New BuilderPoly With {.Surf = poly.Surf}, frontHalf As New BuilderPoly With {.Surf = poly.Surf}
                For i As Integer = 0 To d.Count - 1
                    Dim j As Integer = (i + 1) Mod d.Count
                    If d(i) < Epsilon Then backHalf.Verts.Add(poly.Verts(i))
                    If d(i) > -Epsilon Then frontHalf.Verts.Add(poly.Verts(i))
                    If (d(i) < -Epsilon AndAlso d(j) > Epsilon) OrElse (d(i) > Epsilon AndAlso d(j) < -Epsilon) Then
                        Dim a As Vector = poly.Verts(i).Position, b As Vector = poly.Verts(j).Position
                        Dim cut As New BuilderVert With {.Position = a + (b - a) * (d(i) / (d(i) - d(j)))}
                        backHalf.Verts.Add(cut)
                        frontHalf.Verts.Add(cut)
                    End If
                Next
                back.Add(backHalf)
                front.Add(frontHalf)
            End If
        Next
        node.Back = Build(back)
        node.Front = Build(front)
        Return node
    End Function
End Class
