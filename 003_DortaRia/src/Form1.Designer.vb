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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSetup = New System.Windows.Forms.Button
        Me.btnFind_HTAI = New System.Windows.Forms.Button
        Me.txtPath_HTAI = New System.Windows.Forms.TextBox
        Me.chkTNG = New System.Windows.Forms.CheckBox
        Me.chkHTAI = New System.Windows.Forms.CheckBox
        Me.chkVFC = New System.Windows.Forms.CheckBox
        Me.chkMuseum = New System.Windows.Forms.CheckBox
        Me.chkGA = New System.Windows.Forms.CheckBox
        Me.chkMilitary = New System.Windows.Forms.CheckBox
        Me.chkAirline = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ChkSave = New System.Windows.Forms.CheckBox
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(237, 303)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.TabIndex = 46
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSetup
        '
        Me.btnSetup.Location = New System.Drawing.Point(104, 303)
        Me.btnSetup.Name = "btnSetup"
        Me.btnSetup.Size = New System.Drawing.Size(77, 25)
        Me.btnSetup.TabIndex = 44
        Me.btnSetup.Text = "Setup"
        Me.btnSetup.UseVisualStyleBackColor = True
        '
        'btnFind_HTAI
        '
        Me.btnFind_HTAI.Location = New System.Drawing.Point(350, 210)
        Me.btnFind_HTAI.Name = "btnFind_HTAI"
        Me.btnFind_HTAI.Size = New System.Drawing.Size(55, 23)
        Me.btnFind_HTAI.TabIndex = 43
        Me.btnFind_HTAI.Text = "Find"
        Me.btnFind_HTAI.UseVisualStyleBackColor = True
        '
        'txtPath_HTAI
        '
        Me.txtPath_HTAI.Location = New System.Drawing.Point(176, 213)
        Me.txtPath_HTAI.Name = "txtPath_HTAI"
        Me.txtPath_HTAI.Size = New System.Drawing.Size(156, 20)
        Me.txtPath_HTAI.TabIndex = 42
        '
        'chkTNG
        '
        Me.chkTNG.AutoSize = True
        Me.chkTNG.Location = New System.Drawing.Point(75, 238)
        Me.chkTNG.Name = "chkTNG"
        Me.chkTNG.Size = New System.Drawing.Size(85, 17)
        Me.chkTNG.TabIndex = 41
        Me.chkTNG.Text = "Touch 'n Go"
        Me.chkTNG.UseVisualStyleBackColor = True
        '
        'chkHTAI
        '
        Me.chkHTAI.AutoSize = True
        Me.chkHTAI.Location = New System.Drawing.Point(75, 215)
        Me.chkHTAI.Name = "chkHTAI"
        Me.chkHTAI.Size = New System.Drawing.Size(88, 17)
        Me.chkHTAI.TabIndex = 40
        Me.chkHTAI.Text = "HTAI Models"
        Me.chkHTAI.UseVisualStyleBackColor = True
        '
        'chkVFC
        '
        Me.chkVFC.AutoSize = True
        Me.chkVFC.Location = New System.Drawing.Point(55, 192)
        Me.chkVFC.Name = "chkVFC"
        Me.chkVFC.Size = New System.Drawing.Size(115, 17)
        Me.chkVFC.TabIndex = 39
        Me.chkVFC.Text = "Victoria Flying Club"
        Me.chkVFC.UseVisualStyleBackColor = True
        '
        'chkMuseum
        '
        Me.chkMuseum.AutoSize = True
        Me.chkMuseum.Location = New System.Drawing.Point(55, 270)
        Me.chkMuseum.Name = "chkMuseum"
        Me.chkMuseum.Size = New System.Drawing.Size(66, 17)
        Me.chkMuseum.TabIndex = 38
        Me.chkMuseum.Text = "Museum"
        Me.chkMuseum.UseVisualStyleBackColor = True
        '
        'chkGA
        '
        Me.chkGA.AutoSize = True
        Me.chkGA.Location = New System.Drawing.Point(55, 163)
        Me.chkGA.Name = "chkGA"
        Me.chkGA.Size = New System.Drawing.Size(105, 17)
        Me.chkGA.TabIndex = 37
        Me.chkGA.Text = "GA (except VFC)"
        Me.chkGA.UseVisualStyleBackColor = True
        '
        'chkMilitary
        '
        Me.chkMilitary.AutoSize = True
        Me.chkMilitary.Location = New System.Drawing.Point(56, 134)
        Me.chkMilitary.Name = "chkMilitary"
        Me.chkMilitary.Size = New System.Drawing.Size(58, 17)
        Me.chkMilitary.TabIndex = 36
        Me.chkMilitary.Text = "Military"
        Me.chkMilitary.UseVisualStyleBackColor = True
        '
        'chkAirline
        '
        Me.chkAirline.AutoSize = True
        Me.chkAirline.Location = New System.Drawing.Point(56, 106)
        Me.chkAirline.Name = "chkAirline"
        Me.chkAirline.Size = New System.Drawing.Size(54, 17)
        Me.chkAirline.TabIndex = 35
        Me.chkAirline.Text = "Airline"
        Me.chkAirline.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.68932!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(115, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(154, 13)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "BRALAVEL CUSTOM AI SETUP"
        '
        'ChkSave
        '
        Me.ChkSave.AutoSize = True
        Me.ChkSave.Location = New System.Drawing.Point(31, 51)
        Me.ChkSave.Name = "ChkSave"
        Me.ChkSave.Size = New System.Drawing.Size(204, 17)
        Me.ChkSave.TabIndex = 49
        Me.ChkSave.Text = "Save existing traffic files for future use"
        Me.ChkSave.UseVisualStyleBackColor = True
        '
        'chkEnable
        '
        Me.chkEnable.AutoSize = True
        Me.chkEnable.Location = New System.Drawing.Point(32, 82)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(230, 17)
        Me.chkEnable.TabIndex = 50
        Me.chkEnable.Text = "Enable the following categories of AI traffic:"
        Me.chkEnable.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 351)
        Me.Controls.Add(Me.chkEnable)
        Me.Controls.Add(Me.ChkSave)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSetup)
        Me.Controls.Add(Me.btnFind_HTAI)
        Me.Controls.Add(Me.txtPath_HTAI)
        Me.Controls.Add(Me.chkTNG)
        Me.Controls.Add(Me.chkHTAI)
        Me.Controls.Add(Me.chkVFC)
        Me.Controls.Add(Me.chkMuseum)
        Me.Controls.Add(Me.chkGA)
        Me.Controls.Add(Me.chkMilitary)
        Me.Controls.Add(Me.chkAirline)
        Me.Name = "Form1"
        Me.Text = "BRALAVEL (2007)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSetup As System.Windows.Forms.Button
    Friend WithEvents btnFind_HTAI As System.Windows.Forms.Button
    Friend WithEvents txtPath_HTAI As System.Windows.Forms.TextBox
    Friend WithEvents chkTNG As System.Windows.Forms.CheckBox
    Friend WithEvents chkHTAI As System.Windows.Forms.CheckBox
    Friend WithEvents chkVFC As System.Windows.Forms.CheckBox
    Friend WithEvents chkMuseum As System.Windows.Forms.CheckBox
    Friend WithEvents chkGA As System.Windows.Forms.CheckBox
    Friend WithEvents chkMilitary As System.Windows.Forms.CheckBox
    Friend WithEvents chkAirline As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ChkSave As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog

End Class
