<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog()
        Me.cbRemoveLevelSummary = New System.Windows.Forms.CheckBox()
        Me.cbRemoveVoid = New System.Windows.Forms.CheckBox()
        Me.cbFixInvisibleSemisolids = New System.Windows.Forms.CheckBox()
        Me.cbFixMoreInvisibleSemisolids = New System.Windows.Forms.CheckBox()
        Me.cbFixRenderBounds = New System.Windows.Forms.CheckBox()
        Me.cbEnlargeRenderBounds = New System.Windows.Forms.CheckBox()
        Me.btnSaveMap = New System.Windows.Forms.Button()
        Me.btnExploreBSP = New System.Windows.Forms.Button()
        Me.llAbout = New System.Windows.Forms.LinkLabel()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.ActionsPanel = New System.Windows.Forms.Panel()
        Me.btnOpenMap = New System.Windows.Forms.Button()
        Me.MainToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ActionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenDlg
        '
        Me.OpenDlg.Filter = "Unreal Engine 1 maps|*.unr;*.run|All files|*.*"
        '
        'cbRemoveLevelSummary
        '
        Me.cbRemoveLevelSummary.AutoSize = True
        Me.cbRemoveLevelSummary.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbRemoveLevelSummary.Location = New System.Drawing.Point(0, 155)
        Me.cbRemoveLevelSummary.Name = "cbRemoveLevelSummary"
        Me.cbRemoveLevelSummary.Size = New System.Drawing.Size(194, 25)
        Me.cbRemoveLevelSummary.TabIndex = 0
        Me.cbRemoveLevelSummary.Text = "Remove LevelSummary"
        Me.MainToolTip.SetToolTip(Me.cbRemoveLevelSummary, "Makes the map compatible with 225 (as long as nothing else is in the way). May ha" &
        "ve side effects if the map uses the name ""LevelSummary"" in other contexts.")
        Me.cbRemoveLevelSummary.UseVisualStyleBackColor = True
        '
        'cbRemoveVoid
        '
        Me.cbRemoveVoid.AutoSize = True
        Me.cbRemoveVoid.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbRemoveVoid.Location = New System.Drawing.Point(0, 0)
        Me.cbRemoveVoid.Name = "cbRemoveVoid"
        Me.cbRemoveVoid.Size = New System.Drawing.Size(234, 25)
        Me.cbRemoveVoid.TabIndex = 0
        Me.cbRemoveVoid.Text = "Remove void (insta-kill holes)"
        Me.MainToolTip.SetToolTip(Me.cbRemoveVoid, "Replaces all void with the harmless levelinfo zone. May have some side effects, e." &
        "g. visibility will be broken if camera is moved outside the level.")
        Me.cbRemoveVoid.UseVisualStyleBackColor = True
        '
        'cbFixInvisibleSemisolids
        '
        Me.cbFixInvisibleSemisolids.AutoSize = True
        Me.cbFixInvisibleSemisolids.Checked = True
        Me.cbFixInvisibleSemisolids.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFixInvisibleSemisolids.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbFixInvisibleSemisolids.Location = New System.Drawing.Point(0, 31)
        Me.cbFixInvisibleSemisolids.Name = "cbFixInvisibleSemisolids"
        Me.cbFixInvisibleSemisolids.Size = New System.Drawing.Size(186, 25)
        Me.cbFixInvisibleSemisolids.TabIndex = 0
        Me.cbFixInvisibleSemisolids.Text = "Fix invisible semisolids"
        Me.MainToolTip.SetToolTip(Me.cbFixInvisibleSemisolids, "Fixes most of ""brown polygons"" which sometimes manifest as HOMs.")
        Me.cbFixInvisibleSemisolids.UseVisualStyleBackColor = True
        '
        'cbFixMoreInvisibleSemisolids
        '
        Me.cbFixMoreInvisibleSemisolids.AutoSize = True
        Me.cbFixMoreInvisibleSemisolids.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbFixMoreInvisibleSemisolids.Location = New System.Drawing.Point(14, 62)
        Me.cbFixMoreInvisibleSemisolids.Name = "cbFixMoreInvisibleSemisolids"
        Me.cbFixMoreInvisibleSemisolids.Size = New System.Drawing.Size(227, 25)
        Me.cbFixMoreInvisibleSemisolids.TabIndex = 0
        Me.cbFixMoreInvisibleSemisolids.Text = "Fix more invisible semisolids"
        Me.MainToolTip.SetToolTip(Me.cbFixMoreInvisibleSemisolids, "Complements the above by fixing polys misassigned to non-void zones. More error-p" &
        "rone.")
        Me.cbFixMoreInvisibleSemisolids.UseVisualStyleBackColor = True
        '
        'cbFixRenderBounds
        '
        Me.cbFixRenderBounds.AutoSize = True
        Me.cbFixRenderBounds.Checked = True
        Me.cbFixRenderBounds.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFixRenderBounds.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbFixRenderBounds.Location = New System.Drawing.Point(0, 93)
        Me.cbFixRenderBounds.Name = "cbFixRenderBounds"
        Me.cbFixRenderBounds.Size = New System.Drawing.Size(228, 25)
        Me.cbFixRenderBounds.TabIndex = 0
        Me.cbFixRenderBounds.Text = "Fix big sections disappearing"
        Me.MainToolTip.SetToolTip(Me.cbFixRenderBounds, "Fixes render bounds that are completely wrong, causing big parts of map to disappe" &
        "ar.")
        Me.cbFixRenderBounds.UseVisualStyleBackColor = True
        '
        'cbEnlargeRenderBounds
        '
        Me.cbEnlargeRenderBounds.AutoSize = True
        Me.cbEnlargeRenderBounds.Checked = True
        Me.cbEnlargeRenderBounds.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbEnlargeRenderBounds.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.cbEnlargeRenderBounds.Location = New System.Drawing.Point(0, 124)
        Me.cbEnlargeRenderBounds.Name = "cbEnlargeRenderBounds"
        Me.cbEnlargeRenderBounds.Size = New System.Drawing.Size(258, 25)
        Me.cbEnlargeRenderBounds.TabIndex = 0
        Me.cbEnlargeRenderBounds.Text = "Fix disappearing on screen edges"
        Me.MainToolTip.SetToolTip(Me.cbEnlargeRenderBounds, "Adds some margin to render bounds, which fixes small parts of geometry disappearin" &
        "g as you move the camera, especially when they're near screen borders or partiall" &
        "y obscured.")
        Me.cbEnlargeRenderBounds.UseVisualStyleBackColor = True
        '
        'btnSaveMap
        '
        Me.btnSaveMap.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnSaveMap.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnSaveMap.Location = New System.Drawing.Point(153, 195)
        Me.btnSaveMap.Name = "btnSaveMap"
        Me.btnSaveMap.Size = New System.Drawing.Size(105, 37)
        Me.btnSaveMap.TabIndex = 2
        Me.btnSaveMap.Text = "Save map"
        Me.btnSaveMap.UseVisualStyleBackColor = False
        '
        'btnExploreBSP
        '
        Me.btnExploreBSP.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnExploreBSP.Location = New System.Drawing.Point(0, 195)
        Me.btnExploreBSP.Name = "btnExploreBSP"
        Me.btnExploreBSP.Size = New System.Drawing.Size(133, 37)
        Me.btnExploreBSP.TabIndex = 2
        Me.btnExploreBSP.Text = "Explore the BSP"
        Me.btnExploreBSP.UseVisualStyleBackColor = True
        '
        'llAbout
        '
        Me.llAbout.ActiveLinkColor = System.Drawing.Color.White
        Me.llAbout.AutoSize = True
        Me.llAbout.LinkColor = System.Drawing.Color.LightGray
        Me.llAbout.Location = New System.Drawing.Point(200, 304)
        Me.llAbout.Name = "llAbout"
        Me.llAbout.Size = New System.Drawing.Size(72, 13)
        Me.llAbout.TabIndex = 3
        Me.llAbout.TabStop = True
        Me.llAbout.Text = "by Selritec, 2021"
        Me.llAbout.VisitedLinkColor = System.Drawing.Color.LightGray
        '
        'SaveDlg
        '
        Me.SaveDlg.Filter = "Unreal Engine 1 maps|*.unr;*.run|All files|*.*"
        '
        'ActionsPanel
        '
        Me.ActionsPanel.Controls.Add(Me.cbRemoveVoid)
        Me.ActionsPanel.Controls.Add(Me.cbRemoveLevelSummary)
        Me.ActionsPanel.Controls.Add(Me.btnExploreBSP)
        Me.ActionsPanel.Controls.Add(Me.cbFixInvisibleSemisolids)
        Me.ActionsPanel.Controls.Add(Me.btnSaveMap)
        Me.ActionsPanel.Controls.Add(Me.cbFixMoreInvisibleSemisolids)
        Me.ActionsPanel.Controls.Add(Me.cbFixRenderBounds)
        Me.ActionsPanel.Controls.Add(Me.cbEnlargeRenderBounds)
        Me.ActionsPanel.Location = New System.Drawing.Point(13, 61)
        Me.ActionsPanel.Name = "ActionsPanel"
        Me.ActionsPanel.Size = New System.Drawing.Size(259, 233)
        Me.ActionsPanel.TabIndex = 4
        Me.ActionsPanel.Visible = False
        '
        'btnOpenMap
        '
        Me.btnOpenMap.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnOpenMap.Location = New System.Drawing.Point(7, 9)
        Me.btnOpenMap.Name = "btnOpenMap"
        Me.btnOpenMap.Size = New System.Drawing.Size(270, 47)
        Me.btnOpenMap.TabIndex = 5
        Me.btnOpenMap.Text = "Open map..."
        Me.btnOpenMap.UseVisualStyleBackColor = True
        '
        'MainForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(284, 338)
        Me.Controls.Add(Me.btnOpenMap)
        Me.Controls.Add(Me.ActionsPanel)
        Me.Controls.Add(Me.llAbout)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.Text = "BSP Tool"
        Me.ActionsPanel.ResumeLayout(False)
        Me.ActionsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenDlg As OpenFileDialog
    Friend WithEvents cbRemoveLevelSummary As CheckBox
    Friend WithEvents cbRemoveVoid As CheckBox
    Friend WithEvents cbFixInvisibleSemisolids As CheckBox
    Friend WithEvents cbFixMoreInvisibleSemisolids As CheckBox
    Friend WithEvents cbFixRenderBounds As CheckBox
    Friend WithEvents cbEnlargeRenderBounds As CheckBox
    Friend WithEvents btnSaveMap As Button
    Friend WithEvents btnExploreBSP As Button
    Friend WithEvents llAbout As LinkLabel
    Friend WithEvents SaveDlg As SaveFileDialog
    Friend WithEvents ActionsPanel As Panel
    Friend WithEvents btnOpenMap As Button
    Friend WithEvents MainToolTip As ToolTip
End Class
