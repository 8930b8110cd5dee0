' Lets the user explore and edit a level's BSP model: mouse drags on the GL view move a camera, a
' tree view lists the BSP nodes, and menu items rewrite nodes, zones, points and bounds in place.
' Every handler works on the model held by myGLView.Model, which ShowLevel sets and most edit
' handlers check for Nothing before running. Mouse press and release update CameraMoveMode, and
' MouseMove uses it to choose between looking, walking and strafing or lifting. MouseMove measures
' each step from PrevMouseX and PrevMouseY, kept between calls. Load reads FastLoading from the
' settings file before showing the level handed over by the main window, and FormClosing writes it
' back.
Imports UPLib
Imports UPLib.Models
Imports UPLib.PackageClasses

Partial Public Class ExploreForm
    ''' <summary>
    ''' Which mouse buttons are currently held, as tracked by SetCamModeFromMousePress and
    ''' SetCamModeFromMouseRelease; LeftRight means both are held.
    ''' </summary>
    Public Enum CameraMovement
        None
        Left
        Right
        LeftRight
    End Enum

    ''' <summary>
    ''' Created in Load if not already present; WithEvents lets the mouse handlers below bind to it,
    ''' and its Model is what every edit in this form changes.
    ''' </summary>
    Private WithEvents myGLView As GLViewControl

    ''' <summary>
    ''' The level that the main window has loaded, shown each time the window is shown.
    ''' </summary>
    Public LevelModel As Model
    ''' <summary>
    ''' Path paired with LevelModel; ShowLevel uses it for the save dialog's default folder and name
    ''' and for the window title.
    ''' </summary>
    Public LevelFile As String

    ''' <summary>
    ''' When True, ShowLevel skips filling the tree view and the zone combo; the setter also ticks
    ''' the menu item and hides SplitContainer1, so the menu and the layout always match the flag,
    ''' including when Load sets it from the settings file.
    ''' </summary>
    Public Property FastLoading As Boolean
        Get
            Return _fastLoading
        End Get
        Set(ByVal value As Boolean)
            _fastLoading = value
            FastLoadToolStripMenuItem.Checked = _fastLoading
            SplitContainer1.Visible = Not _fastLoading
        End Set
    End Property
    Private _fastLoading As Boolean

    ''' <summary>
    ''' Set on each mouse press; PrevMouseX and PrevMouseY hold the last seen cursor position, and
    ''' every drag delta is taken against them.
    ''' </summary>
    Private InitialMouseX As Integer
    Private InitialMouseY As Integer
    Private PrevMouseX As Integer
    Private PrevMouseY As Integer
    Private CameraMoveMode As CameraMovement = CameraMovement.None
    ''' <summary>
    ''' Degrees of turn per pixel dragged and world units moved per pixel: a 100 pixel drag turns 18
    ''' degrees, and a 10 pixel drag moves 40 units.
    ''' </summary>
    Private RotationSpeed As Double = 0.18
    Private MoveSpeed As Double = 4.0
    Private GridAccumulator As Single

    ''' <summary>
    ''' On MouseDown, e.Button holds the button just pressed, so pressing one button while the other
    ''' is held gives LeftRight. For example, with the right button held (Right), pressing left
    ''' gives LeftRight. A middle or extra button matches no branch and leaves the mode unchanged.
    ''' </summary>
    Public Sub SetCamModeFromMousePress(ByVal btn As MouseButtons)
        If btn = Windows.Forms.MouseButtons.Left Then
            If CameraMoveMode = CameraMovement.Right Then
                CameraMoveMode = CameraMovement.LeftRight
            Else
                CameraMoveMode = CameraMovement.Left
            End If
        ElseIf btn = Windows.Forms.MouseButtons.Right Then
            If CameraMoveMode = CameraMovement.Left Then
                CameraMoveMode = CameraMovement.LeftRight
            Else
                CameraMoveMode = CameraMovement.Right
            End If
        ElseIf btn = (Windows.Forms.MouseButtons.Left Or Windows.Forms.MouseButtons.Right) Then
            CameraMoveMode = CameraMovement.LeftRight
        ElseIf btn = Windows.Forms.MouseButtons.None Then
            CameraMoveMode = CameraMovement.None
        End If
    End Sub

    ''' <summary>
    ''' From LeftRight, releasing one button keeps the mode of the button still held; from any
    ''' single mode, any release clears it to None.
    ''' </summary>
    Public Sub SetCamModeFromMouseRelease(ByVal btn As MouseButtons)
        If CameraMoveMode = CameraMovement.LeftRight Then
            If btn = Windows.Forms.MouseButtons.Left Then
                CameraMoveMode = CameraMovement.Right
            ElseIf btn = Windows.Forms.MouseButtons.Right Then
                CameraMoveMode = CameraMovement.Left
            End If
        Else
            CameraMoveMode = CameraMovement.None
        End If
    End Sub

    ''' <summary>
    ''' During a drag, when the cursor leaves the view it is moved to the opposite edge, one view
    ''' width or height away. The same offset is added to PrevMouseX and PrevMouseY so the jump is
    ''' not taken as motion. With a width of 800, a cursor at x=805 moves to x=5 and PrevMouseX
    ''' drops by 800, so a next event at x=7 gives a delta of 2.
    ''' </summary>
    Public Sub WrapMouse()
        Dim mousePos As Point = MousePosInPreview()
        Dim targetPos As Point = mousePos
        If mousePos.X >= myGLView.Width Then
            targetPos.X -= myGLView.Width
        ElseIf mousePos.X < 0 Then
            targetPos.X += myGLView.Width
        End If
        If mousePos.Y >= myGLView.Height Then
            targetPos.Y -= myGLView.Height
        ElseIf mousePos.Y < 0 Then
            targetPos.Y += myGLView.Height
        End If
        PrevMouseX += targetPos.X - mousePos.X
        PrevMouseY += targetPos.Y - mousePos.Y
        If targetPos <> mousePos Then SetMousePosition(targetPos)
    End Sub

    Public Sub SetMousePosition(ByVal pos As Point)
        Cursor.Position = myGLView.PointToScreen(pos)
    End Sub

    Public Function MousePosInPreview() As Point
        Return myGLView.PointToClient(Cursor.Position)
    End Function

    ''' <summary>
    ''' Converts degrees to radians: 90 gives 90/360*2*π = π/2.
    ''' </summary>
    Public Function DegToRad(ByVal angle As Double) As Double
        Return angle / 360.0 * 2.0 * Math.PI
    End Function

    ''' <summary>
    ''' Resetting the previous position to the press point makes the first delta of a new drag start
    ''' from zero.
    ''' </summary>
    Private Sub myGLView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseDown
        InitialMouseX = e.X
        InitialMouseY = e.Y
        PrevMouseX = e.X
        PrevMouseY = e.Y
        GridAccumulator = 0.0F
        SetCamModeFromMousePress(e.Button)
        UpdateView()
    End Sub

    Private Sub myGLView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseUp
        SetCamModeFromMouseRelease(e.Button)
    End Sub

    Private Sub myGLView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myGLView.MouseMove
        ' A move with no button held clears the mode, so a release missed outside the view cannot
        ' leave the camera moving.
        If e.Button = Windows.Forms.MouseButtons.None Then CameraMoveMode = CameraMovement.None

        Dim DeltaX As Integer = e.X - PrevMouseX
        Dim DeltaY As Integer = e.Y - PrevMouseY

        ' Right looks around; Left turns by X and walks along the horizontal heading by Y;
        ' LeftRight lifts or lowers by Y and strafes sideways by X.
        Select Case CameraMoveMode
            Case CameraMovement.Right
                myGLView.CameraRotationH += DeltaX * RotationSpeed
                myGLView.CameraRotationV += DeltaY * RotationSpeed
                ' Pitch is clamped to the range -90 to 90 degrees.
                myGLView.CameraRotationV = Math.Max(-90, Math.Min(90, myGLView.CameraRotationV))
                UpdateView()
            Case CameraMovement.Left
                myGLView.CameraRotationH += DeltaX * RotationSpeed
                Dim forw As Vector
                ' The forward direction lies in the XY plane at heading minus 90 degrees, so Z is
                ' unchanged. Dragging up gives a negative DeltaY and moves forward. With a heading
                ' of 90 the direction is (cos 0, sin 0) = (1, 0), and DeltaY -5 moves +20 along X.
                forw.X = CSng(Math.Cos(DegToRad(myGLView.CameraRotationH - 90)))
                forw.Y = CSng(Math.Sin(DegToRad(myGLView.CameraRotationH - 90)))
                forw *= -DeltaY
                forw *= MoveSpeed
                myGLView.CameraPosition += forw
                UpdateYoureHere()
                UpdateView()
            Case CameraMovement.LeftRight
                ' Dragging down lowers the camera: DeltaY 3 takes 12 off Z. The sideways direction
                ' is at the heading itself, 90 degrees from the walking direction.
                myGLView.CameraPosition.Z -= DeltaY * MoveSpeed
                Dim side As Vector
                side.X = CSng(Math.Cos(DegToRad(myGLView.CameraRotationH)))
                side.Y = CSng(Math.Sin(DegToRad(myGLView.CameraRotationH)))
                side *= DeltaX
                side *= MoveSpeed
                myGLView.CameraPosition += side
                UpdateYoureHere()
                UpdateView()
        End Select

        ' The previous position is stored before WrapMouse, so WrapMouse's offset is applied to
        ' this new value.
        PrevMouseX = e.X
        PrevMouseY = e.Y
        If CameraMoveMode <> CameraMovement.None Then WrapMouse()
    End Sub

    Private Sub UpdateView()
        myGLView.glDraw()
        myGLView.Refresh()
    End Sub

    ''' <summary>
    ''' The GL view is created here and placed in ViewportPanel. The settings file is looked up in
    ''' the program's folder. Any read or parse error is ignored, and the defaults are kept. Load
    ''' comes each time the window is shown, and the level from the main window is shown.
    ''' </summary>
    Private Sub ExploreForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If myGLView Is Nothing Then myGLView = New GLViewControl
        myGLView.Dock = DockStyle.Fill
        myGLView.Parent = ViewportPanel
        myGLView.AllowDrop = True

        'read settings
        Try
            If IO.File.Exists(SettingsPath) Then
                Using tr As New IO.StreamReader(SettingsPath)
                    Dim line As String
                    Do While Not tr.EndOfStream
                        line = tr.ReadLine
                        ' Lines without this prefix are skipped. CBool parses the text after the
                        ' first '=', which FormClosing writes as True or False. Setting the
                        ' property here runs its setter before ShowLevel below, so the sidebar is
                        ' built or skipped to match.
                        If line.StartsWith("FastLoading=", StringComparison.OrdinalIgnoreCase) Then FastLoading = CBool(line.Substring(line.IndexOf("=") + 1))
                    Loop
                End Using
            End If
        Catch ex As Exception
        End Try
        ' A level is shown only when the main window has handed one over.
        If LevelModel IsNot Nothing Then ShowLevel(LevelFile, LevelModel)
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If OpenDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The chosen file is opened as a package, its level model is found, and that model is
            ' read.
            Dim model As UPLib.Models.Model = UPLib.Models.GetModel(UPLib.Models.FindLevelModel(New Package(OpenDlg.FileName)))
            ShowLevel(OpenDlg.FileName, model)
        End If
    End Sub

    ''' <summary>
    ''' Shows the level's model, as Open UNR and the main window's "Explore the BSP" do.
    ''' </summary>
    Private Sub ShowLevel(ByVal file As String, ByVal model As UPLib.Models.Model)
        ' Points the save dialog at the loaded file, so Save defaults to the same folder and name.
        SaveDlg.InitialDirectory = IO.Path.GetDirectoryName(file)
        SaveDlg.FileName = IO.Path.GetFileName(file)
        Me.Text = IO.Path.GetFileNameWithoutExtension(file) + " - BSP Viewer"
        myGLView.Model = model

        If Not FastLoading Then
            'generate sidebar
            tvBSP.BeginUpdate()
            tvBSP.Nodes.Clear()
            ' The root is BSP node 0; each tree node's Tag holds the BSP node index that
            ' AddNodesUnder and tvBSP_AfterSelect read.
            Dim rootNode = tvBSP.Nodes.Add("Root node 0")
            rootNode.Tag = 0
            AddNodesUnder(rootNode, model)
            tvBSP.SelectedNode = tvBSP.Nodes(0)
            tvBSP.EndUpdate()
            UpdateYoureHere()

            'update "Invis to semisolid" dialog
            cmbChangeZone.BeginUpdate()
            cmbChangeZone.Items.Clear()
            Dim zoneActorName As String
            Dim i As Integer
            ' Entries are added in zone order, so combo index i is zone number i; zone 0 is
            ' labelled (void). The last entry, "63. LevelInfo", is the default selection, and
            ' btnChangeZone_Click maps it back to 63.
            For i = 0 To model.Zones.Count - 1
                If i <> 0 Then
                    zoneActorName = model.Level.GetShortObjectName(model.Zones(i).ZoneActor)
                Else
                    zoneActorName = "(void)"
                End If
                cmbChangeZone.Items.Add(i & ". " & zoneActorName)
            Next
            cmbChangeZone.Items.Add("63. LevelInfo")
            cmbChangeZone.SelectedIndex = cmbChangeZone.Items.Count - 1
            cmbChangeZone.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Reads the BSP index from root.Tag and adds back, front and coplanar children as tree nodes
    ''' tagged with their own index, recursing into each; recursion depth follows the BSP tree's
    ''' depth. Leaves get Tag -1 and no recursion, and tvBSP_AfterSelect treats -1 as no node. Image
    ''' index 2 marks coplanars and 1 marks leaves.
    ''' </summary>
    Private Sub AddNodesUnder(ByVal root As TreeNode, ByVal model As UPLib.Models.Model)
        Dim iNode As Integer = CInt(root.Tag)
        Dim node As BspNode = model.Nodes(iNode)

        If node.iChild0 <> -1 Then
            Dim child0Node As TreeNode = root.Nodes.Add("Back node " & node.iChild0)
            child0Node.Tag = node.iChild0
            AddNodesUnder(child0Node, model)
        End If
        If node.iChild1 <> -1 Then
            Dim child1Node As TreeNode = root.Nodes.Add("Front node " & node.iChild1)
            child1Node.Tag = node.iChild1
            AddNodesUnder(child1Node, model)
        End If
        If node.iChild2 <> -1 Then
            Dim child2Node As TreeNode = root.Nodes.Add("Coplanar " & node.iChild2)
            child2Node.Tag = node.iChild2
            child2Node.ImageIndex = 2
            child2Node.SelectedImageIndex = 2
            AddNodesUnder(child2Node, model)
        End If
        If node.iLeaf0 <> -1 Then
            Dim child0Node As TreeNode = root.Nodes.Add("Back leaf " & node.iLeaf0 & ", zone " & node.iZone0)
            child0Node.Tag = -1
            child0Node.ImageIndex = 1
            child0Node.SelectedImageIndex = 1
        End If
        If node.iLeaf1 <> -1 Then
            Dim child1Node As TreeNode = root.Nodes.Add("Front leaf " & node.iLeaf1 & ", zone " & node.iZone1)
            child1Node.Tag = -1
            child1Node.ImageIndex = 1
            child1Node.SelectedImageIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Fills tbInfo with the selected node's fields and passes its index to the GL view. A leaf
    ''' entry (Tag -1) or no selection clears the text and sets the selection to -1, which makes the
    ''' collision and flip buttons do nothing.
    ''' </summary>
    Private Sub tvBSP_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvBSP.AfterSelect
        If Not e.Node Is Nothing Then
            Dim tag = e.Node.Tag
            If tag <> -1 Then
                Dim node As BspNode = myGLView.Model.Nodes(CInt(tag))

                'Set tbInfo to the node's info
                Dim sb As New Text.StringBuilder()
                Dim srcText As String = "None"
                If node.iSurf <> -1 Then
                    Dim surf As UPLib.Models.BspSurf = myGLView.Model.Surfs(node.iSurf)
                    ' Source names the brush actor and its polygon only when the surface has a
                    ' non-zero Actor; otherwise it stays "None".
                    If surf.Actor <> 0 Then srcText = myGLView.Model.Level.GetShortObjectName(surf.Actor) & ", poly " & surf.iBrushPoly
                End If
                sb.AppendLine("Source: " & srcText)
                sb.AppendLine("Plane: (" & UPLib.Utils.NumToStr(node.Plane.X) & ", " & UPLib.Utils.NumToStr(node.Plane.Y) & ", " & UPLib.Utils.NumToStr(node.Plane.Z) & "), " & UPLib.Utils.NumToStr(node.Plane.W))
                sb.AppendLine("NodeFlags: " & node.NodeFlags)
                sb.AppendLine("iSurf: " & node.iSurf)
                sb.AppendLine("iVertPool: " & node.iVertPool)
                sb.AppendLine("NumVertices: " & node.NumVertices)
                sb.AppendLine("iCollisionBound: " & node.iCollisionBound)
                sb.AppendLine("iRenderBound: " & node.iRenderBound)
                sb.AppendLine("iBackChild: " & node.iChild0)
                sb.AppendLine("iFrontChild: " & node.iChild1)
                sb.AppendLine("iPlanarChild: " & node.iChild2)
                sb.AppendLine("iBackLeaf: " & node.iLeaf0)
                sb.AppendLine("iFrontLeaf: " & node.iLeaf1)
                sb.AppendLine("iBackZone: " & node.iZone0)
                sb.AppendLine("iFrontZone: " & node.iZone1)
                sb.Append("ZoneMask: 0x" & Hex(node.ZoneMask))
                tbInfo.Text = sb.ToString()
            Else
                tbInfo.Text = ""
            End If
            ' The collision and zone-flip buttons read this index back.
            myGLView.iSelectedNode = CInt(tag)
        Else
            tbInfo.Text = ""
            myGLView.iSelectedNode = -1
        End If
        UpdateView()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        MessageBox.Show(My.Resources.AboutText, "About")
    End Sub

    ''' <summary>
    ''' Looks up the camera position with GetLocZone and shows its leaf, zone number and zone actor.
    ''' Zone number 0 is shown as (void), and zone actor 0 as LevelInfo. Refresh repaints the label
    ''' right away, which matters while a drag is still going on.
    ''' </summary>
    Public Sub UpdateYoureHere()
        If Not myGLView.Model Is Nothing Then
            With myGLView.Model
                Dim text As String = ""
                Dim regio As PointRegion = .GetLocZone(myGLView.CameraPosition, -1, Nothing)
                text &= "iLeaf: " & regio.iLeaf & ", ZoneNumber: " & regio.ZoneNumber & ", ZoneActor: "
                If regio.ZoneNumber = 0 Then
                    text &= "(void)"
                ElseIf regio.Zone = 0 Then
                    text &= "LevelInfo"
                Else
                    text &= .Level.GetShortObjectName(regio.Zone)
                End If

                lbYoureHere.Text = text
                lbYoureHere.Refresh()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Writes the edited model back into its level package under the level model's entry, then
    ''' saves the whole package to the chosen file and points the open dialog at it.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub

        If SaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            OpenDlg.InitialDirectory = IO.Path.GetDirectoryName(SaveDlg.FileName)
            OpenDlg.FileName = IO.Path.GetFileName(SaveDlg.FileName)
            UPLib.Models.SetModel(UPLib.Models.FindLevelModel(myGLView.Model.Level), myGLView.Model)
            myGLView.Model.Level.Save(SaveDlg.FileName)
            Me.Text = IO.Path.GetFileNameWithoutExtension(SaveDlg.FileName) + " - BSP Viewer"
        End If
    End Sub


    ''' <summary>
    ''' Replaces the current model's geometry with a BSP built from an OBJ file, keeping its zones
    ''' and render bounds. Swapping Y and Z mirrors the geometry, so the vertex order is reversed
    ''' too to keep each polygon facing the same way relative to its swapped coordinates.
    ''' </summary>
    Private Sub ImportOBJToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportOBJToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        If OpenOBJDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim objFile = New OBJ(OpenOBJDlg.FileName)

            Dim builder As New BSPBuilder

            For Each OBJPoly As OBJPolygon In objFile.Polys
                Dim verts As New List(Of Vector)
                Dim UVs As New List(Of UV)
                For i As Integer = OBJPoly.Verts.Count - 1 To 0 Step -1
                    Dim OBJVert As OBJVertex = OBJPoly.Verts(i)
                    Dim vert As Vector = objFile.Verts(OBJVert.iVert)
                    Utils.Swap(vert.Y, vert.Z)
                    verts.Add(vert)
                    UVs.Add(objFile.UVs(OBJVert.iUV))
                Next
                builder.AddPolygon(verts, UVs, OBJPoly.Material)
            Next

            MessageBox.Show("Building BSP tree")

            builder.Build()

            ' Clears vertices, points, vectors, surfaces, nodes and leaf hulls; Zones and Bounds
            ' are left as they were.
            Dim model As Model = myGLView.Model
            model.Verts.Clear()
            model.Points.Clear()
            model.Vectors.Clear()
            model.Surfs.Clear()
            model.NumSharedSides = 0
            model.Nodes.Clear()
            myGLView.Model.LeafHulls.Clear()

            ' Adds one surface per builder surface, indexing the point and vectors just added; its
            ' actor, brush polygon, lightmap and texture are all set to -1. Surface origins come
            ' first in Points, and node vertex positions are appended after them.
            For Each newSurf As BuilderSurf In builder.Surfs
                Dim surf As New UPLib.Models.BspSurf
                surf.Actor = -1
                surf.iBrushPoly = -1
                surf.iLightMap = -1
                surf.Texture = -1
                model.Points.Add(newSurf.Origin)
                surf.pBase = model.Points.Count - 1
                model.Vectors.Add(newSurf.Normal)
                surf.vNormal = model.Vectors.Count - 1
                model.Vectors.Add(newSurf.TextureU)
                surf.vTextureU = model.Vectors.Count - 1
                model.Vectors.Add(newSurf.TextureV)
                surf.vTextureV = model.Vectors.Count - 1
                model.Surfs.Add(surf)
            Next

            ' Child links are read from other polygons' iNode, while nodes are appended in list
            ' order, so each polygon's iNode has to equal its position in this list.
            Dim list As New List(Of BuilderPoly)
            builder.Root.ToList(list)
            For Each newPoly As BuilderPoly In list
                Dim node As New BspNode
                node.iChild0 = -1
                node.iChild1 = -1
                node.iChild2 = -1
                ' Only the first coplanar polygon of a builder node gets back and front links;
                ' each coplanar links to the next through iChild2. For three coplanars, polygon 0
                ' gets back, front and the next coplanar, polygon 1 gets polygon 2, and polygon 2
                ' gets -1.
                If newPoly.iCoplanar = 0 Then
                    If newPoly.Node.Back IsNot Nothing Then node.iChild0 = newPoly.Node.Back.Coplanars(0).iNode
                    If newPoly.Node.Front IsNot Nothing Then node.iChild1 = newPoly.Node.Front.Coplanars(0).iNode
                End If
                If newPoly.Node.Coplanars.Count - 1 > newPoly.iCoplanar Then
                    node.iChild2 = newPoly.Node.Coplanars(newPoly.iCoplanar + 1).iNode
                End If
                ' New nodes get zone 63 on both sides, no leaves, every zone mask bit set and no
                ' render or collision bound; parents and collision are recalculated for all nodes
                ' after the loop.
                node.iZone0 = 63
                node.iZone1 = 63
                node.iLeaf0 = -1
                node.iLeaf1 = -1
                node.iSurf = newPoly.Surf.iSurf
                node.iRenderBound = -1
                node.Plane = newPoly.Node.Plane
                node.ZoneMask = &HFFFFFFFFFFFFFFFFUL
                node.iCollisionBound = -1
                ' CByte throws OverflowException for a polygon with more than 255 vertices.
                node.NumVertices = CByte(newPoly.Verts.Count)
                ' iVertPool is the index of the node's first vertex; each vertex gets its own new
                ' point.
                node.iVertPool = model.Verts.Count
                For Each newVert As BuilderVert In newPoly.Verts
                    model.Points.Add(newVert.Position)
                    model.Verts.Add(New Vert(model.Points.Count - 1, -1))
                Next
                model.Nodes.Add(node)
            Next

            model.RecalcNodeParents()

            For i As Integer = 0 To model.Nodes.Count - 1
                model.RecalcNodeCollision(i)
            Next

            MessageBox.Show("Done")
        End If
    End Sub

    ''' <summary>
    ''' Replaces zone 0 (void) with 63 on either side of every node; each node is written back by
    ''' index so the list keeps the change.
    ''' </summary>
    Private Sub RemoveVoidToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveVoidToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            Dim node As BspNode = myGLView.Model.Nodes(i)
            If node.iZone0 = 0 Then node.iZone0 = 63
            If node.iZone1 = 0 Then node.iZone1 = 63
            myGLView.Model.Nodes(i) = node
        Next
    End Sub

    Private Sub RemoveAllZonesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllZonesToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            Dim node As BspNode = myGLView.Model.Nodes(i)
            node.iZone0 = 63
            node.iZone1 = 63
            myGLView.Model.Nodes(i) = node
        Next
    End Sub

    ''' <summary>
    ''' Clears all leaf hulls, then rebuilds collision for every node in index order.
    ''' </summary>
    Private Sub RecalculateLeafHullsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If myGLView.Model Is Nothing Then Exit Sub
        myGLView.Model.LeafHulls.Clear()
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            myGLView.Model.RecalcNodeCollision(i)
        Next
    End Sub

    ''' <summary>
    ''' Moves every point by a random offset from -32 up to 32 on each axis.
    ''' </summary>
    Private Sub WigglePointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WigglePointsToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        For i As Integer = 0 To myGLView.Model.Points.Count - 1
            myGLView.Model.Points(i) += New Vector(CSng(Rnd() * 64 - 32), CSng(Rnd() * 64 - 32), CSng(Rnd() * 64 - 32))
        Next
    End Sub

    ''' <summary>
    ''' Doubles the map's size: points, plane distances (W), leaf hull boxes and render bounds are
    ''' doubled, while plane normals are unchanged. Texture U and V vectors are halved, which keeps
    ''' textures the same size relative to the doubled geometry.
    ''' </summary>
    Private Sub UpscaleMap2xToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpscaleMap2xToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        For i As Integer = 0 To myGLView.Model.Points.Count - 1
            myGLView.Model.Points(i) *= 2.0F
        Next
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            Dim node As BspNode = myGLView.Model.Nodes(i)
            node.Plane.W = node.Plane.W * 2
            myGLView.Model.Nodes(i) = node
            If node.iCollisionBound <> -1 Then
                Dim NodeList As List(Of Integer) = Nothing
                Dim Bound As BoundingBox
                myGLView.Model.GetLeafHull(node.iCollisionBound, NodeList, Bound)
                Bound.Min *= 2.0F
                Bound.Max *= 2.0F
                myGLView.Model.SetLeafHull(node.iCollisionBound, NodeList, Bound)
            End If
        Next
        ' Tracks which vector indices have been halved, so a vector shared by several surfaces is
        ' halved once; two surfaces sharing one U vector halve it once, not twice.
        Dim ProcessedVectors As New Collections.BitArray(myGLView.Model.Vectors.Count)
        For Each surf As UPLib.Models.BspSurf In myGLView.Model.Surfs
            If Not ProcessedVectors.Item(surf.vTextureU) Then
                myGLView.Model.Vectors(surf.vTextureU) /= 2.0F
                ProcessedVectors.Item(surf.vTextureU) = True
            End If
            If Not ProcessedVectors.Item(surf.vTextureV) Then
                myGLView.Model.Vectors(surf.vTextureV) /= 2.0F
                ProcessedVectors.Item(surf.vTextureV) = True
            End If
        Next
        For i As Integer = 0 To myGLView.Model.Bounds.Count - 1
            Dim Bound = myGLView.Model.Bounds(i)
            Bound.Min *= 2.0F
            Bound.Max *= 2.0F
            myGLView.Model.Bounds(i) = Bound
        Next
    End Sub

    ''' <summary>
    ''' For each node with a collision bound, writes a line with its path from the root (found by
    ''' walking iParent up, then printed in reverse), then the hull's node list. Bit 30 of an entry
    ''' marks the front side: 1073741829 = (1&lt;&lt;30)+5 prints "5 front". Entries without it
    ''' print "back", except the last, which prints only its number.
    ''' </summary>
    Private Sub ListLeafHullsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If myGLView.Model Is Nothing Then Exit Sub
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Parent,...,Node | LeafHull (a.k.a. CollisionBound)")
        Dim bigNode As Integer = 0
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            Dim node As BspNode = myGLView.Model.Nodes(i)
            If node.iCollisionBound <> -1 Then
                Dim parent As Integer = i
                Dim parentList As New List(Of Integer)
                Do
                    parentList.Add(parent)
                    Dim parentNode As BspNode = myGLView.Model.Nodes(parent)
                    parent = parentNode.iParent
                Loop While parent <> -1
                For j As Integer = parentList.Count - 1 To 0 Step -1
                    sb.Append(parentList(j))
                    If j <> 0 Then sb.Append(" ")
                Next
                sb.Append(" | ")

                Dim NodeList As List(Of Integer) = Nothing
                Dim Bound As BoundingBox
                myGLView.Model.GetLeafHull(node.iCollisionBound, NodeList, Bound)
                For j As Integer = 0 To NodeList.Count - 1
                    Dim number As Integer = NodeList(j)
                    Dim front As Boolean = False
                    If (number And 1 << 30) <> 0 Then
                        front = True
                    End If
                    number = number And Not (1 << 30)
                    bigNode = Math.Max(bigNode, number)
                    sb.Append(number)
                    If front Then
                        sb.Append(" front")
                    Else
                        If j <> NodeList.Count - 1 Then sb.Append(" back")
                    End If
                    If j <> NodeList.Count - 1 Then sb.Append(" ")
                Next
                sb.AppendLine()
            End If
        Next
        TextForm.ShowText(sb.ToString, Me)
    End Sub

    ''' <summary>
    ''' Finds the node and side GetLocZone reports for the camera position, using iNode and back as
    ''' read after the call. The selected zone goes to iZone1 when back is set, otherwise to iZone0,
    ''' and the node is written back.
    ''' </summary>
    Private Sub btnChangeZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeZone.Click
        If myGLView.Model Is Nothing Then Exit Sub
        Dim back As Boolean
        Dim iNode As Integer
        Dim regio As PointRegion = myGLView.Model.GetLocZone(myGLView.CameraPosition, iNode, back)
        Dim zone As Integer = cmbChangeZone.SelectedIndex
        ' The last combo entry is LevelInfo, stored as zone 63.
        If zone = cmbChangeZone.Items.Count - 1 Then zone = 63
        Dim node As BspNode = myGLView.Model.Nodes(iNode)
        If back Then node.iZone1 = CType(zone, Byte) Else node.iZone0 = CType(zone, Byte)
        myGLView.Model.Nodes(iNode) = node
        UpdateYoureHere()
    End Sub

    ''' <summary>
    ''' Rebuilds collision for the selected node only; does nothing when a leaf or nothing is
    ''' selected.
    ''' </summary>
    Private Sub btnRecalcCollision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRecalcCollision.Click
        If myGLView.Model Is Nothing Then Exit Sub
        If myGLView.iSelectedNode = -1 Then
            Exit Sub
        End If
        myGLView.Model.RecalcNodeCollision(myGLView.iSelectedNode)
    End Sub

    ''' <summary>
    ''' Unlinks the selected node from its collision bound; the hull stays in LeafHulls.
    ''' </summary>
    Private Sub btnRemoveCollision_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveCollision.Click
        If myGLView.Model Is Nothing Then Exit Sub
        If myGLView.iSelectedNode = -1 Then
            Exit Sub
        End If
        Dim node = myGLView.Model.Nodes(myGLView.iSelectedNode)
        node.iCollisionBound = -1
        myGLView.Model.Nodes(myGLView.iSelectedNode) = node
    End Sub

    ''' <summary>
    ''' Doubles each render bound about its center, then clamps every coordinate to -32768..32768.
    ''' Min (0,0,0) and Max (100,100,100) have center 50 and half-size 50, which becomes 100, giving
    ''' Min -50 and Max 150 on each axis.
    ''' </summary>
    Private Sub EnlargeRenderBoundsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnlargeRenderBoundsToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        For i As Integer = 0 To myGLView.Model.Bounds.Count - 1
            Dim bound = myGLView.Model.Bounds(i)
            Dim center As Vector = (bound.Max + bound.Min) / 2.0F
            Dim halfSize As Vector = (bound.Max - bound.Min) / 2.0F
            halfSize *= 2.0F
            bound.Min = center - halfSize
            bound.Max = center + halfSize
            bound.Min.X = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Min.X))
            bound.Min.Y = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Min.Y))
            bound.Min.Z = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Min.Z))
            bound.Max.X = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Max.X))
            bound.Max.Y = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Max.Y))
            bound.Max.Z = Math.Min(32768.0F, Math.Max(-32768.0F, bound.Max.Z))
            myGLView.Model.Bounds(i) = bound
        Next
    End Sub

    Private Sub RecalcRenderBoundsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecalcRenderBoundsToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        CalcRenderBounds(myGLView.Model, 0)
    End Sub

    ''' <summary>
    ''' Gathers, after its children, the box around a node's own vertices and those of its back,
    ''' front and coplanar subtrees. It extends the node's existing render bound, so bounds only
    ''' ever grow. Coplanar subtrees are passed dontSet True: their points count toward the owning
    ''' node's box, but they do not write their own bounds.
    ''' </summary>
    Private Shared Function CalcRenderBounds(ByVal model As UPLib.Models.Model, ByVal iNode As Integer, Optional ByVal dontSet As Boolean = False) As UPLib.BoundingBox
        With model
            Dim node As BspNode = .Nodes(iNode)
            Dim result As BoundingBox
            If node.iChild0 <> -1 Then result.Extend(CalcRenderBounds(model, node.iChild0, False))
            If node.iChild1 <> -1 Then result.Extend(CalcRenderBounds(model, node.iChild1, False))
            If node.iChild2 <> -1 Then result.Extend(CalcRenderBounds(model, node.iChild2, True))
            For i As Integer = 0 To node.NumVertices - 1
                result.Extend(model.Points(model.Verts(node.iVertPool + i).pVertex))
            Next
            If Not dontSet Then
                If node.iRenderBound <> -1 Then
                    Dim bound = model.Bounds(node.iRenderBound)
                    bound.Extend(result)
                    model.Bounds(node.iRenderBound) = bound
                End If
            End If
            Return result
        End With
    End Function

    ''' <summary>
    ''' Swaps the back and front zones of the selected node.
    ''' </summary>
    Private Sub btnFlipZones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlipZones.Click
        If myGLView.Model Is Nothing Then Exit Sub
        If myGLView.iSelectedNode = -1 Then
            Exit Sub
        End If
        Dim node As BspNode = myGLView.Model.Nodes(myGLView.iSelectedNode)
        Utils.Swap(node.iZone0, node.iZone1)
        myGLView.Model.Nodes(myGLView.iSelectedNode) = node
    End Sub

    ''' <summary>
    ''' After the recursive pass, every node still with front zone 0 takes its back zone.
    ''' </summary>
    Private Sub FixInvisibleSemisolidsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixInvisibleSemisolidsToolStripMenuItem.Click
        If myGLView.Model Is Nothing Then Exit Sub
        FixInvisibleSemisolids(myGLView.Model, 0)
        For i As Integer = 0 To myGLView.Model.Nodes.Count - 1
            Dim node As BspNode = myGLView.Model.Nodes(i)
            If node.iZone1 = 0 Then
                node.iZone1 = node.iZone0
            End If
            myGLView.Model.Nodes(i) = node
        Next
    End Sub

    ''' <summary>
    ''' Visits back and front children first. The node's zone is then its front zone, or its back
    ''' zone when the front is 0, and it walks the coplanar chain giving that zone to each coplanar
    ''' whose front zone is 0. For example, iZone0 3 and iZone1 0 give zone 3, and a coplanar with
    ''' front zone 0 becomes 3.
    ''' </summary>
    Public Sub FixInvisibleSemisolids(ByVal model As UPLib.Models.Model, ByVal iNode As Integer)
        Dim node As BspNode = model.Nodes(iNode)
        If node.iChild0 <> -1 Then FixInvisibleSemisolids(model, node.iChild0)
        If node.iChild1 <> -1 Then FixInvisibleSemisolids(model, node.iChild1)
        Dim zone As Byte = node.iZone1
        If zone = 0 Then zone = node.iZone0
        While node.iChild2 <> -1
            iNode = node.iChild2
            node = model.Nodes(iNode)
            If node.iZone1 = 0 Then
                node.iZone1 = zone
                model.Nodes(iNode) = node
            End If
        End While
    End Sub

    Private Shared Function AlmostEqual(ByVal a As Single, ByVal b As Single) As Boolean
        Return Math.Abs(a - b) < 0.01
    End Function

    Private Sub FastLoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FastLoadToolStripMenuItem.Click
        FastLoading = Not FastLoading
    End Sub

    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        MessageBox.Show(My.Resources.HelpText, "Help")
    End Sub

    ''' <summary>
    ''' Writes the same "FastLoading=" prefix that Load reads; any error is ignored, so closing
    ''' always goes ahead.
    ''' </summary>
    Private Sub ExploreForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'save settings
        Try
            SaveSettings("FastLoading=" & FastLoading)
        Catch ex As Exception
        End Try
    End Sub
End Class
