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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ButtonUnistallInstall = New System.Windows.Forms.Button()
        Me.LabelUnistalInstallInfo = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CheckBoxAutomaticallySave = New System.Windows.Forms.CheckBox()
        Me.ButtonEditBinCon = New System.Windows.Forms.Button()
        Me.ButtonEditClinicCon = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonSaveRegistryToStored = New System.Windows.Forms.Button()
        Me.TextBoxStoredBinariesConnectionString = New System.Windows.Forms.TextBox()
        Me.ButtonSaveStoredToRegistry = New System.Windows.Forms.Button()
        Me.TextBoxStoredClinicConnectionString = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LinkLabelRefresh = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxRegistryBinariesConnectionString = New System.Windows.Forms.TextBox()
        Me.TextBoxRegistryClinicConnectionString = New System.Windows.Forms.TextBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(794, 249)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(786, 223)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Clinic Connection"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.ButtonUnistallInstall)
        Me.Panel3.Controls.Add(Me.LabelUnistalInstallInfo)
        Me.Panel3.Location = New System.Drawing.Point(12, 175)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(763, 42)
        Me.Panel3.TabIndex = 7
        '
        'ButtonUnistallInstall
        '
        Me.ButtonUnistallInstall.Location = New System.Drawing.Point(544, 6)
        Me.ButtonUnistallInstall.Name = "ButtonUnistallInstall"
        Me.ButtonUnistallInstall.Size = New System.Drawing.Size(185, 23)
        Me.ButtonUnistallInstall.TabIndex = 12
        Me.ButtonUnistallInstall.Text = "Uninstall"
        Me.ButtonUnistallInstall.UseVisualStyleBackColor = True
        '
        'LabelUnistalInstallInfo
        '
        Me.LabelUnistalInstallInfo.AutoSize = True
        Me.LabelUnistalInstallInfo.Location = New System.Drawing.Point(13, 6)
        Me.LabelUnistalInstallInfo.Name = "LabelUnistalInstallInfo"
        Me.LabelUnistalInstallInfo.Size = New System.Drawing.Size(0, 13)
        Me.LabelUnistalInstallInfo.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.LavenderBlush
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.CheckBoxAutomaticallySave)
        Me.Panel2.Controls.Add(Me.ButtonEditBinCon)
        Me.Panel2.Controls.Add(Me.ButtonEditClinicCon)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.ButtonSaveRegistryToStored)
        Me.Panel2.Controls.Add(Me.TextBoxStoredBinariesConnectionString)
        Me.Panel2.Controls.Add(Me.ButtonSaveStoredToRegistry)
        Me.Panel2.Controls.Add(Me.TextBoxStoredClinicConnectionString)
        Me.Panel2.Location = New System.Drawing.Point(12, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(763, 163)
        Me.Panel2.TabIndex = 5
        '
        'CheckBoxAutomaticallySave
        '
        Me.CheckBoxAutomaticallySave.AutoSize = True
        Me.CheckBoxAutomaticallySave.Location = New System.Drawing.Point(13, 136)
        Me.CheckBoxAutomaticallySave.Name = "CheckBoxAutomaticallySave"
        Me.CheckBoxAutomaticallySave.Size = New System.Drawing.Size(255, 17)
        Me.CheckBoxAutomaticallySave.TabIndex = 11
        Me.CheckBoxAutomaticallySave.Text = "Automatically save the connection after installing"
        Me.CheckBoxAutomaticallySave.UseVisualStyleBackColor = True
        '
        'ButtonEditBinCon
        '
        Me.ButtonEditBinCon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditBinCon.Location = New System.Drawing.Point(729, 97)
        Me.ButtonEditBinCon.Name = "ButtonEditBinCon"
        Me.ButtonEditBinCon.Size = New System.Drawing.Size(25, 22)
        Me.ButtonEditBinCon.TabIndex = 10
        Me.ButtonEditBinCon.Text = "..."
        Me.ButtonEditBinCon.UseVisualStyleBackColor = True
        '
        'ButtonEditClinicCon
        '
        Me.ButtonEditClinicCon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditClinicCon.Location = New System.Drawing.Point(729, 51)
        Me.ButtonEditClinicCon.Name = "ButtonEditClinicCon"
        Me.ButtonEditClinicCon.Size = New System.Drawing.Size(25, 22)
        Me.ButtonEditClinicCon.TabIndex = 9
        Me.ButtonEditClinicCon.Text = "..."
        Me.ButtonEditClinicCon.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label6.Location = New System.Drawing.Point(14, 11)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Stored Settings"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Binaries Connection String"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(119, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Clinic Connection String"
        '
        'ButtonSaveRegistryToStored
        '
        Me.ButtonSaveRegistryToStored.Location = New System.Drawing.Point(544, 132)
        Me.ButtonSaveRegistryToStored.Name = "ButtonSaveRegistryToStored"
        Me.ButtonSaveRegistryToStored.Size = New System.Drawing.Size(185, 23)
        Me.ButtonSaveRegistryToStored.TabIndex = 3
        Me.ButtonSaveRegistryToStored.Text = "Import Connections From Registry"
        Me.ButtonSaveRegistryToStored.UseVisualStyleBackColor = True
        '
        'TextBoxStoredBinariesConnectionString
        '
        Me.TextBoxStoredBinariesConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStoredBinariesConnectionString.Location = New System.Drawing.Point(14, 98)
        Me.TextBoxStoredBinariesConnectionString.Name = "TextBoxStoredBinariesConnectionString"
        Me.TextBoxStoredBinariesConnectionString.ReadOnly = True
        Me.TextBoxStoredBinariesConnectionString.Size = New System.Drawing.Size(715, 20)
        Me.TextBoxStoredBinariesConnectionString.TabIndex = 5
        '
        'ButtonSaveStoredToRegistry
        '
        Me.ButtonSaveStoredToRegistry.Location = New System.Drawing.Point(308, 132)
        Me.ButtonSaveStoredToRegistry.Name = "ButtonSaveStoredToRegistry"
        Me.ButtonSaveStoredToRegistry.Size = New System.Drawing.Size(185, 23)
        Me.ButtonSaveStoredToRegistry.TabIndex = 2
        Me.ButtonSaveStoredToRegistry.Text = "Save Connections To Registry"
        Me.ButtonSaveStoredToRegistry.UseVisualStyleBackColor = True
        '
        'TextBoxStoredClinicConnectionString
        '
        Me.TextBoxStoredClinicConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxStoredClinicConnectionString.Location = New System.Drawing.Point(14, 52)
        Me.TextBoxStoredClinicConnectionString.Name = "TextBoxStoredClinicConnectionString"
        Me.TextBoxStoredClinicConnectionString.ReadOnly = True
        Me.TextBoxStoredClinicConnectionString.Size = New System.Drawing.Size(715, 20)
        Me.TextBoxStoredClinicConnectionString.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.AliceBlue
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.LinkLabelRefresh)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.TextBoxRegistryBinariesConnectionString)
        Me.Panel1.Controls.Add(Me.TextBoxRegistryClinicConnectionString)
        Me.Panel1.Location = New System.Drawing.Point(89, 37)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(763, 124)
        Me.Panel1.TabIndex = 4
        Me.Panel1.Visible = False
        '
        'LinkLabelRefresh
        '
        Me.LinkLabelRefresh.AutoSize = True
        Me.LinkLabelRefresh.Location = New System.Drawing.Point(128, 10)
        Me.LinkLabelRefresh.Name = "LinkLabelRefresh"
        Me.LinkLabelRefresh.Size = New System.Drawing.Size(44, 13)
        Me.LinkLabelRefresh.TabIndex = 9
        Me.LinkLabelRefresh.TabStop = True
        Me.LinkLabelRefresh.Text = "Refresh"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label5.Location = New System.Drawing.Point(10, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Settings in registry"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Binaries Connection String"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Clinic Connection String"
        '
        'TextBoxRegistryBinariesConnectionString
        '
        Me.TextBoxRegistryBinariesConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRegistryBinariesConnectionString.Location = New System.Drawing.Point(13, 94)
        Me.TextBoxRegistryBinariesConnectionString.Name = "TextBoxRegistryBinariesConnectionString"
        Me.TextBoxRegistryBinariesConnectionString.ReadOnly = True
        Me.TextBoxRegistryBinariesConnectionString.Size = New System.Drawing.Size(741, 20)
        Me.TextBoxRegistryBinariesConnectionString.TabIndex = 5
        '
        'TextBoxRegistryClinicConnectionString
        '
        Me.TextBoxRegistryClinicConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRegistryClinicConnectionString.Location = New System.Drawing.Point(13, 50)
        Me.TextBoxRegistryClinicConnectionString.Name = "TextBoxRegistryClinicConnectionString"
        Me.TextBoxRegistryClinicConnectionString.ReadOnly = True
        Me.TextBoxRegistryClinicConnectionString.Size = New System.Drawing.Size(741, 20)
        Me.TextBoxRegistryClinicConnectionString.TabIndex = 4
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 249)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form1"
        Me.Text = "Clinic Setup Helper"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSaveRegistryToStored As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveStoredToRegistry As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStoredBinariesConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStoredClinicConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxRegistryBinariesConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxRegistryClinicConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ButtonUnistallInstall As System.Windows.Forms.Button
    Friend WithEvents LabelUnistalInstallInfo As System.Windows.Forms.Label
    Friend WithEvents ButtonEditBinCon As System.Windows.Forms.Button
    Friend WithEvents ButtonEditClinicCon As System.Windows.Forms.Button
    Friend WithEvents LinkLabelRefresh As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckBoxAutomaticallySave As System.Windows.Forms.CheckBox

End Class
