Imports System.Reflection
Imports UPLib

''' <summary>
''' Each test opens a sample map in the main window, brings up the BSP explorer and drives it
''' through its buttons, menu items and event handlers, reaching private members such as the GL view
''' by reflection and checking the model it edits in memory.
''' </summary>
Public Class ExploreFormTests
    ' Opens the map in the main window, and runs look in the window that "Explore the BSP" shows
    Private Shared Sub Explore(map As String, look As Action(Of ExploreForm))
        Dim main As MainForm = MainWindow(map)
        ' look is handed the window that the click brings up, cast to ExploreForm, and that window
        ' is closed once look returns.
        Answer(AddressOf main.btnExploreBSP.PerformClick, Sub(f)
                                                            look(CType(f, ExploreForm))
                                                            f.Close()
                                                        End Sub)
        main.Close()
    End Sub

    Private Shared Function View(form As ExploreForm) As GLViewControl
        ' myGLView is not public, so it is fetched as a non-public instance property; if the name
        ' no longer matches, GetProperty returns Nothing and the call throws a
        ' NullReferenceException instead of returning no view.
        Return CType(GetType(ExploreForm).GetProperty("myGLView", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), GLViewControl)
    End Function

    Private Shared Function Entry(form As ExploreForm, ParamArray path As String()) As TreeNode
        ' Walks down from the first root entry of the tree, one level per path element.
        Dim node As TreeNode = form.tvBSP.Nodes(0)
        For Each text As String In path
            ' Matching is by prefix and the first hit wins, so "Front node 1" would also accept an
            ' entry reading "Front node 12" if it came first; First throws
            ' InvalidOperationException when no child matches, failing the test at once.
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith(text))
        Next
        Return node
    End Function

    ' A mouse event on the view, with the pointer there
    Private Shared Sub Mouse(form As ExploreForm, handler As String, buttons As MouseButtons, x As Integer, y As Integer)
        ' The pointer is placed on the same point before the handler runs, because the drag
        ' handlers' edge wrapping is checked through Cursor.Position in the wrapping test below.
        Cursor.Position = View(form).PointToScreen(New Point(x, y))
        ' The event carries one click and no wheel delta, at the same view-relative coordinates
        ' the pointer was moved to.
        Invoke(form, handler, View(form), New MouseEventArgs(buttons, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' The same checks run before and after another map is opened, so an explorer built once and
    ''' reused would still show the first map's model and fail the second pass.
    ''' </summary>
    <Fact>
    Public Sub ExploreShowsTheMapOpenedInTheMainWindowEachTime()
        Dim main As MainForm = MainWindow("Sample.unr")
        Dim look As Action(Of Form) =
            Sub(f)
                Dim form As ExploreForm = CType(f, ExploreForm)
                ' Assert.Same needs the very model object the main window holds in its LevelModel
                ' field, read at check time, not an equal copy.
                Assert.Same(Field(main, "LevelModel"), View(form).Model)
                ' The title, save folder and save file name all come from the map path shown on
                ' the open button; a map at Maps\Sample.unr gives the title "Sample - BSP Viewer",
                ' the folder Maps and the file name Sample.unr.
                Assert.Equal(IO.Path.GetFileNameWithoutExtension(main.btnOpenMap.Text) & " - BSP Viewer", form.Text)
                Assert.Equal(IO.Path.GetDirectoryName(main.btnOpenMap.Text), form.SaveDlg.InitialDirectory)
                Assert.Equal(IO.Path.GetFileName(main.btnOpenMap.Text), form.SaveDlg.FileName)
                Assert.Equal("Root node 0", form.tvBSP.Nodes(0).Text)
                ' Zone entries read "number. actor", with zone 0 listed as "(void)"; the numbers
                ' need not run on, as 63 follows 2 here.
                Assert.Equal({"0. (void)", "1. ZoneInfo0", "2. ZoneInfo1", "63. LevelInfo"}, form.cmbChangeZone.Items.Cast(Of String)())
                ' The position line is already filled in when the window opens, before any camera
                ' move.
                Assert.StartsWith("iLeaf: ", form.lbYoureHere.Text)
                f.Close()
            End Sub
        Answer(AddressOf main.btnExploreBSP.PerformClick, look)
        ' Opening Big.unr changes both LevelModel and the path on the button, which the second
        ' explore must pick up.
        Answer(AddressOf main.btnOpenMap.PerformClick, ChooseFile(main.OpenDlg, CopyOf("Big.unr")))
        Answer(AddressOf main.btnExploreBSP.PerformClick, look)
        main.Close()
    End Sub

    ''' <summary>
    ''' Selecting a tree entry both fills the info box and highlights the node in the view; a leaf
    ''' has no node, so the box empties and the selection index drops to -1.
    ''' </summary>
    <Fact>
    Public Sub SelectingATreeEntryShowsItsInfo()
        Explore("Sample.unr",
            Sub(form)
                ' Entry matches by prefix, so this is the first root child whose text starts with
                ' "Coplanar 3", the node asserted as index 3 below.
                form.tvBSP.SelectedNode = Entry(form, "Coplanar 3")
                Assert.Contains("Source: Brush1, poly 3", form.tbInfo.Text)
                Assert.Contains("iFrontZone: 0", form.tbInfo.Text)
                Assert.Equal(3, View(form).iSelectedNode)
                form.tvBSP.SelectedNode = Entry(form, "Back leaf 0, zone 0")
                Assert.Equal("", form.tbInfo.Text)
                Assert.Equal(-1, View(form).iSelectedNode)
            End Sub)
    End Sub

    ''' <summary>
    ''' Traced from heading 0 at (0, 0, 64): a 50-pixel move with both buttons shifts x by 200, so 4
    ''' units per pixel sideways; a further (10, 10) move with only the right button turns by 1.8 =
    ''' 10 × 0.18 from the horizontal part; a 10-pixel upward move with the left button takes y from
    ''' 0 to -40 at the same 4 units per pixel while x stays 200.
    ''' </summary>
    <Fact>
    Public Sub DraggingMovesTheCameraAndTellsWhereItIs()
        Explore("Sample.unr",
            Sub(form)
                Dim glView As GLViewControl = View(form)
                glView.CameraPosition = New Vector(0, 0, 64)
                glView.CameraRotationH = 0
                ' Both buttons: right moves sideways, through the portal at x = 128 into zone 2
                Mouse(form, "myGLView_MouseDown", MouseButtons.Left, 100, 100)
                ' The second press adds the right button to a drag the left already began; the
                ' move then reports both buttons held.
                Mouse(form, "myGLView_MouseDown", MouseButtons.Right, 100, 100)
                Mouse(form, "myGLView_MouseMove", MouseButtons.Left Or MouseButtons.Right, 150, 100)
                Assert.Equal(New Vector(200, 0, 64), glView.CameraPosition)
                ' After crossing the portal the position line is recomputed from the new camera
                ' point.
                Assert.Equal("iLeaf: 3, ZoneNumber: 2, ZoneActor: ZoneInfo1", form.lbYoureHere.Text)
                ' Letting go of the left button leaves the right one: looking around
                Mouse(form, "myGLView_MouseUp", MouseButtons.Left, 150, 100)
                Mouse(form, "myGLView_MouseMove", MouseButtons.Right, 160, 110)
                ' Precision 3 compares to three decimal places, absorbing float error in 10 ×
                ' 0.18.
                Assert.Equal(1.8, glView.CameraRotationH, 3)
                Mouse(form, "myGLView_MouseUp", MouseButtons.Right, 160, 110)
                ' Left: up moves forward
                glView.CameraRotationH = 0
                ' The heading is reset so that forward lies along -y, as the y of -40 below shows.
                Mouse(form, "myGLView_MouseDown", MouseButtons.Left, 160, 110)
                Mouse(form, "myGLView_MouseMove", MouseButtons.Left, 160, 100)
                Assert.Equal(200, glView.CameraPosition.X, 3)
                Assert.Equal(-40, glView.CameraPosition.Y, 3)
                Mouse(form, "myGLView_MouseUp", MouseButtons.Left, 160, 100)
            End Sub)
    End Sub

    <Fact>
    Public Sub ADragMovesThePointerOnlyToWrapItAtTheViewsEdges()
        Explore("Sample.unr",
            Sub(form)
                Dim glView As GLViewControl = View(form)
                Dim down As New MouseEventArgs(MouseButtons.Left, 1, 100, 90, 0)
                Cursor.Position = glView.PointToScreen(New Point(100, 90))
                ' Pending messages, such as a move raised by placing the pointer, are handled
                ' before the counter is attached, so they are not counted.
                Application.DoEvents()
                ' Inside the view the pointer stays put: moving it raises another move, a loop under Mono
                Dim moves As Integer = 0
                ' Counts every MouseMove the view raises from here on, including one caused by a
                ' handler setting Cursor.Position.
                AddHandler glView.MouseMove, Sub() moves += 1
                Invoke(form, "myGLView_MouseDown", glView, down)
                ' A move to the very point of the press, inside the view, must leave the pointer
                ' where it is.
                Invoke(form, "myGLView_MouseMove", glView, down)
                ' Lets any move the handler might have raised arrive before the count is read.
                Application.DoEvents()
                Assert.Equal(0, moves)
                ' Past the right edge it wraps one width to the left, and the camera turns by the move alone
                Invoke(form, "myGLView_MouseDown", glView, down)
                ' The fresh press at x = 100 restarts the drag, so the turn is measured from here.
                Dim turn As Double = glView.CameraRotationH
                Mouse(form, "myGLView_MouseMove", MouseButtons.Left, glView.Width + 5, 90)
                Assert.Equal(glView.PointToScreen(New Point(5, 90)), Cursor.Position)
                ' The turn is 0.18 per pixel of the full move, (Width + 5) - 100 = Width - 95, not
                ' of the wrapped position; at a width of 400 that would be 305 × 0.18 = 54.9.
                Assert.Equal(turn + (glView.Width - 95) * 0.18, glView.CameraRotationH, 3)
                Mouse(form, "myGLView_MouseMove", MouseButtons.Left, 10, 90)
                ' After the wrap the drag carries on from x = 5, so the move to 10 adds 5 pixels:
                ' Width - 90 in all, 55.8 at a width of 400.
                Assert.Equal(turn + (glView.Width - 90) * 0.18, glView.CameraRotationH, 3)
                Mouse(form, "myGLView_MouseUp", MouseButtons.Left, 5, 90)
            End Sub)
    End Sub

    <Fact>
    Public Sub SetChangesTheZoneAtTheCamera()
        Explore("Sample.unr",
            Sub(form)
                Dim glView As GLViewControl = View(form)
                glView.CameraPosition = New Vector(0, 0, 64)
                ' Entry 2 is "2. ZoneInfo1", so the camera's zone becomes 2 and the position line
                ' follows at once.
                form.cmbChangeZone.SelectedIndex = 2
                form.btnChangeZone.PerformClick()
                Assert.Equal(2, glView.Model.GetLocZone(glView.CameraPosition).ZoneNumber)
                Assert.StartsWith("iLeaf: 2, ZoneNumber: 2", form.lbYoureHere.Text)
                ' Behind the portal, with the last entry: zone 63
                glView.CameraPosition = New Vector(200, 0, 64)
                ' Entry 3 is "63. LevelInfo": the zone set is the number in the entry's text, 63,
                ' not its list position 3.
                form.cmbChangeZone.SelectedIndex = 3
                form.btnChangeZone.PerformClick()
                ' Node 2 was read with zones 2 and 1, as the flip test shows; here the first set
                ' gives its 1 side zone 2 and the second gives its other side 63.
                Assert.Equal({63, 2}, {glView.Model.Nodes(2).iZone0, glView.Model.Nodes(2).iZone1})
            End Sub)
    End Sub

    ''' <summary>
    ''' The new hull is asserted to be appended at the end of LeafHulls, so its index equals the
    ''' count read before the click.
    ''' </summary>
    <Fact>
    Public Sub CollisionRecalcAndRemoveChangeTheSelectedNodesHull()
        Explore("Sample.unr",
            Sub(form)
                Dim model As Models.Model = View(form).Model
                ' Selects node 2, reached as the front child of node 1 under the root.
                form.tvBSP.SelectedNode = Entry(form, "Front node 1", "Front node 2")
                Dim hull As Integer = model.LeafHulls.Count
                form.btnRecalcCollision.PerformClick()
                Assert.Equal(hull, model.Nodes(2).iCollisionBound)
                Dim nodes As List(Of Integer) = Nothing, box As BoundingBox
                model.GetLeafHull(hull, nodes, box)
                Assert.Equal({1 << 30, 1 Or 1 << 30, 2}, nodes)
                ' The asserted box is flat at x = 128, spanning y from -256 to 256 and z from 0 to
                ' 256.
                Assert.Equal({New Vector(128, -256, 0), New Vector(128, 256, 256)}, {box.Min, box.Max})
                form.btnRemoveCollision.PerformClick()
                ' -1 marks a node with no collision hull.
                Assert.Equal(-1, model.Nodes(2).iCollisionBound)
            End Sub)
    End Sub

    ''' <summary>
    ''' Opening from the explorer's own menu replaces the model and retitles the window; saving with
    ''' no edits must reproduce the opened file byte for byte.
    ''' </summary>
    <Fact>
    Public Sub OpenAndSaveUNR()
        Explore("Sample.unr",
            Sub(form)
                Dim big As String = CopyOf("Big.unr"), saved As String = TempMap()
                Answer(AddressOf form.OpenToolStripMenuItem.PerformClick, ChooseFile(form.OpenDlg, big))
                Assert.Equal(IO.Path.GetFileNameWithoutExtension(big) & " - BSP Viewer", form.Text)
                ' Node 1's W of -25600 checks that the view now holds Big.unr's model.
                Assert.Equal(25600, View(form).Model.Nodes(1).Plane.W * -1)
                Answer(AddressOf form.SaveToolStripMenuItem.PerformClick, ChooseFile(form.SaveDlg, saved))
                Assert.Equal(IO.File.ReadAllBytes(big), IO.File.ReadAllBytes(saved))
                Assert.Equal(IO.Path.GetFileNameWithoutExtension(saved) & " - BSP Viewer", form.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub FixLethalHolesTurnsZoneZeroInto63()
        Explore("Sample.unr",
            Sub(form)
                form.RemoveVoidToolStripMenuItem.PerformClick()
                Dim nodes As List(Of Models.BspNode) = View(form).Model.Nodes
                ' The ten bytes are iZone0 and iZone1 of nodes 0 to 4 in turn; every 0 has become
                ' 63.
                Assert.Equal(New Byte() {63, 1, 63, 1, 2, 1, 63, 63, 2, 2}, nodes.SelectMany(Function(n) {n.iZone0, n.iZone1}))
            End Sub)
    End Sub

    <Fact>
    Public Sub FixInvisibleSemisolidsGivesTheBrownPolyTheFrontZoneOfItsPlane()
        Explore("Sample.unr",
            Sub(form)
                form.FixInvisibleSemisolidsToolStripMenuItem.PerformClick()
                Assert.Equal(1, View(form).Model.Nodes(3).iZone1)
            End Sub)
    End Sub

    <Fact>
    Public Sub FixRenderBoundsGrowsThemOverTheirSubtrees()
        Explore("Sample.unr",
            Sub(form)
                form.RecalcRenderBoundsToolStripMenuItem.PerformClick()
                Dim room As New BoundingBox With {.Min = New Vector(-256, -256, 0), .Max = New Vector(256, 256, 256), .IsValid = 1}
                ' BoundingBox equality includes IsValid, so the expected box sets it to 1; both
                ' bounds become -256 to 256 across and 0 to 256 high.
                Assert.Equal(Of BoundingBox)({room, room}, View(form).Model.Bounds)
            End Sub)
    End Sub

    <Fact>
    Public Sub EnlargeRenderBoundsDoublesThemAboutTheirCentre()
        Explore("Sample.unr",
            Sub(form)
                form.EnlargeRenderBoundsToolStripMenuItem.PerformClick()
                ' Doubling about the centre: a box from (-16, -16, 0) to (16, 16, 16) has centre
                ' (0, 0, 8) and half-sizes (16, 16, 8), which double to give exactly this result.
                Assert.Equal({New Vector(-32, -32, -8), New Vector(32, 32, 24)}, {View(form).Model.Bounds(0).Min, View(form).Model.Bounds(0).Max})
            End Sub)
    End Sub

    <Fact>
    Public Sub UpscaleDoublesTheMapAndHalvesEachTextureVectorOnce()
        Explore("Sample.unr",
            Sub(form)
                ' before is read afresh from the untouched sample file, since the upscale changes
                ' the view's model in place.
                Dim before As Models.Model = ReadModel(IO.Path.Combine(Data, "Sample.unr")), model As Models.Model = View(form).Model
                form.UpscaleMap2xToolStripMenuItem.PerformClick()
                Assert.Equal(before.Points.Select(Function(p) p * 2), model.Points)
                ' Only W is compared: doubling every point doubles each plane's distance term
                ' while its direction stays put.
                Assert.Equal(before.Nodes.Select(Function(n) n.Plane.W * 2), model.Nodes.Select(Function(n) n.Plane.W))
                Assert.Equal(before.Bounds(1).Max * 2, model.Bounds(1).Max)
                Dim nodes As List(Of Integer) = Nothing, box As BoundingBox
                model.GetLeafHull(model.Nodes(1).iCollisionBound, nodes, box)
                Assert.Equal(New Vector(512, 512, 512), box.Max)
                ' The first three vectors are left as read and each later one is halved exactly
                ' once; a second halving would show here as v / 4.
                Assert.Equal(before.Vectors.Take(3), model.Vectors.Take(3))
                Assert.Equal(before.Vectors.Skip(3).Select(Function(v) v / 2), model.Vectors.Skip(3))
            End Sub)
    End Sub

    ''' <summary>
    ''' The flip, remove-all-zones and wiggle handlers are reached by name through Invoke rather
    ''' than by clicking a control.
    ''' </summary>
    <Fact>
    Public Sub HiddenRemoveAllZonesWigglePointsAndFlipZones()
        Explore("Sample.unr",
            Sub(form)
                Dim model As Models.Model = View(form).Model, points As New List(Of Vector)(model.Points)
                form.tvBSP.SelectedNode = Entry(form, "Front node 1", "Front node 2")
                ' Flipping swaps the selected node's two zones, from 2 and 1 to 1 and 2.
                Invoke(form, "btnFlipZones_Click", form, EventArgs.Empty)
                Assert.Equal({1, 2}, {model.Nodes(2).iZone0, model.Nodes(2).iZone1})
                form.tvBSP.SelectedNode = Entry(form, "Back leaf 0, zone 0")
                ' Flipping with a leaf selected is only required not to throw.
                Invoke(form, "btnFlipZones_Click", form, EventArgs.Empty)
                Invoke(form, "RemoveAllZonesToolStripMenuItem_Click", form, EventArgs.Empty)
                Assert.All(model.Nodes, Sub(n) Assert.Equal({63, 63}, {n.iZone0, n.iZone1}))
                Invoke(form, "WigglePointsToolStripMenuItem_Click", form, EventArgs.Empty)
                For i As Integer = 0 To points.Count - 1
                    Dim moved As Vector = model.Points(i) - points(i)
                    ' Each axis moves by at least -32 and by less than 32; the NotEqual below
                    ' makes sure the wiggle moved something.
                    Assert.True({moved.X, moved.Y, moved.Z}.All(Function(d) d >= -32 AndAlso d < 32))
                Next
                Assert.NotEqual(points, model.Points)
            End Sub)
    End Sub

    <Fact>
    Public Sub FastLoadingHidesTheSidebar()
        Explore("Sample.unr",
            Sub(form)
                ' Checking Fast load hides the split container; unchecking it shows the container
                ' again.
                form.FastLoadToolStripMenuItem.PerformClick()
                Assert.True(form.FastLoadToolStripMenuItem.Checked)
                Assert.False(form.SplitContainer1.Visible)
                form.FastLoadToolStripMenuItem.PerformClick()
                Assert.True(form.SplitContainer1.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndAboutShowTheirTexts()
        Explore("Sample.unr",
            Sub(form)
                Dim texts As New List(Of String)
                Answer(AddressOf form.HelpToolStripMenuItem1.PerformClick, ReadMessage(texts))
                Answer(AddressOf form.AboutToolStripMenuItem.PerformClick, ReadMessage(texts))
                ' Messages are collected in the order shown, so Help's text must come before
                ' About's.
                Assert.Equal({Global.BSPTool.My.Resources.HelpText, Global.BSPTool.My.Resources.AboutText}, texts)
            End Sub)
    End Sub

    Private Shared Function Polygon(model As Models.Model, n As Models.BspNode) As IEnumerable(Of Vector)
        ' A node's polygon is NumVertices consecutive entries of Verts from iVertPool, each naming
        ' a point through pVertex.
        Return Enumerable.Range(n.iVertPool, n.NumVertices).Select(Function(v) model.Points(model.Verts(v).pVertex))
    End Function

    ' Points of the node's polygon and of the nodes below it
    Private Shared Function Below(model As Models.Model, iNode As Integer) As IEnumerable(Of Vector)
        ' -1 marks a missing child and ends the recursion.
        If iNode = -1 Then Return {}
        Dim n As Models.BspNode = model.Nodes(iNode)
        ' All three children are followed, so the result covers the node and its whole subtree.
        Return Polygon(model, n).Concat(Below(model, n.iChild0)).Concat(Below(model, n.iChild1)).Concat(Below(model, n.iChild2))
    End Function

    <Fact>
    Public Sub ImportOBJBuildsABspOfTheBox()
        Explore("Sample.unr",
            Sub(form)
                Dim texts As New List(Of String), saved As String = TempMap()
                ' The handler is invoked by name and answered in turn: the file dialog first, then
                ' two messages.
                Answer(Sub() Invoke(form, "ImportOBJToolStripMenuItem_Click", form, EventArgs.Empty),
                       ChooseFile(form.OpenOBJDlg, IO.Path.Combine(Data, "Box.obj")), ReadMessage(texts), ReadMessage(texts))
                Assert.Equal({"Building BSP tree", "Done"}, texts)
                Dim model As Models.Model = View(form).Model
                Assert.Equal(6, model.Nodes.Count)
                ' Twenty is the asserted count of points under the root's iChild0 and iChild1,
                ' leaving out the root's own polygon and its iChild2 subtree.
                Assert.Equal(20, Below(model, model.Nodes(0).iChild0).Count() + Below(model, model.Nodes(0).iChild1).Count())
                For Each node As Models.BspNode In model.Nodes
                    ' Every polygon lies on its own node's plane within 0.01.
                    Assert.All(Polygon(model, node), Sub(p) Assert.InRange(node.Plane.Dot(p), -0.01, 0.01))
                    ' Points under iChild0 must not be in front of the plane and points under
                    ' iChild1 not behind it; the 0.01 slack lets points on the plane pass on
                    ' either side.
                    Assert.All(Below(model, node.iChild0), Sub(p) Assert.True(node.Plane.Dot(p) < 0.01))
                    Assert.All(Below(model, node.iChild1), Sub(p) Assert.True(node.Plane.Dot(p) > -0.01))
                Next
                Answer(AddressOf form.SaveToolStripMenuItem.PerformClick, ChooseFile(form.SaveDlg, saved))
                ' Saving and reading back must keep every plane, in node order.
                Assert.Equal(model.Nodes.Select(Function(n) n.Plane), ReadModel(saved).Nodes.Select(Function(n) n.Plane))
            End Sub)
    End Sub
End Class
