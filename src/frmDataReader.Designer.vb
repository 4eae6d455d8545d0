<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataReader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataReader))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.menFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.memOpenGage = New System.Windows.Forms.ToolStripMenuItem()
        Me.memOpenPrecip = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenGageAndPrecip = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenWell = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenExcisedHydroData = New System.Windows.Forms.ToolStripMenuItem()
        Me.menOpenExcisedPrecipData = New System.Windows.Forms.ToolStripMenuItem()
        Me.menFileExportDisplayHydroData = New System.Windows.Forms.ToolStripMenuItem()
        Me.menFileExportDisplayPrecipData = New System.Windows.Forms.ToolStripMenuItem()
        Me.memClearAllData = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlPlot = New System.Windows.Forms.Panel()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.lblMousePosition = New System.Windows.Forms.Label()
        Me.lblGage = New System.Windows.Forms.Label()
        Me.lblGagePosition = New System.Windows.Forms.Label()
        Me.lblWellPosition = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(608, 29)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'menFile
        '
        Me.menFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.memOpenGage, Me.memOpenPrecip, Me.menOpenGageAndPrecip, Me.menOpenWell, Me.menOpenExcisedHydroData, Me.menOpenExcisedPrecipData, Me.menFileExportDisplayHydroData, Me.menFileExportDisplayPrecipData, Me.memClearAllData})
        Me.menFile.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menFile.Name = "menFile"
        Me.menFile.Size = New System.Drawing.Size(46, 25)
        Me.menFile.Text = "File"
        '
        'memOpenGage
        '
        Me.memOpenGage.Name = "memOpenGage"
        Me.memOpenGage.Size = New System.Drawing.Size(278, 26)
        Me.memOpenGage.Text = "Open Gage Data"
        '
        'memOpenPrecip
        '
        Me.memOpenPrecip.Name = "memOpenPrecip"
        Me.memOpenPrecip.Size = New System.Drawing.Size(278, 26)
        Me.memOpenPrecip.Text = "Open Precip Data"
        '
        'menOpenGageAndPrecip
        '
        Me.menOpenGageAndPrecip.Name = "menOpenGageAndPrecip"
        Me.menOpenGageAndPrecip.Size = New System.Drawing.Size(278, 26)
        Me.menOpenGageAndPrecip.Text = "Open Gage and Precip Data"
        '
        'menOpenWell
        '
        Me.menOpenWell.Name = "menOpenWell"
        Me.menOpenWell.Size = New System.Drawing.Size(278, 26)
        Me.menOpenWell.Text = "Open Observation Well Data"
        '
        'menOpenExcisedHydroData
        '
        Me.menOpenExcisedHydroData.Name = "menOpenExcisedHydroData"
        Me.menOpenExcisedHydroData.Size = New System.Drawing.Size(278, 26)
        Me.menOpenExcisedHydroData.Text = "Open Excised Hydro Data"
        '
        'menOpenExcisedPrecipData
        '
        Me.menOpenExcisedPrecipData.Name = "menOpenExcisedPrecipData"
        Me.menOpenExcisedPrecipData.Size = New System.Drawing.Size(278, 26)
        Me.menOpenExcisedPrecipData.Text = "Open Excised Precip Data"
        '
        'menFileExportDisplayHydroData
        '
        Me.menFileExportDisplayHydroData.Name = "menFileExportDisplayHydroData"
        Me.menFileExportDisplayHydroData.Size = New System.Drawing.Size(278, 26)
        Me.menFileExportDisplayHydroData.Text = "Export Display Hydro Data"
        '
        'menFileExportDisplayPrecipData
        '
        Me.menFileExportDisplayPrecipData.Name = "menFileExportDisplayPrecipData"
        Me.menFileExportDisplayPrecipData.Size = New System.Drawing.Size(278, 26)
        Me.menFileExportDisplayPrecipData.Text = "Export Display Precip Data"
        '
        'memClearAllData
        '
        Me.memClearAllData.Name = "memClearAllData"
        Me.memClearAllData.Size = New System.Drawing.Size(278, 26)
        Me.memClearAllData.Text = "Clear All Data"
        '
        'pnlPlot
        '
        Me.pnlPlot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPlot.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlPlot.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlPlot.Location = New System.Drawing.Point(1, 32)
        Me.pnlPlot.Name = "pnlPlot"
        Me.pnlPlot.Size = New System.Drawing.Size(603, 372)
        Me.pnlPlot.TabIndex = 7
        '
        'lblRange
        '
        Me.lblRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRange.BackColor = System.Drawing.Color.White
        Me.lblRange.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRange.Location = New System.Drawing.Point(3, 432)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(260, 20)
        Me.lblRange.TabIndex = 8
        Me.lblRange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMousePosition
        '
        Me.lblMousePosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMousePosition.BackColor = System.Drawing.Color.White
        Me.lblMousePosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMousePosition.Location = New System.Drawing.Point(430, 407)
        Me.lblMousePosition.Name = "lblMousePosition"
        Me.lblMousePosition.Size = New System.Drawing.Size(174, 20)
        Me.lblMousePosition.TabIndex = 9
        Me.lblMousePosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGage
        '
        Me.lblGage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGage.AutoSize = True
        Me.lblGage.Location = New System.Drawing.Point(4, 411)
        Me.lblGage.Name = "lblGage"
        Me.lblGage.Size = New System.Drawing.Size(0, 13)
        Me.lblGage.TabIndex = 10
        Me.lblGage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGage.Visible = False
        '
        'lblGagePosition
        '
        Me.lblGagePosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGagePosition.BackColor = System.Drawing.Color.White
        Me.lblGagePosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblGagePosition.Location = New System.Drawing.Point(430, 432)
        Me.lblGagePosition.Name = "lblGagePosition"
        Me.lblGagePosition.Size = New System.Drawing.Size(85, 20)
        Me.lblGagePosition.TabIndex = 11
        Me.lblGagePosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblWellPosition
        '
        Me.lblWellPosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWellPosition.BackColor = System.Drawing.Color.White
        Me.lblWellPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWellPosition.Location = New System.Drawing.Point(519, 432)
        Me.lblWellPosition.Name = "lblWellPosition"
        Me.lblWellPosition.Size = New System.Drawing.Size(85, 20)
        Me.lblWellPosition.TabIndex = 12
        Me.lblWellPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmDataReader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(608, 456)
        Me.Controls.Add(Me.lblWellPosition)
        Me.Controls.Add(Me.lblGagePosition)
        Me.Controls.Add(Me.lblGage)
        Me.Controls.Add(Me.lblMousePosition)
        Me.Controls.Add(Me.lblRange)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pnlPlot)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(624, 492)
        Me.Name = "frmDataReader"
        Me.Text = "DataReader"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents menFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menOpenGageAndPrecip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menFileExportDisplayHydroData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlPlot As System.Windows.Forms.Panel
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents lblMousePosition As System.Windows.Forms.Label
    Friend WithEvents menOpenWell As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents memOpenGage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents memOpenPrecip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents memClearAllData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblGage As System.Windows.Forms.Label
    Friend WithEvents menOpenExcisedPrecipData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menFileExportDisplayPrecipData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menOpenExcisedHydroData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblGagePosition As System.Windows.Forms.Label
    Friend WithEvents lblWellPosition As System.Windows.Forms.Label

End Class
