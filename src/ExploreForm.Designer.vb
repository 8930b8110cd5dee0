<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExploreForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExploreForm))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportOBJToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveVoidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixInvisibleSemisolidsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecalcRenderBoundsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnlargeRenderBoundsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveAllZonesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.WigglePointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpscaleMap2xToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FastLoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cmbChangeZone = New System.Windows.Forms.ComboBox()
        Me.btnChangeZone = New System.Windows.Forms.Button()
        Me.lbYoureHere = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ViewportPanel = New System.Windows.Forms.Panel()
        Me.btnFlipZones = New System.Windows.Forms.Button()
        Me.btnShowCollision = New System.Windows.Forms.Button()
        Me.btnRemoveCollision = New System.Windows.Forms.Button()
        Me.btnRecalcCollision = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbInfo = New System.Windows.Forms.TextBox()
        Me.tvBSP = New System.Windows.Forms.TreeView()
        Me.ilBSP = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.OpenOBJDlg = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Gray
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(617, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ToolStripSeparator2, Me.ImportOBJToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.OpenToolStripMenuItem.Text = "Open UNR"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.SaveToolStripMenuItem.Text = "Save UNR"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.BackColor = System.Drawing.Color.Gray
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(128, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        'ImportOBJToolStripMenuItem
        '
        Me.ImportOBJToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.ImportOBJToolStripMenuItem.Name = "ImportOBJToolStripMenuItem"
        Me.ImportOBJToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.ImportOBJToolStripMenuItem.Text = "Import OBJ"
        Me.ImportOBJToolStripMenuItem.Visible = False
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveVoidToolStripMenuItem, Me.FixInvisibleSemisolidsToolStripMenuItem, Me.RecalcRenderBoundsToolStripMenuItem, Me.EnlargeRenderBoundsToolStripMenuItem, Me.RemoveAllZonesToolStripMenuItem, Me.ToolStripSeparator1, Me.WigglePointsToolStripMenuItem, Me.UpscaleMap2xToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'RemoveVoidToolStripMenuItem
        '
        Me.RemoveVoidToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.RemoveVoidToolStripMenuItem.Name = "RemoveVoidToolStripMenuItem"
        Me.RemoveVoidToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RemoveVoidToolStripMenuItem.Text = "Fix lethal holes"
        '
        'FixInvisibleSemisolidsToolStripMenuItem
        '
        Me.FixInvisibleSemisolidsToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.FixInvisibleSemisolidsToolStripMenuItem.Name = "FixInvisibleSemisolidsToolStripMenuItem"
        Me.FixInvisibleSemisolidsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.FixInvisibleSemisolidsToolStripMenuItem.Text = "Fix invisible semisolids"
        '
        'RecalcRenderBoundsToolStripMenuItem
        '
        Me.RecalcRenderBoundsToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.RecalcRenderBoundsToolStripMenuItem.Name = "RecalcRenderBoundsToolStripMenuItem"
        Me.RecalcRenderBoundsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RecalcRenderBoundsToolStripMenuItem.Text = "Fix render bounds"
        '
        'EnlargeRenderBoundsToolStripMenuItem
        '
        Me.EnlargeRenderBoundsToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.EnlargeRenderBoundsToolStripMenuItem.Name = "EnlargeRenderBoundsToolStripMenuItem"
        Me.EnlargeRenderBoundsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.EnlargeRenderBoundsToolStripMenuItem.Text = "Enlarge render bounds"
        '
        'RemoveAllZonesToolStripMenuItem
        '
        Me.RemoveAllZonesToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.RemoveAllZonesToolStripMenuItem.Name = "RemoveAllZonesToolStripMenuItem"
        Me.RemoveAllZonesToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RemoveAllZonesToolStripMenuItem.Text = "Remove all zones"
        Me.RemoveAllZonesToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.BackColor = System.Drawing.Color.Gray
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(190, 6)
        '
        'WigglePointsToolStripMenuItem
        '
        Me.WigglePointsToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.WigglePointsToolStripMenuItem.Name = "WigglePointsToolStripMenuItem"
        Me.WigglePointsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.WigglePointsToolStripMenuItem.Text = "Wiggle points"
        Me.WigglePointsToolStripMenuItem.Visible = False
        '
        'UpscaleMap2xToolStripMenuItem
        '
        Me.UpscaleMap2xToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.UpscaleMap2xToolStripMenuItem.Name = "UpscaleMap2xToolStripMenuItem"
        Me.UpscaleMap2xToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.UpscaleMap2xToolStripMenuItem.Text = "Upscale map 2x"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FastLoadToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'FastLoadToolStripMenuItem
        '
        Me.FastLoadToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.FastLoadToolStripMenuItem.Name = "FastLoadToolStripMenuItem"
        Me.FastLoadToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.FastLoadToolStripMenuItem.Text = "Fast loading"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.BackColor = System.Drawing.Color.Gray
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(106, 22)
        Me.HelpToolStripMenuItem1.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.BackColor = System.Drawing.Color.Gray
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.Black
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmbChangeZone)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnChangeZone)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbYoureHere)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ViewportPanel)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnFlipZones)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnShowCollision)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnRemoveCollision)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnRecalcCollision)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbInfo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tvBSP)
        Me.SplitContainer1.Size = New System.Drawing.Size(617, 385)
        Me.SplitContainer1.SplitterDistance = 399
        Me.SplitContainer1.TabIndex = 1
        '
        'cmbChangeZone
        '
        Me.cmbChangeZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbChangeZone.BackColor = System.Drawing.Color.Black
        Me.cmbChangeZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChangeZone.ForeColor = System.Drawing.Color.White
        Me.cmbChangeZone.FormattingEnabled = True
        Me.cmbChangeZone.Location = New System.Drawing.Point(239, 364)
        Me.cmbChangeZone.Name = "cmbChangeZone"
        Me.cmbChangeZone.Size = New System.Drawing.Size(121, 21)
        Me.cmbChangeZone.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cmbChangeZone, "Change the zone in camera's location to this.")
        '
        'btnChangeZone
        '
        Me.btnChangeZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeZone.ForeColor = System.Drawing.Color.White
        Me.btnChangeZone.Location = New System.Drawing.Point(360, 363)
        Me.btnChangeZone.Name = "btnChangeZone"
        Me.btnChangeZone.Size = New System.Drawing.Size(38, 22)
        Me.btnChangeZone.TabIndex = 2
        Me.btnChangeZone.Text = "Set"
        Me.ToolTip1.SetToolTip(Me.btnChangeZone, "Change the zone in camera's location to this.")
        Me.btnChangeZone.UseVisualStyleBackColor = True
        '
        'lbYoureHere
        '
        Me.lbYoureHere.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbYoureHere.AutoSize = True
        Me.lbYoureHere.ForeColor = System.Drawing.Color.White
        Me.lbYoureHere.Location = New System.Drawing.Point(73, 367)
        Me.lbYoureHere.Name = "lbYoureHere"
        Me.lbYoureHere.Size = New System.Drawing.Size(0, 13)
        Me.lbYoureHere.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 367)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "You're here:"
        '
        'ViewportPanel
        '
        Me.ViewportPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewportPanel.Cursor = System.Windows.Forms.Cursors.Cross
        Me.ViewportPanel.Location = New System.Drawing.Point(0, 0)
        Me.ViewportPanel.Name = "ViewportPanel"
        Me.ViewportPanel.Size = New System.Drawing.Size(399, 363)
        Me.ViewportPanel.TabIndex = 0
        '
        'btnFlipZones
        '
        Me.btnFlipZones.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFlipZones.Location = New System.Drawing.Point(3, 117)
        Me.btnFlipZones.Name = "btnFlipZones"
        Me.btnFlipZones.Size = New System.Drawing.Size(75, 23)
        Me.btnFlipZones.TabIndex = 5
        Me.btnFlipZones.Text = "Flip zones"
        Me.btnFlipZones.UseVisualStyleBackColor = True
        Me.btnFlipZones.Visible = False
        '
        'btnShowCollision
        '
        Me.btnShowCollision.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowCollision.Location = New System.Drawing.Point(162, 93)
        Me.btnShowCollision.Name = "btnShowCollision"
        Me.btnShowCollision.Size = New System.Drawing.Size(52, 23)
        Me.btnShowCollision.TabIndex = 4
        Me.btnShowCollision.Text = "Show"
        Me.btnShowCollision.UseVisualStyleBackColor = True
        Me.btnShowCollision.Visible = False
        '
        'btnRemoveCollision
        '
        Me.btnRemoveCollision.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveCollision.Location = New System.Drawing.Point(106, 93)
        Me.btnRemoveCollision.Name = "btnRemoveCollision"
        Me.btnRemoveCollision.Size = New System.Drawing.Size(55, 23)
        Me.btnRemoveCollision.TabIndex = 3
        Me.btnRemoveCollision.Text = "Remove"
        Me.ToolTip1.SetToolTip(Me.btnRemoveCollision, "Remove selected node's collision")
        Me.btnRemoveCollision.UseVisualStyleBackColor = True
        '
        'btnRecalcCollision
        '
        Me.btnRecalcCollision.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRecalcCollision.Location = New System.Drawing.Point(51, 93)
        Me.btnRecalcCollision.Name = "btnRecalcCollision"
        Me.btnRecalcCollision.Size = New System.Drawing.Size(54, 23)
        Me.btnRecalcCollision.TabIndex = 3
        Me.btnRecalcCollision.Text = "Recalc"
        Me.ToolTip1.SetToolTip(Me.btnRecalcCollision, "Recalculate selected node's collision")
        Me.btnRecalcCollision.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 97)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Collision:"
        '
        'tbInfo
        '
        Me.tbInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbInfo.BackColor = System.Drawing.Color.Gray
        Me.tbInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbInfo.ForeColor = System.Drawing.Color.Black
        Me.tbInfo.Location = New System.Drawing.Point(0, 140)
        Me.tbInfo.Multiline = True
        Me.tbInfo.Name = "tbInfo"
        Me.tbInfo.ReadOnly = True
        Me.tbInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbInfo.Size = New System.Drawing.Size(214, 245)
        Me.tbInfo.TabIndex = 1
        Me.tbInfo.WordWrap = False
        '
        'tvBSP
        '
        Me.tvBSP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvBSP.BackColor = System.Drawing.Color.Gray
        Me.tvBSP.ForeColor = System.Drawing.Color.Black
        Me.tvBSP.HideSelection = False
        Me.tvBSP.ImageIndex = 0
        Me.tvBSP.ImageList = Me.ilBSP
        Me.tvBSP.Location = New System.Drawing.Point(0, 0)
        Me.tvBSP.Name = "tvBSP"
        Me.tvBSP.SelectedImageIndex = 0
        Me.tvBSP.Size = New System.Drawing.Size(214, 93)
        Me.tvBSP.TabIndex = 0
        '
        'ilBSP
        '
        Me.ilBSP.ImageStream = CType(resources.GetObject("ilBSP.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilBSP.TransparentColor = System.Drawing.Color.Transparent
        Me.ilBSP.Images.SetKeyName(0, "I_Node.PNG")
        Me.ilBSP.Images.SetKeyName(1, "I_Leaf.PNG")
        Me.ilBSP.Images.SetKeyName(2, "I_Coplanar.PNG")
        '
        'OpenDlg
        '
        Me.OpenDlg.Filter = "UNR files|*.unr|All files|*.*"
        '
        'SaveDlg
        '
        Me.SaveDlg.Filter = "UNR files|*.unr|All files|*.*"
        '
        'OpenOBJDlg
        '
        Me.OpenOBJDlg.Filter = "Wavefront OBJ|*.obj|All files|*.*"
        '
        'ExploreForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(617, 409)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "ExploreForm"
        Me.Text = "BSP Tool"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvBSP As System.Windows.Forms.TreeView
    Friend WithEvents tbInfo As System.Windows.Forms.TextBox
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ilBSP As System.Windows.Forms.ImageList
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbYoureHere As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ViewportPanel As System.Windows.Forms.Panel
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveVoidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WigglePointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportOBJToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpscaleMap2xToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenOBJDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmbChangeZone As System.Windows.Forms.ComboBox
    Friend WithEvents btnChangeZone As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnRemoveCollision As System.Windows.Forms.Button
    Friend WithEvents btnRecalcCollision As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnlargeRenderBoundsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecalcRenderBoundsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveAllZonesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFlipZones As System.Windows.Forms.Button
    Friend WithEvents btnShowCollision As System.Windows.Forms.Button
    Friend WithEvents FixInvisibleSemisolidsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FastLoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
End Class
