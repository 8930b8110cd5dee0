' A Windows Forms tool that opens a level package, takes its level BSP model, and lets the user
' browse it or apply optional zone and render-bound repairs before saving the package again.
' LoadMap sets the Level, LevelModel and LevelFile fields, which the explore and save handlers
' then read. The save handler edits LevelModel in a fixed order: zone fixes, render-bound rebuild,
' enlargement, then void removal. It writes the model back with SetModel, optionally renames a
' name entry, saves, and closes the form. Six checkbox settings are read from an ini file when the
' form is shown and written back when it closes.
Imports UPLib, UPLib.Types, UPLib.Math, UPLib.PackageClasses

Public Class MainForm

    ''' <summary>
    ''' These three fields are set together by LoadMap and remain Nothing until a file has been
    ''' loaded.
    ''' </summary>
    Private Level As Package
    Private LevelModel As Models.Model
    Private LevelFile As String

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Set directory as the one containing this tool
        My.Computer.FileSystem.CurrentDirectory = My.Application.Info.DirectoryPath

        ' Open settings file if available
        Try
            ' Each line is matched by key prefix, ignoring case, and its value is the text after
            ' the first '='. CBool accepts the "True"/"False" text that FormClosing writes.
            ' Unknown lines are skipped. A bad value throws, and the empty Catch ends reading
            ' there; checkboxes already set keep their new values.
            If IO.File.Exists("BSPTool.ini") Then
                Using reader As New IO.StreamReader("BSPTool.ini")
                    While Not reader.EndOfStream
                        Dim line As String = reader.ReadLine()

                        If line.StartsWith("RemoveVoid=", StringComparison.OrdinalIgnoreCase) Then
                            cbRemoveVoid.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        ElseIf line.StartsWith("FixInvisibleSemisolids=", StringComparison.OrdinalIgnoreCase) Then
                            cbFixInvisibleSemisolids.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        ElseIf line.StartsWith("FixMoreInvisibleSemisolids=", StringComparison.OrdinalIgnoreCase) Then
                            cbFixMoreInvisibleSemisolids.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        ElseIf line.StartsWith("FixRenderBounds=", StringComparison.OrdinalIgnoreCase) Then
                            cbFixRenderBounds.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        ElseIf line.StartsWith("EnlargeRenderBounds=", StringComparison.OrdinalIgnoreCase) Then
                            cbEnlargeRenderBounds.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        ElseIf line.StartsWith("RemoveLevelSummary=", StringComparison.OrdinalIgnoreCase) Then
                            cbRemoveLevelSummary.Checked = CBool(line.Substring(line.IndexOf("=") + 1))
                        End If
                    End While
                End Using
            End If
        Catch
        End Try

        ' Load arg (drag&drop, via right click or file assoc)
        If My.Application.CommandLineArgs.Count = 1 AndAlso IO.File.Exists(My.Application.CommandLineArgs(0)) Then
            ' A load happens only when there is exactly one argument and it names an existing
            ' file.
            LoadMap(My.Application.CommandLineArgs(0))
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Save settings
        Try
            ' Concatenating a Boolean yields "True" or "False", so each line can be parsed back by
            ' the CBool reads in MainForm_Shown.
            SaveSettings(
                             "RemoveVoid=" & cbRemoveVoid.Checked &
                             vbCrLf &
                             "FixInvisibleSemisolids=" & cbFixInvisibleSemisolids.Checked &
                             vbCrLf &
                             "FixMoreInvisibleSemisolids=" & cbFixMoreInvisibleSemisolids.Checked &
                             vbCrLf &
                             "FixRenderBounds=" & cbFixRenderBounds.Checked &
                             vbCrLf &
                             "EnlargeRenderBounds=" & cbEnlargeRenderBounds.Checked &
                             vbCrLf &
                             "RemoveLevelSummary=" & cbRemoveLevelSummary.Checked
                )
        Catch
        End Try
    End Sub

    '
    ' Multi-purpose loading method
    '
    Private Sub LoadMap(file As String)
        Me.Cursor = Cursors.WaitCursor

        ' Load the level 
        LevelFile = file
        ' GetModel returns the model that the save handler edits; those edits reach the package
        ' only through the SetModel call in btnSaveMap_Click.
        Level = New Package(file)
        LevelModel = Models.GetModel(Models.FindLevelModel(Level))

        ' Configure the save dialog to replace the opened file
        SaveDlg.InitialDirectory = IO.Path.GetDirectoryName(file)
        ' The dialog defaults to overwriting the file that was opened.
        SaveDlg.FileName = IO.Path.GetFileName(file)

        ' Show info in the "open" button
        btnOpenMap.Font = New Font(btnOpenMap.Font.FontFamily, 8)
        btnOpenMap.Text = file

        ' Show the panel
        ActionsPanel.Visible = True

        Me.Cursor = Cursors.Default
    End Sub

    '
    ' Drag-and-drop handling
    '
    Private Sub MainForm_DragEnter(sender As Object, e As DragEventArgs) Handles MyBase.DragEnter
        ' Only file drops get an effect, so other dragged data is refused before DragDrop runs.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.All
    End Sub

    Private Sub MainForm_DragDrop(sender As Object, e As DragEventArgs) Handles MyBase.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
            ' When several files are dropped, only the first one is loaded.
            LoadMap(files(0)) ' a single dropped file
        End If
    End Sub

    '
    ' About text
    '
    Private Sub llAbout_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llAbout.LinkClicked
        MessageBox.Show(My.Resources.AboutText, "About")
    End Sub

    '
    ' UI handling
    '
    Private Sub btnOpenMap_Click(sender As Object, e As EventArgs) Handles btnOpenMap.Click
        If OpenDlg.ShowDialog = DialogResult.OK Then LoadMap(OpenDlg.FileName)
    End Sub

    Private Sub btnExploreBSP_Click(sender As Object, e As EventArgs) Handles btnExploreBSP.Click
        ' Both values are handed over before the modal dialog opens.
        ExploreForm.LevelModel = LevelModel
        ExploreForm.LevelFile = LevelFile
        ExploreForm.ShowDialog()
    End Sub

    '
    ' Fix leaf node render bounds
    '
    Private Shared Function CalcRenderBounds(model As Models.Model, iNode As Integer, Optional dontSet As Boolean = False) As BoundingBox
        ' Works post-order and returns the box around every vertex in the subtree at iNode,
        ' including its iChild2 coplanar nodes. A coplanar child is called with dontSet=True, so
        ' its vertices widen the parent's box but not its own stored bound. Its own iChild0 and
        ' iChild1 still update theirs. A stored bound is only ever extended, never shrunk.
        Dim CurBounds As New BoundingBox

        With model.Nodes(iNode)
            ' Iterate through all children
            If .iChild0 <> -1 Then CurBounds.Extend(CalcRenderBounds(model, .iChild0))
            If .iChild1 <> -1 Then CurBounds.Extend(CalcRenderBounds(model, .iChild1))
            If .iChild2 <> -1 Then CurBounds.Extend(CalcRenderBounds(model, .iChild2, True))

            ' Add polys to render bounds
            For i As Integer = 0 To .NumVertices - 1
                ' Vertex i of the node is found through its slot in the vert pool, which indexes
                ' into Points.
                CurBounds.Extend(model.Points(model.Verts(.iVertPool + i).pVertex))
            Next

            If Not dontSet AndAlso .iRenderBound <> -1 Then
                ' The box is read into a local, extended, and assigned back, so the change is
                ' stored even if BoundingBox is a value type.
                Dim RenderBounds As BoundingBox = model.Bounds(.iRenderBound)
                RenderBounds.Extend(CurBounds)
                model.Bounds(.iRenderBound) = RenderBounds
            End If
        End With

        Return CurBounds
    End Function

    '
    ' Attempt to fix invis semisolids caused by misvised TerrainInfo (also affects custom SSs but whatever)
    ' Not sure if it can break polysets with multiple empty nodes but probably not
    '
    Private Shared Sub FixBrownPolys(model As Models.Model, Optional iNode As Integer = 0)
        ' Post-order over iChild0/iChild1. Along the iChild2 chain, each node whose iZone1 is 0
        ' takes the head node's iZone1, or its iZone0 when iZone1 is 0. For example, a head with
        ' iZone0=3 and iZone1=0 gives 3 to every chain node that has iZone1=0. Chain nodes' own
        ' iChild0/iChild1 are not visited from here.
        Dim Node As Models.BspNode = model.Nodes(iNode)

        If Node.iChild0 <> -1 Then FixBrownPolys(model, Node.iChild0)
        If Node.iChild1 <> -1 Then FixBrownPolys(model, Node.iChild1)

        Dim SaveZone As Byte = Node.iZone1
        If SaveZone = 0 Then SaveZone = Node.iZone0

        While Node.iChild2 <> -1
            iNode = Node.iChild2
            Node = model.Nodes(iNode)
            If Node.iZone1 = 0 Then
                Node.iZone1 = SaveZone
                model.Nodes(iNode) = Node
            End If
        End While
    End Sub

    '
    ' Attempt to fix invis semisolids caused by zone portals/rendundant polys next to non-SS
    '
    Public Enum EIsBrushSemiSolid
        ''' <summary>
        ''' Unknown is 0, so a freshly ReDim'd cache starts with every entry unknown.
        ''' </summary>
        Unknown = 0
        No = 1
        Yes = 2
    End Enum
    ''' <summary>
    ''' Indexed by objRef-1. It is sized to the export table only while FixNonbrownPolys runs.
    ''' </summary>
    Private _IsBrushSemiSolid() As EIsBrushSemiSolid
    ''' <summary>
    ''' objRef is 1-based, and the caller must pass a positive value while the cache is allocated.
    ''' The PolyFlags property is read at most once per export and defaults to 0 when absent.
    ''' </summary>
    Private Function IsBrushSemiSolid(objRef As Integer) As Boolean
        If _IsBrushSemiSolid(objRef - 1) <> EIsBrushSemiSolid.Unknown Then _
            Return _IsBrushSemiSolid(objRef - 1) = EIsBrushSemiSolid.Yes

        Dim Props As Properties = Level.ExportTable(objRef - 1).GetProperties()
        Dim PolyFlags As Integer = Props.GetInt("PolyFlags", 0)
        If (PolyFlags And 32) <> 0 Then ' PF_Semisolid
            _IsBrushSemiSolid(objRef - 1) = EIsBrushSemiSolid.Yes
            Return True
        Else
            _IsBrushSemiSolid(objRef - 1) = EIsBrushSemiSolid.No
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same traversal as FixBrownPolys. For each chain node with a real polygon whose surface actor
    ''' is a semisolid brush, it probes the zone just off the face. A nonzero zone there becomes the
    ''' node's iZone1.
    ''' </summary>
    Private Sub FixNonbrownPolys(model As Models.Model, Optional iNode As Integer = 0)
        Dim Node As Models.BspNode = model.Nodes(iNode)

        If Node.iChild0 <> -1 Then FixNonbrownPolys(model, Node.iChild0)
        If Node.iChild1 <> -1 Then FixNonbrownPolys(model, Node.iChild1)

        Dim FirstNode As Models.BspNode = Node

        ' Iterate through coplanar nodes
        While Node.iChild2 <> -1
            iNode = Node.iChild2
            Node = model.Nodes(iNode)
            If Node.NumVertices >= 3 AndAlso Node.iSurf <> -1 Then
                Dim surf As Models.BspSurf = model.Surfs(Node.iSurf)
                ' A nonzero Actor reference counts as True; 0 means the surface has no actor to
                ' check.
                If surf.Actor Then
                    If IsBrushSemiSolid(model.Surfs(Node.iSurf).Actor) Then
                        Dim BasePoint As New Vector(0, 0, 0)
                        ' Calc average vertex position of poly
                        For i As Integer = 0 To Node.NumVertices - 1
                            Dim vect As Vector = model.Points(model.Verts(Node.iVertPool + i).pVertex)
                            BasePoint += vect
                        Next
                        ' For example, vertices (0,0,0), (3,0,0) and (0,3,0) average to (1,1,0). A
                        ' plane of (0,0,1) then gives a test point of (1,1,1).
                        BasePoint /= Node.NumVertices
                        ' Displace by normal
                        Dim checkpoint As Vector
                        Dim plane As New Vector(Node.Plane.X, Node.Plane.Y, Node.Plane.Z)
                        checkpoint = BasePoint + plane
                        ' Test
                        Dim zone As Byte = model.GetLocZone(checkpoint).ZoneNumber
                        ' Zone 0 is treated as no result, and the node is left unchanged.
                        If zone Then
                            Node.iZone1 = zone
                            model.Nodes(iNode) = Node
                        End If
                    End If
                End If
            End If
        End While
    End Sub

    '
    ' Save
    '
    Private Sub btnSaveMap_Click(sender As Object, e As EventArgs) Handles btnSaveMap.Click
        If SaveDlg.ShowDialog = DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor

            ' Modify the level
            If cbFixInvisibleSemisolids.Checked Then
                ' The chain repair runs first. The loop below then copies iZone0 into any
                ' remaining iZone1 of 0, which stays 0 only when both are 0.
                FixBrownPolys(LevelModel)
                ' Make sure no node has zone=0 even if it's awkward (this seems to help against HOMs in mucilage lab so let's keep it)
                For i As Integer = 0 To LevelModel.Nodes.Count - 1
                    Dim node As Models.BspNode = LevelModel.Nodes(i)
                    If node.iZone1 = 0 Then
                        node.iZone1 = node.iZone0
                    End If
                    LevelModel.Nodes(i) = node
                Next
            End If

            If cbFixMoreInvisibleSemisolids.Checked Then
                ' The new array has one Unknown slot per export. Resetting it afterwards means a
                ' later save starts with an empty cache.
                ReDim _IsBrushSemiSolid(Level.ExportTable.Count - 1)
                FixNonbrownPolys(LevelModel)
                ReDim _IsBrushSemiSolid(-1)
            End If

            ' Only the stored bounds matter here; the returned root box is discarded. Because this
            ' runs before enlargement, the rebuilt bounds are enlarged too.
            If cbFixRenderBounds.Checked Then CalcRenderBounds(LevelModel, 0)

            If cbEnlargeRenderBounds.Checked Then
                ' Each box is doubled around its centre, then every axis is clamped to ±&H8000.
                ' For example, Min (0,0,0) and Max (100,200,300) give a centre of (50,100,150) and
                ' a half-size of (50,100,150) doubled to (100,200,300). The result is Min
                ' (-50,-100,-150) and Max (150,300,450).
                For i As Integer = 0 To LevelModel.Bounds.Count - 1
                    Dim bb As BoundingBox = LevelModel.Bounds(i)

                    Dim c As Vector = (bb.Max + bb.Min) / 2
                    Dim b As Vector = (bb.Max - bb.Min) / 2

                    b *= 2

                    bb.Min = c - b
                    bb.Max = c + b

                    bb.Min.X = Math.Min(&H8000, Math.Max(-&H8000, bb.Min.X))
                    bb.Min.Y = Math.Min(&H8000, Math.Max(-&H8000, bb.Min.Y))
                    bb.Min.Z = Math.Min(&H8000, Math.Max(-&H8000, bb.Min.Z))
                    bb.Max.X = Math.Min(&H8000, Math.Max(-&H8000, bb.Max.X))
                    bb.Max.Y = Math.Min(&H8000, Math.Max(-&H8000, bb.Max.Y))
                    bb.Max.Z = Math.Min(&H8000, Math.Max(-&H8000, bb.Max.Z))

                    LevelModel.Bounds(i) = bb
                Next
            End If

            ' This runs after the zone fixes, so it only replaces zeros those fixes left. Both
            ' zone sides get 63.
            If cbRemoveVoid.Checked Then
                For i As Integer = 0 To LevelModel.Nodes.Count - 1
                    Dim node As Models.BspNode = LevelModel.Nodes(i)
                    If node.iZone0 = 0 Then
                        node.iZone0 = 63
                    End If
                    If node.iZone1 = 0 Then
                        node.iZone1 = 63
                    End If
                    LevelModel.Nodes(i) = node
                Next
            End If

            ' All the model edits above enter the package here, before it is saved.
            Models.SetModel(Models.FindLevelModel(Level), LevelModel)

            If cbRemoveLevelSummary.Checked Then
                ' FindName returns -1 when the name is absent. The name-table entry is renamed in
                ' place, so anything referring to that entry now reads SpecialEvent.
                Dim index As Integer = Level.FindName("LevelSummary")
                If index <> -1 Then
                    Level.NameTable(index).Name = "SpecialEvent"
                End If
            End If

            ' Save
            Level.Save(SaveDlg.FileName)

            ' Cleanup after we're done
            Me.Cursor = Cursors.Default
            ' Closing raises FormClosing, which saves the settings. Cancelling the dialog leaves
            ' the level and the form untouched.
            Me.Close()
        End If
    End Sub
End Class
