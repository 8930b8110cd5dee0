' Stand-in for UPLib's Models (UPLib can't be had): a level's BSP model read from the data of its
' Model export and written back into it, in the layout of map-format.md; what the Model does not
' hold is kept byte for byte.
Imports UPLib.PackageClasses

Public Module Models
    Public Structure BspNode
        Public Plane As Plane
        Public ZoneMask As ULong
        Public NodeFlags As Byte
        Public iVertPool As Integer
        Public iSurf As Integer
        Public iChild0 As Integer ' back
        Public iChild1 As Integer ' front
        Public iChild2 As Integer ' coplanar
        Public iCollisionBound As Integer
        Public iRenderBound As Integer
        Public iZone0 As Byte ' back
        Public iZone1 As Byte ' front
        Public NumVertices As Byte
        Public iLeaf0 As Integer ' back
        Public iLeaf1 As Integer ' front
        ' Not stored: set by RecalcNodeParents, -1 for the root
        Public iParent As Integer
    End Structure

    Public Structure BspSurf
        Public Texture As Integer
        Public PolyFlags As UInteger
        Public pBase As Integer
        Public vNormal As Integer
        Public vTextureU As Integer
        Public vTextureV As Integer
        Public iLightMap As Integer
        Public iBrushPoly As Integer
        Public PanU As Short
        Public PanV As Short
        Public Actor As Integer ' the brush that made the surface
    End Structure

    Public Structure Vert
        Public pVertex As Integer
        Public iSide As Integer

        Public Sub New(pVertex As Integer, iSide As Integer)
            Me.pVertex = pVertex
            Me.iSide = iSide
        End Sub
    End Structure

    Public Structure ZoneProperties
        Public ZoneActor As Integer
        Public Connectivity As ULong
        Public Visibility As ULong
    End Structure

    Public Structure PointRegion
        Public Zone As Integer ' the zone's actor
        Public iLeaf As Integer
        Public ZoneNumber As Byte
    End Structure

    Public Class Model
        Public Level As Package
        Public Vectors As New List(Of Vector)
        Public Points As New List(Of Vector)
        Public Nodes As New List(Of BspNode)
        Public Surfs As New List(Of BspSurf)
        Public Verts As New List(Of Vert)
        Public NumSharedSides As Integer
        Public Zones As New List(Of ZoneProperties)
        Public Bounds As New List(Of BoundingBox)
        Public LeafHulls As New List(Of Integer)

        ' From node 0, goes to the front child where the point is in front, else to the back
        ' child, down to the last node; iNode and front tell that node and the side.
        Public Function GetLocZone(point As Vector, Optional ByRef iNode As Integer = 0, Optional ByRef front As Boolean = False) As PointRegion
            Dim child As Integer = 0
            Do
                iNode = child
                front = Nodes(iNode).Plane.Dot(point) >= 0
                child = If(front, Nodes(iNode).iChild1, Nodes(iNode).iChild0)
            Loop While child <> -1
            Dim region As PointRegion
            region.iLeaf = If(front, Nodes(iNode).iLeaf1, Nodes(iNode).iLeaf0)
            region.ZoneNumber = If(front, Nodes(iNode).iZone1, Nodes(iNode).iZone0)
            If region.ZoneNumber < Zones.Count Then region.Zone = Zones(region.ZoneNumber).ZoneActor
            Return region
        End Function

        Public Sub RecalcNodeParents()
            For i As Integer = 0 To Nodes.Count - 1
                SetParent(i, -1)
            Next
            For i As Integer = 0 To Nodes.Count - 1
                For Each child As Integer In {Nodes(i).iChild0, Nodes(i).iChild1, Nodes(i).iChild2}
                    If child <> -1 Then SetParent(child, i)
                Next
            Next
        End Sub

        Private Sub SetParent(iNode As Integer, iParent As Integer)
            Dim node As BspNode = Nodes(iNode)
            node.iParent = iParent
            Nodes(iNode) = node
        End Sub

        ' A new leaf hull for the node: the nodes above it from the root down (bit 30 where the
        ' path goes through the front child), the node itself, and the box of its polygon.
        Public Sub RecalcNodeCollision(iNode As Integer)
            Dim hull As New List(Of Integer) From {iNode}
            Dim i As Integer = iNode
            While Nodes(i).iParent <> -1
                Dim parent As Integer = Nodes(i).iParent
                hull.Insert(0, parent Or If(Nodes(parent).iChild1 = i, 1 << 30, 0))
                i = parent
            End While
            Dim node As BspNode = Nodes(iNode)
            Dim box As BoundingBox
            For v As Integer = 0 To node.NumVertices - 1
                box.Extend(Points(Verts(node.iVertPool + v).pVertex))
            Next
            node.iCollisionBound = LeafHulls.Count
            Nodes(iNode) = node
            SetLeafHull(node.iCollisionBound, hull, box)
        End Sub

        Public Sub GetLeafHull(i As Integer, ByRef nodes As List(Of Integer), ByRef box As BoundingBox)
            nodes = New List(Of Integer)
            While LeafHulls(i) <> -1
                nodes.Add(LeafHulls(i))
                i += 1
            End While
            Dim f As Func(Of Integer, Single) = Function(k) BitConverter.ToSingle(BitConverter.GetBytes(LeafHulls(i + k)), 0)
            box.Min = New Vector(f(1), f(2), f(3))
            box.Max = New Vector(f(4), f(5), f(6))
            box.IsValid = 1
        End Sub

        ' Writes the hull over the one at i, or after the last one
        Public Sub SetLeafHull(i As Integer, nodes As List(Of Integer), box As BoundingBox)
            Dim entries As New List(Of Integer)(nodes)
            entries.Add(-1)
            For Each f As Single In {box.Min.X, box.Min.Y, box.Min.Z, box.Max.X, box.Max.Y, box.Max.Z}
                entries.Add(BitConverter.ToInt32(BitConverter.GetBytes(f), 0))
            Next
            For j As Integer = 0 To entries.Count - 1
                If i + j < LeafHulls.Count Then LeafHulls(i + j) = entries(j) Else LeafHulls.Add(entries(j))
            Next
        End Sub
    End Class

    ' The Model export that the Level export names
    Public Function FindLevelModel(package As Package) As ExportEntry
        For Each export As ExportEntry In package.ExportTable
            If package.GetShortObjectName(export.ClassRef).Equals("Level", StringComparison.OrdinalIgnoreCase) Then
                Dim a As New Archive(export.Data, export.GetProperties().EndOffset)
                Dim count As Integer, value As Integer, text As String = Nothing
                a.Idx(count) ' Actors
                For i As Integer = 1 To count
                    a.Idx(value)
                Next
                For i As Integer = 1 To 4 ' Protocol, Host, Map, Portal
                    a.Str(text, True)
                Next
                a.Idx(count) ' Op
                For i As Integer = 1 To count
                    a.Str(text, True)
                Next
                a.I32(value) : a.I32(value) ' Port, Valid
                a.Idx(value)
                Return package.ExportTable(value - 1)
            End If
        Next
        Return Nothing
    End Function

    Public Function GetModel(export As ExportEntry) As Model
        Dim model As New Model With {.Level = export.Owner}
        Parse(export, model)
        model.RecalcNodeParents()
        Return model
    End Function

    Public Sub SetModel(export As ExportEntry, model As Model)
        Dim data As Byte() = export.Data
        Dim spans As Integer() = Parse(export, New Model)
        Dim a As New Archive()
        a.Raw(data, 0, spans(0))
        Geometry(a, model)
        a.Raw(data, spans(1), spans(2) - spans(1))
        BoundsAndHulls(a, model)
        a.Raw(data, spans(3), data.Length - spans(3))
        export.Data = a.ToArray()
    End Sub

    ' Reads the model; gives where its two modelled parts start and end in the data
    Private Function Parse(export As ExportEntry, model As Model) As Integer()
        Dim a As New Archive(export.Data, export.GetProperties().EndOffset + 41) ' past box and sphere
        Dim spans(3) As Integer
        spans(0) = a.Position
        Geometry(a, model)
        spans(1) = a.Position
        Dim count As Integer, value As Integer
        a.Idx(value) ' Polys
        a.Idx(count) ' LightMap
        For i As Integer = 1 To count
            a.Position += 20
            a.Idx(value) : a.Idx(value)
            a.Position += 8
        Next
        a.Idx(count) ' LightBits
        a.Position += count
        spans(2) = a.Position
        BoundsAndHulls(a, model)
        spans(3) = a.Position
        Return spans
    End Function

    Private Sub Geometry(a As Archive, model As Model)
        a.Items(model.Vectors, AddressOf a.Vec)
        a.Items(model.Points, AddressOf a.Vec)
        a.Items(model.Nodes,
            Sub(ByRef n As BspNode)
                a.F(n.Plane.X) : a.F(n.Plane.Y) : a.F(n.Plane.Z) : a.F(n.Plane.W)
                a.U64(n.ZoneMask) : a.B(n.NodeFlags) : a.Idx(n.iVertPool) : a.Idx(n.iSurf)
                a.Idx(n.iChild0) : a.Idx(n.iChild1) : a.Idx(n.iChild2)
                a.Idx(n.iCollisionBound) : a.Idx(n.iRenderBound)
                a.B(n.iZone0) : a.B(n.iZone1) : a.B(n.NumVertices) : a.Idx(n.iLeaf0) : a.Idx(n.iLeaf1)
            End Sub)
        a.Items(model.Surfs,
            Sub(ByRef s As BspSurf)
                a.Idx(s.Texture) : a.U32(s.PolyFlags) : a.Idx(s.pBase) : a.Idx(s.vNormal)
                a.Idx(s.vTextureU) : a.Idx(s.vTextureV) : a.Idx(s.iLightMap) : a.Idx(s.iBrushPoly)
                a.I16(s.PanU) : a.I16(s.PanV) : a.Idx(s.Actor)
            End Sub)
        a.Items(model.Verts,
            Sub(ByRef v As Vert)
                a.Idx(v.pVertex) : a.Idx(v.iSide)
            End Sub)
        a.I32(model.NumSharedSides)
        a.Items(model.Zones,
            Sub(ByRef z As ZoneProperties)
                a.Idx(z.ZoneActor) : a.U64(z.Connectivity) : a.U64(z.Visibility)
            End Sub, True)
    End Sub

    Private Sub BoundsAndHulls(a As Archive, model As Model)
        a.Items(model.Bounds, AddressOf a.Box)
        a.Items(model.LeafHulls, AddressOf a.I32)
    End Sub
End Module
