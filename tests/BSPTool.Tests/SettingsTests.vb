''' <summary>
''' Checks that the main window's check boxes and the Explore window's fast-loading choice survive a
''' restart. The test flips every box, turns fast loading on and closes both windows, then starts a
''' new main window and compares its boxes and fast-loading state against the saved BSPTool.ini.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub BothWindowsOptionsAreAsLeftWhenTheProgramStartsAgain()
        Dim main As MainForm = MainWindow("Sample.unr")
        ' Ordering by Name lines up the boxes of both windows for comparison.
        Dim boxes As Func(Of MainForm, IEnumerable(Of CheckBox)) = Function(form) form.ActionsPanel.Controls.OfType(Of CheckBox)().OrderBy(Function(b) b.Name)
        ' Records each box's state after the flip below, so a checked box expects False.
        Dim left As Boolean() = boxes(main).Select(Function(b) Not b.Checked).ToArray()
        For Each box As CheckBox In boxes(main)
            box.Checked = Not box.Checked
        Next
        Answer(AddressOf main.btnExploreBSP.PerformClick, Sub(f)
                                                            CType(f, ExploreForm).FastLoadToolStripMenuItem.PerformClick()
                                                            f.Close()
                                                        End Sub)
        main.Close()

        Dim again As New MainForm
        again.Show()
        ' Lets the new window's load handlers run before its boxes are read.
        Application.DoEvents()
        Assert.Equal(left, boxes(again).Select(Function(b) b.Checked))
        Answer(AddressOf again.btnOpenMap.PerformClick, ChooseFile(again.OpenDlg, CopyOf("Sample.unr")))
        Dim fast As Boolean
        Answer(AddressOf again.btnExploreBSP.PerformClick, Sub(f)
                                                             fast = CType(f, ExploreForm).FastLoading
                                                             CType(f, ExploreForm).FastLoading = False
                                                             f.Close()
                                                         End Sub)
        ' Read while the window stays open, so FastLoading=False must already be saved when the
        ' Explore window closes.
        Dim settings As String = IO.File.ReadAllText("BSPTool.ini")
        again.Close()
        Assert.True(fast)
        Assert.Contains("FastLoading=False", settings)
        Assert.Contains("RemoveVoid=" & again.cbRemoveVoid.Checked, settings)
    End Sub
End Class
