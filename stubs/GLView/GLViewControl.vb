' Stand-in for the BSP viewer's OpenGL view (a renderer is not rebuilt here): glDraw draws each
' node's polygon as lines seen from the camera with GDI+, the selected node's in yellow.
Imports UPLib
Imports UPLib.Models

Public Class GLViewControl
    Inherits Control

    Public Model As Model
    Public CameraPosition As Vector
    ' Degrees: yaw, and pitch (positive looks down)
    Public CameraRotationH As Double
    Public CameraRotationV As Double
    Public iSelectedNode As Integer = -1

    Public Sub New()
        BackColor = Color.Black
        BackgroundImageLayout = ImageLayout.None
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        glDraw()
    End Sub

    Public Sub glDraw()
        Dim h As Double = CameraRotationH / 180 * Math.PI, v As Double = CameraRotationV / 180 * Math.PI
        Dim forward As New Vector(CSng(Math.Sin(h) * Math.Cos(v)), CSng(-Math.Cos(h) * Math.Cos(v)), CSng(-Math.Sin(v)))
        Dim right As New Vector(CSng(Math.Cos(h)), CSng(Math.Sin(h)), 0)
        Dim up As New Vector(forward.Y * right.Z - forward.Z * right.Y, forward.Z * right.X - forward.X * right.Z, forward.X * right.Y - forward.Y * right.X)
        Dim image As New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.Black)
            For iNode As Integer = 0 To If(Model Is Nothing, -1, Model.Nodes.Count - 1)
                Dim node As BspNode = Model.Nodes(iNode)
                Dim pen As Pen = If(iNode = iSelectedNode, Pens.Yellow, Pens.LightGray)
                For i As Integer = 0 To node.NumVertices - 1
                    ' Each edge in camera space (right, up, depth), cut at depth 1
                    Dim a As Vector = Model.Points(Model.Verts(node.iVertPool + i).pVertex) - CameraPosition
                    Dim b As Vector = Model.Points(Model.Verts(node.iVertPool + (i + 1) Mod node.NumVertices).pVertex) - CameraPosition
                    a = New Vector(Vector.Dot(a, right), Vector.Dot(a, up), Vector.Dot(a, forward))
                    b = New Vector(Vector.Dot(b, right), Vector.Dot(b, up), Vector.Dot(b, forward))
                    If a.Z < 1 AndAlso b.Z < 1 Then Continue For
                    If a.Z < 1 Then a = b + (a - b) * ((b.Z - 1) / (b.Z - a.Z))
                    If b.Z < 1 Then b = a + (b - a) * ((a.Z - 1) / (a.Z - b.Z))
                    g.DrawLine(pen, Project(a), Project(b))
                Next
            Next
        End Using
        If BackgroundImage IsNot Nothing Then BackgroundImage.Dispose()
        BackgroundImage = image
    End Sub

    Private Function Project(p As Vector) As PointF
        Dim focal As Single = Width / 2.0F
        Return New PointF(Width / 2.0F + p.X / p.Z * focal, Height / 2.0F - p.Y / p.Z * focal)
    End Function
End Class
