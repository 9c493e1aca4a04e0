<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdTrafficFile = New System.Windows.Forms.Button
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.cmdOutput = New System.Windows.Forms.Button
        Me.btnCompile = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbFS9 = New System.Windows.Forms.RadioButton
        Me.rbFSX = New System.Windows.Forms.RadioButton
        Me.btnEnd = New System.Windows.Forms.Button
        Me.chkFSXDays = New System.Windows.Forms.CheckBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsMess = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFS9Path = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFSXPath = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCustomPath = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAddFSX = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCheckFP = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsProgress = New System.Windows.Forms.ProgressBar
        Me.btnDecompile = New System.Windows.Forms.Button
        Me.txtMess = New System.Windows.Forms.TextBox
        Me.chkAP = New System.Windows.Forms.CheckBox
        Me.txtOut = New System.Windows.Forms.ComboBox
        Me.DonateToAIFPCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Output path:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(179, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Flightplan file/Traffic BGL file:"
        '
        'cmdTrafficFile
        '
        Me.cmdTrafficFile.Location = New System.Drawing.Point(388, 49)
        Me.cmdTrafficFile.Name = "cmdTrafficFile"
        Me.cmdTrafficFile.Size = New System.Drawing.Size(34, 27)
        Me.cmdTrafficFile.TabIndex = 1
        Me.cmdTrafficFile.Text = "..."
        Me.cmdTrafficFile.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(16, 52)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(364, 22)
        Me.txtFile.TabIndex = 0
        '
        'cmdOutput
        '
        Me.cmdOutput.Location = New System.Drawing.Point(388, 94)
        Me.cmdOutput.Name = "cmdOutput"
        Me.cmdOutput.Size = New System.Drawing.Size(34, 27)
        Me.cmdOutput.TabIndex = 3
        Me.cmdOutput.Text = "..."
        Me.cmdOutput.UseVisualStyleBackColor = True
        '
        'btnCompile
        '
        Me.btnCompile.Enabled = False
        Me.btnCompile.Location = New System.Drawing.Point(335, 128)
        Me.btnCompile.Name = "btnCompile"
        Me.btnCompile.Size = New System.Drawing.Size(87, 27)
        Me.btnCompile.TabIndex = 6
        Me.btnCompile.Text = "Compile"
        Me.btnCompile.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFS9)
        Me.GroupBox1.Controls.Add(Me.rbFSX)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(16, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(153, 57)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Compile target:"
        '
        'rbFS9
        '
        Me.rbFS9.AutoSize = True
        Me.rbFS9.Location = New System.Drawing.Point(93, 22)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Size = New System.Drawing.Size(50, 20)
        Me.rbFS9.TabIndex = 1
        Me.rbFS9.Text = "FS9"
        Me.rbFS9.UseVisualStyleBackColor = True
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Checked = True
        Me.rbFSX.Location = New System.Drawing.Point(7, 22)
        Me.rbFSX.Name = "rbFSX"
        Me.rbFSX.Size = New System.Drawing.Size(51, 20)
        Me.rbFSX.TabIndex = 0
        Me.rbFSX.TabStop = True
        Me.rbFSX.Text = "FSX"
        Me.rbFSX.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(335, 208)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(87, 27)
        Me.btnEnd.TabIndex = 7
        Me.btnEnd.Text = "End"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'chkFSXDays
        '
        Me.chkFSXDays.AutoSize = True
        Me.chkFSXDays.Checked = True
        Me.chkFSXDays.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFSXDays.Enabled = False
        Me.chkFSXDays.Location = New System.Drawing.Point(16, 217)
        Me.chkFSXDays.Name = "chkFSXDays"
        Me.chkFSXDays.Size = New System.Drawing.Size(225, 20)
        Me.chkFSXDays.TabIndex = 5
        Me.chkFSXDays.Text = "Renumber FS9 days to FSX days"
        Me.chkFSXDays.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsMess})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 469)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(436, 25)
        Me.StatusStrip1.TabIndex = 20
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsMess
        '
        Me.tsMess.AutoSize = False
        Me.tsMess.Name = "tsMess"
        Me.tsMess.Size = New System.Drawing.Size(419, 20)
        Me.tsMess.Spring = True
        Me.tsMess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.DonateToAIFPCToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(436, 25)
        Me.MenuStrip1.TabIndex = 21
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.ToolStripMenuItem2, Me.mnuExit})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(39, 21)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(150, 22)
        Me.mnuOpen.Text = "&Open"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(147, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(150, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFS9Path, Me.mnuFSXPath, Me.mnuCustomPath, Me.ToolStripMenuItem1, Me.mnuAddFSX, Me.mnuCheckFP})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(66, 21)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'mnuFS9Path
        '
        Me.mnuFS9Path.Name = "mnuFS9Path"
        Me.mnuFS9Path.Size = New System.Drawing.Size(303, 22)
        Me.mnuFS9Path.Text = "FS200&4 default output path"
        '
        'mnuFSXPath
        '
        Me.mnuFSXPath.Name = "mnuFSXPath"
        Me.mnuFSXPath.Size = New System.Drawing.Size(303, 22)
        Me.mnuFSXPath.Text = "FS&X default output path"
        '
        'mnuCustomPath
        '
        Me.mnuCustomPath.Name = "mnuCustomPath"
        Me.mnuCustomPath.Size = New System.Drawing.Size(303, 22)
        Me.mnuCustomPath.Text = "&Last used output path"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(300, 6)
        '
        'mnuAddFSX
        '
        Me.mnuAddFSX.Name = "mnuAddFSX"
        Me.mnuAddFSX.Size = New System.Drawing.Size(303, 22)
        Me.mnuAddFSX.Text = "&Add FSX or FS9 to end of BGL filename"
        '
        'mnuCheckFP
        '
        Me.mnuCheckFP.Name = "mnuCheckFP"
        Me.mnuCheckFP.Size = New System.Drawing.Size(303, 22)
        Me.mnuCheckFP.Text = "Check FP for missing Aircraft/Airports"
        Me.mnuCheckFP.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(47, 21)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(111, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'tsProgress
        '
        Me.tsProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsProgress.Location = New System.Drawing.Point(0, 442)
        Me.tsProgress.Name = "tsProgress"
        Me.tsProgress.Size = New System.Drawing.Size(436, 27)
        Me.tsProgress.TabIndex = 22
        Me.tsProgress.Visible = False
        '
        'btnDecompile
        '
        Me.btnDecompile.Enabled = False
        Me.btnDecompile.Location = New System.Drawing.Point(335, 161)
        Me.btnDecompile.Name = "btnDecompile"
        Me.btnDecompile.Size = New System.Drawing.Size(87, 27)
        Me.btnDecompile.TabIndex = 24
        Me.btnDecompile.Text = "Decompile"
        Me.btnDecompile.UseVisualStyleBackColor = True
        '
        'txtMess
        '
        Me.txtMess.Location = New System.Drawing.Point(14, 243)
        Me.txtMess.Multiline = True
        Me.txtMess.Name = "txtMess"
        Me.txtMess.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtMess.Size = New System.Drawing.Size(408, 191)
        Me.txtMess.TabIndex = 25
        Me.txtMess.WordWrap = False
        '
        'chkAP
        '
        Me.chkAP.AutoSize = True
        Me.chkAP.Checked = True
        Me.chkAP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAP.Enabled = False
        Me.chkAP.Location = New System.Drawing.Point(16, 191)
        Me.chkAP.Name = "chkAP"
        Me.chkAP.Size = New System.Drawing.Size(191, 20)
        Me.chkAP.TabIndex = 26
        Me.chkAP.Text = "Convert FS9 Airports to FSX"
        Me.chkAP.UseVisualStyleBackColor = True
        '
        'txtOut
        '
        Me.txtOut.FormattingEnabled = True
        Me.txtOut.Location = New System.Drawing.Point(16, 96)
        Me.txtOut.Name = "txtOut"
        Me.txtOut.Size = New System.Drawing.Size(364, 24)
        Me.txtOut.TabIndex = 27
        '
        'DonateToAIFPCToolStripMenuItem
        '
        Me.DonateToAIFPCToolStripMenuItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.DonateToAIFPCToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DonateToAIFPCToolStripMenuItem.Name = "DonateToAIFPCToolStripMenuItem"
        Me.DonateToAIFPCToolStripMenuItem.Size = New System.Drawing.Size(114, 21)
        Me.DonateToAIFPCToolStripMenuItem.Text = "Donate to AIFPC"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 494)
        Me.Controls.Add(Me.txtOut)
        Me.Controls.Add(Me.chkAP)
        Me.Controls.Add(Me.txtMess)
        Me.Controls.Add(Me.btnDecompile)
        Me.Controls.Add(Me.tsProgress)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.chkFSXDays)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCompile)
        Me.Controls.Add(Me.cmdOutput)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdTrafficFile)
        Me.Controls.Add(Me.txtFile)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "AI FP Compiler/Decompiler for FS9/FSX"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdTrafficFile As System.Windows.Forms.Button
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdOutput As System.Windows.Forms.Button
    Friend WithEvents btnCompile As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents chkFSXDays As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsMess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFS9Path As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFSXPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCustomPath As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAddFSX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDecompile As System.Windows.Forms.Button
    Friend WithEvents txtMess As System.Windows.Forms.TextBox
    Friend WithEvents chkAP As System.Windows.Forms.CheckBox
    Friend WithEvents txtOut As System.Windows.Forms.ComboBox
    Friend WithEvents mnuCheckFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DonateToAIFPCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
