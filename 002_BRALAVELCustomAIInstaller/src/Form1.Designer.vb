<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.btnInstall = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPath_FSX = New System.Windows.Forms.TextBox
        Me.txtPath_FS9 = New System.Windows.Forms.TextBox
        Me.btnFind_FSX = New System.Windows.Forms.Button
        Me.btnFind_FS9 = New System.Windows.Forms.Button
        Me.btnFind_AI_FSX = New System.Windows.Forms.Button
        Me.btnFind_AI_FS9 = New System.Windows.Forms.Button
        Me.txtPath_AI_FSX = New System.Windows.Forms.TextBox
        Me.txtPath_AI_FS9 = New System.Windows.Forms.TextBox
        Me.chkPath_AI_FSX = New System.Windows.Forms.CheckBox
        Me.chkPath_AI_FS9 = New System.Windows.Forms.CheckBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.68932!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(121, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(181, 13)
        Me.Label7.TabIndex = 69
        Me.Label7.Text = "BRALAVEL CUSTOM AI INSTALLER"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(306, 251)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.TabIndex = 67
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(178, 251)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(78, 24)
        Me.btnFinish.TabIndex = 66
        Me.btnFinish.Text = "Finish"
        Me.btnFinish.UseVisualStyleBackColor = True
        '
        'btnInstall
        '
        Me.btnInstall.Location = New System.Drawing.Point(57, 250)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(77, 25)
        Me.btnInstall.TabIndex = 65
        Me.btnInstall.Text = "Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(54, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 13)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "FS9"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(54, 117)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "FSX"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.68932!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(121, 152)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 13)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "Path to BRALAVEL AddOn Top-Level Folder"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.68932!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(138, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 13)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "Path to Flight Simulator"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.68932!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(32, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = "Install for"
        '
        'txtPath_FSX
        '
        Me.txtPath_FSX.Location = New System.Drawing.Point(104, 112)
        Me.txtPath_FSX.Name = "txtPath_FSX"
        Me.txtPath_FSX.Size = New System.Drawing.Size(205, 20)
        Me.txtPath_FSX.TabIndex = 49
        '
        'txtPath_FS9
        '
        Me.txtPath_FS9.Location = New System.Drawing.Point(104, 78)
        Me.txtPath_FS9.Name = "txtPath_FS9"
        Me.txtPath_FS9.Size = New System.Drawing.Size(205, 20)
        Me.txtPath_FS9.TabIndex = 48
        '
        'btnFind_FSX
        '
        Me.btnFind_FSX.Location = New System.Drawing.Point(330, 112)
        Me.btnFind_FSX.Name = "btnFind_FSX"
        Me.btnFind_FSX.Size = New System.Drawing.Size(54, 23)
        Me.btnFind_FSX.TabIndex = 47
        Me.btnFind_FSX.Text = "Find"
        Me.btnFind_FSX.UseVisualStyleBackColor = True
        '
        'btnFind_FS9
        '
        Me.btnFind_FS9.Location = New System.Drawing.Point(330, 78)
        Me.btnFind_FS9.Name = "btnFind_FS9"
        Me.btnFind_FS9.Size = New System.Drawing.Size(54, 23)
        Me.btnFind_FS9.TabIndex = 46
        Me.btnFind_FS9.Text = "Find"
        Me.btnFind_FS9.UseVisualStyleBackColor = True
        '
        'btnFind_AI_FSX
        '
        Me.btnFind_AI_FSX.AutoEllipsis = True
        Me.btnFind_AI_FSX.Location = New System.Drawing.Point(355, 207)
        Me.btnFind_AI_FSX.Name = "btnFind_AI_FSX"
        Me.btnFind_AI_FSX.Size = New System.Drawing.Size(54, 25)
        Me.btnFind_AI_FSX.TabIndex = 44
        Me.btnFind_AI_FSX.Text = "Find"
        Me.btnFind_AI_FSX.UseVisualStyleBackColor = True
        '
        'btnFind_AI_FS9
        '
        Me.btnFind_AI_FS9.Location = New System.Drawing.Point(355, 171)
        Me.btnFind_AI_FS9.Name = "btnFind_AI_FS9"
        Me.btnFind_AI_FS9.Size = New System.Drawing.Size(54, 24)
        Me.btnFind_AI_FS9.TabIndex = 43
        Me.btnFind_AI_FS9.Text = "Find"
        Me.btnFind_AI_FS9.UseVisualStyleBackColor = True
        '
        'txtPath_AI_FSX
        '
        Me.txtPath_AI_FSX.Location = New System.Drawing.Point(124, 209)
        Me.txtPath_AI_FSX.Name = "txtPath_AI_FSX"
        Me.txtPath_AI_FSX.Size = New System.Drawing.Size(212, 20)
        Me.txtPath_AI_FSX.TabIndex = 41
        '
        'txtPath_AI_FS9
        '
        Me.txtPath_AI_FS9.Location = New System.Drawing.Point(124, 174)
        Me.txtPath_AI_FS9.Name = "txtPath_AI_FS9"
        Me.txtPath_AI_FS9.Size = New System.Drawing.Size(212, 20)
        Me.txtPath_AI_FS9.TabIndex = 40
        '
        'chkPath_AI_FSX
        '
        Me.chkPath_AI_FSX.AutoSize = True
        Me.chkPath_AI_FSX.Location = New System.Drawing.Point(34, 212)
        Me.chkPath_AI_FSX.Name = "chkPath_AI_FSX"
        Me.chkPath_AI_FSX.Size = New System.Drawing.Size(81, 17)
        Me.chkPath_AI_FSX.TabIndex = 38
        Me.chkPath_AI_FSX.Text = "BRALAVEL (FSX)"
        Me.chkPath_AI_FSX.UseVisualStyleBackColor = True
        '
        'chkPath_AI_FS9
        '
        Me.chkPath_AI_FS9.AutoSize = True
        Me.chkPath_AI_FS9.Location = New System.Drawing.Point(35, 177)
        Me.chkPath_AI_FS9.Name = "chkPath_AI_FS9"
        Me.chkPath_AI_FS9.Size = New System.Drawing.Size(80, 17)
        Me.chkPath_AI_FS9.TabIndex = 37
        Me.chkPath_AI_FS9.Text = "BRALAVEL (FS9)"
        Me.chkPath_AI_FS9.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 296)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPath_FSX)
        Me.Controls.Add(Me.txtPath_FS9)
        Me.Controls.Add(Me.btnFind_FSX)
        Me.Controls.Add(Me.btnFind_FS9)
        Me.Controls.Add(Me.btnFind_AI_FSX)
        Me.Controls.Add(Me.btnFind_AI_FS9)
        Me.Controls.Add(Me.txtPath_AI_FSX)
        Me.Controls.Add(Me.txtPath_AI_FS9)
        Me.Controls.Add(Me.chkPath_AI_FSX)
        Me.Controls.Add(Me.chkPath_AI_FS9)
        Me.Name = "Form1"
        Me.Text = "BRALAVEL (2007) Custom AI"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPath_FSX As System.Windows.Forms.TextBox
    Friend WithEvents txtPath_FS9 As System.Windows.Forms.TextBox
    Friend WithEvents btnFind_FSX As System.Windows.Forms.Button
    Friend WithEvents btnFind_FS9 As System.Windows.Forms.Button
    Friend WithEvents btnFind_AI_FSX As System.Windows.Forms.Button
    Friend WithEvents btnFind_AI_FS9 As System.Windows.Forms.Button
    Friend WithEvents txtPath_AI_FSX As System.Windows.Forms.TextBox
    Friend WithEvents txtPath_AI_FS9 As System.Windows.Forms.TextBox
    Friend WithEvents chkPath_AI_FSX As System.Windows.Forms.CheckBox
    Friend WithEvents chkPath_AI_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
