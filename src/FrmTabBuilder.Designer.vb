<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTabBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTabBuilder))
        Me.TVTabs = New System.Windows.Forms.TreeView
        Me.PropGrid = New System.Windows.Forms.PropertyGrid
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ToolMain = New System.Windows.Forms.ToolStrip
        Me.BtnAddTab = New System.Windows.Forms.ToolStripButton
        Me.BtnAddGroup = New System.Windows.Forms.ToolStripButton
        Me.BtnAddButtons = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BtnMoveUp = New System.Windows.Forms.ToolStripButton
        Me.BtnMoveDown = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.BtnDelete = New System.Windows.Forms.ToolStripButton
        Me.BtnUseDefault = New System.Windows.Forms.Button
        Me.ToolMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TVTabs
        '
        Me.TVTabs.HideSelection = False
        Me.TVTabs.Location = New System.Drawing.Point(12, 60)
        Me.TVTabs.Name = "TVTabs"
        Me.TVTabs.Size = New System.Drawing.Size(212, 217)
        Me.TVTabs.TabIndex = 0
        '
        'PropGrid
        '
        Me.PropGrid.Location = New System.Drawing.Point(241, 35)
        Me.PropGrid.Name = "PropGrid"
        Me.PropGrid.Size = New System.Drawing.Size(196, 242)
        Me.PropGrid.TabIndex = 1
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(281, 290)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 3
        Me.BtnOK.Text = "&OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(362, 290)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "&Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Tabs and groups:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Properties"
        '
        'ToolMain
        '
        Me.ToolMain.AutoSize = False
        Me.ToolMain.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnAddTab, Me.BtnAddGroup, Me.BtnAddButtons, Me.ToolStripSeparator1, Me.BtnMoveUp, Me.BtnMoveDown, Me.ToolStripSeparator2, Me.BtnDelete})
        Me.ToolMain.Location = New System.Drawing.Point(12, 35)
        Me.ToolMain.Name = "ToolMain"
        Me.ToolMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolMain.Size = New System.Drawing.Size(212, 25)
        Me.ToolMain.TabIndex = 7
        Me.ToolMain.Text = "Main Toolbar"
        '
        'BtnAddTab
        '
        Me.BtnAddTab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnAddTab.Image = CType(resources.GetObject("BtnAddTab.Image"), System.Drawing.Image)
        Me.BtnAddTab.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAddTab.Name = "BtnAddTab"
        Me.BtnAddTab.Size = New System.Drawing.Size(23, 22)
        Me.BtnAddTab.Text = "Add Tab"
        '
        'BtnAddGroup
        '
        Me.BtnAddGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnAddGroup.Image = CType(resources.GetObject("BtnAddGroup.Image"), System.Drawing.Image)
        Me.BtnAddGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAddGroup.Name = "BtnAddGroup"
        Me.BtnAddGroup.Size = New System.Drawing.Size(23, 22)
        Me.BtnAddGroup.Text = "Add Group"
        '
        'BtnAddButtons
        '
        Me.BtnAddButtons.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnAddButtons.Image = CType(resources.GetObject("BtnAddButtons.Image"), System.Drawing.Image)
        Me.BtnAddButtons.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAddButtons.Name = "BtnAddButtons"
        Me.BtnAddButtons.Size = New System.Drawing.Size(23, 22)
        Me.BtnAddButtons.Text = "Add Buttons"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BtnMoveUp
        '
        Me.BtnMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnMoveUp.Image = CType(resources.GetObject("BtnMoveUp.Image"), System.Drawing.Image)
        Me.BtnMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnMoveUp.Name = "BtnMoveUp"
        Me.BtnMoveUp.Size = New System.Drawing.Size(23, 22)
        Me.BtnMoveUp.Text = "Move Up"
        '
        'BtnMoveDown
        '
        Me.BtnMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnMoveDown.Image = CType(resources.GetObject("BtnMoveDown.Image"), System.Drawing.Image)
        Me.BtnMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnMoveDown.Name = "BtnMoveDown"
        Me.BtnMoveDown.Size = New System.Drawing.Size(23, 22)
        Me.BtnMoveDown.Text = "Move Down"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'BtnDelete
        '
        Me.BtnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDelete.Image = CType(resources.GetObject("BtnDelete.Image"), System.Drawing.Image)
        Me.BtnDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(23, 22)
        Me.BtnDelete.Text = "Delete"
        '
        'BtnUseDefault
        '
        Me.BtnUseDefault.Location = New System.Drawing.Point(12, 290)
        Me.BtnUseDefault.Name = "BtnUseDefault"
        Me.BtnUseDefault.Size = New System.Drawing.Size(75, 23)
        Me.BtnUseDefault.TabIndex = 8
        Me.BtnUseDefault.Text = "&Use default"
        Me.BtnUseDefault.UseVisualStyleBackColor = True
        '
        'FrmTabBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 325)
        Me.Controls.Add(Me.BtnUseDefault)
        Me.Controls.Add(Me.ToolMain)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.PropGrid)
        Me.Controls.Add(Me.TVTabs)
        Me.Name = "FrmTabBuilder"
        Me.Text = "FrmTabBuilder"
        Me.ToolMain.ResumeLayout(False)
        Me.ToolMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TVTabs As System.Windows.Forms.TreeView
    Friend WithEvents PropGrid As System.Windows.Forms.PropertyGrid
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolMain As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnAddTab As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnAddGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnAddButtons As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnUseDefault As System.Windows.Forms.Button
End Class
