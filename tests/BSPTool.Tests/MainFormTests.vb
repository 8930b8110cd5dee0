Imports UPLib

''' <summary>
''' Each test opens a sample map and either checks how the window took it or ticks a set of save
''' options and checks the file written.
''' </summary>
Public Class MainFormTests
    ' Ticks only the named options, saves with Save map, and gives the saved file
    Private Shared Function SaveWith(form As MainForm, ParamArray ticked As String()) As String
        ' Every box in the actions panel is set, not only the named ones, so no box stays ticked
        ' from the form's defaults; with no names, all are cleared.
        For Each box As CheckBox In form.ActionsPanel.Controls.OfType(Of CheckBox)()
            box.Checked = ticked.Contains(box.Name)
        Next
        Dim file As String = TempMap()
        Answer(AddressOf form.btnSaveMap.PerformClick, ChooseFile(form.SaveDlg, file))
        ' The main window is asserted to be hidden once the save is done.
        Assert.False(form.Visible)
        Return file
    End Function

    Private Shared Function Box(minX As Single, minY As Single, minZ As Single, maxX As Single, maxY As Single, maxZ As Single) As BoundingBox
        ' IsValid is set to 1 because the asserts compare whole BoundingBox values, that field
        ' included.
        Return New BoundingBox With {.Min = New Vector(minX, minY, minZ), .Max = New Vector(maxX, maxY, maxZ), .IsValid = 1}
    End Function

    <Fact>
    Public Sub OpenMapShowsTheOptionsAndThePath()
        Dim form As MainForm = MainWindow("Sample.unr")
        Assert.True(form.ActionsPanel.Visible)
        ' The open button shows the full path of the map that was opened.
        Assert.True(IO.File.Exists(form.btnOpenMap.Text))
        form.Close()
    End Sub

    <Fact>
    Public Sub DroppedMapIsOpened()
        Dim form As New MainForm
        form.Show()
        Dim file As String = CopyOf("Sample.unr")
        Dim drop As New DataObject(DataFormats.FileDrop, New String() {file})
        ' The drop handler is raised directly with a file list holding the one path; key state and
        ' coordinates are 0 and every effect is allowed.
        Invoke(form, "MainForm_DragDrop", form, New DragEventArgs(drop, 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
        Assert.True(form.ActionsPanel.Visible)
        Assert.Equal(file, form.btnOpenMap.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub SavingWithNothingTickedWritesTheMapUnchanged()
        Dim file As String = SaveWith(MainWindow("Sample.unr"))
        ' Compared with the sample under Data, so any change made on save fails the test.
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Data, "Sample.unr")), IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub OldMapWithoutLevelSummarySavesUnchanged()
        ' Old.unr is ticked for level summary removal, and its saved bytes must still match the
        ' file as read.
        Dim file As String = SaveWith(MainWindow("Old.unr"), "cbRemoveLevelSummary")
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Data, "Old.unr")), IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub FixInvisibleSemisolidsGivesTheBrownPolyTheFrontZoneOfItsPlane()
        ' Node 3 gets iZone1 1 and node 4 gets 2.
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Sample.unr"), "cbFixInvisibleSemisolids"))
        Assert.Equal(1, model.Nodes(3).iZone1)
        Assert.Equal(2, model.Nodes(4).iZone1)
    End Sub

    <Fact>
    Public Sub FixMoreInvisibleSemisolidsGivesASemisolidPolyTheZoneInFrontOfIt()
        ' The broader fix sets iZone1 to 1 on nodes 2, 3 and 4, where the narrower one gives node
        ' 4 zone 2.
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Sample.unr"), "cbFixMoreInvisibleSemisolids"))
        Assert.Equal(1, model.Nodes(4).iZone1)
        Assert.Equal(1, model.Nodes(3).iZone1)
        Assert.Equal(1, model.Nodes(2).iZone1)
    End Sub

    <Fact>
    Public Sub FixBigSectionsGrowsRenderBoundsOverTheirSubtrees()
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Sample.unr"), "cbFixRenderBounds"))
        Assert.Equal(Box(-256, -256, 0, 256, 256, 256), model.Bounds(0))
        Assert.Equal(Box(-256, -256, 0, 256, 256, 256), model.Bounds(1))
    End Sub

    <Fact>
    Public Sub FixScreenEdgesDoublesRenderBoundsAboutTheirCentre()
        ' Bounds 1 fits a box from (-16, -16, 240) to (16, 16, 256): centre z 248 and half-height
        ' 8 become 248 ± 16, that is 232 to 264.
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Sample.unr"), "cbEnlargeRenderBounds"))
        Assert.Equal(Box(-32, -32, -8, 32, 32, 24), model.Bounds(0))
        Assert.Equal(Box(-32, -32, 232, 32, 32, 264), model.Bounds(1))
    End Sub

    <Fact>
    Public Sub EnlargedRenderBoundsAreClampedAfterTheyAreFixed()
        ' With both fixes on Big.unr the result is held to ±32768 in x and y and to 32768 at the
        ' top, with -12800 as the asserted floor.
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Big.unr"), "cbFixRenderBounds", "cbEnlargeRenderBounds"))
        Assert.Equal(Box(-32768, -32768, -12800, 32768, 32768, 32768), model.Bounds(0))
    End Sub

    <Fact>
    Public Sub RemoveVoidTurnsZoneZeroInto63()
        ' Zone 0 becomes 63 on whichever side it sat, while node 2, with zones 2 and 1, keeps
        ' them.
        Dim model As Models.Model = ReadModel(SaveWith(MainWindow("Sample.unr"), "cbRemoveVoid"))
        Assert.Equal({63, 63}, {model.Nodes(3).iZone0, model.Nodes(3).iZone1})
        Assert.Equal({63, 1}, {model.Nodes(0).iZone0, model.Nodes(0).iZone1})
        Assert.Equal({2, 1}, {model.Nodes(2).iZone0, model.Nodes(2).iZone1})
    End Sub

    <Fact>
    Public Sub RemoveLevelSummaryRenamesTheName()
        Dim map As New Package(SaveWith(MainWindow("Sample.unr"), "cbRemoveLevelSummary"))
        Assert.Equal(-1, map.FindName("LevelSummary"))
        ' Reference -8 is import 7 by the -n-1 rule; after the save that import's name reads
        ' SpecialEvent and no name LevelSummary remains.
        Assert.Equal("SpecialEvent", map.GetShortObjectName(-8))
    End Sub

    <Fact>
    Public Sub AboutLinkShowsTheAboutText()
        Dim form As MainForm = MainWindow("Sample.unr")
        Dim texts As New List(Of String)
        ' The link handler is raised directly with the label's first link, and the one message it
        ' shows is read.
        Answer(Sub() Invoke(form, "llAbout_LinkClicked", form.llAbout, New LinkLabelLinkClickedEventArgs(form.llAbout.Links(0))), ReadMessage(texts))
        Assert.Equal({Global.BSPTool.My.Resources.AboutText}, texts)
        form.Close()
    End Sub
End Class
