<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.gbSettings = New System.Windows.Forms.GroupBox()
        Me.chkPromptBeforeCheck = New System.Windows.Forms.CheckBox()
        Me.txtDays = New System.Windows.Forms.NumericUpDown()
        Me.lblDaysCheck = New System.Windows.Forms.Label()
        Me.chkEnabledAutoUpdate = New System.Windows.Forms.CheckBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.gbSettings.SuspendLayout()
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbSettings
        '
        Me.gbSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSettings.Controls.Add(Me.chkPromptBeforeCheck)
        Me.gbSettings.Controls.Add(Me.txtDays)
        Me.gbSettings.Controls.Add(Me.lblDaysCheck)
        Me.gbSettings.Controls.Add(Me.chkEnabledAutoUpdate)
        Me.gbSettings.Location = New System.Drawing.Point(12, 12)
        Me.gbSettings.Name = "gbSettings"
        Me.gbSettings.Size = New System.Drawing.Size(377, 142)
        Me.gbSettings.TabIndex = 0
        Me.gbSettings.TabStop = False
        '
        'chkPromptBeforeCheck
        '
        Me.chkPromptBeforeCheck.AutoSize = True
        Me.chkPromptBeforeCheck.Location = New System.Drawing.Point(12, 103)
        Me.chkPromptBeforeCheck.Name = "chkPromptBeforeCheck"
        Me.chkPromptBeforeCheck.Size = New System.Drawing.Size(180, 19)
        Me.chkPromptBeforeCheck.TabIndex = 3
        Me.chkPromptBeforeCheck.Text = "&Prompt before update check."
        Me.chkPromptBeforeCheck.UseVisualStyleBackColor = True
        '
        'txtDays
        '
        Me.txtDays.Location = New System.Drawing.Point(154, 47)
        Me.txtDays.Name = "txtDays"
        Me.txtDays.Size = New System.Drawing.Size(65, 23)
        Me.txtDays.TabIndex = 2
        Me.txtDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDays.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'lblDaysCheck
        '
        Me.lblDaysCheck.AutoSize = True
        Me.lblDaysCheck.Location = New System.Drawing.Point(28, 51)
        Me.lblDaysCheck.Name = "lblDaysCheck"
        Me.lblDaysCheck.Size = New System.Drawing.Size(120, 15)
        Me.lblDaysCheck.TabIndex = 1
        Me.lblDaysCheck.Text = "&Days between check :"
        '
        'chkEnabledAutoUpdate
        '
        Me.chkEnabledAutoUpdate.AutoSize = True
        Me.chkEnabledAutoUpdate.Location = New System.Drawing.Point(12, 22)
        Me.chkEnabledAutoUpdate.Name = "chkEnabledAutoUpdate"
        Me.chkEnabledAutoUpdate.Size = New System.Drawing.Size(216, 19)
        Me.chkEnabledAutoUpdate.TabIndex = 0
        Me.chkEnabledAutoUpdate.Text = "&Enable automated update checking."
        Me.chkEnabledAutoUpdate.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(292, 160)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(97, 23)
        Me.btnApply.TabIndex = 1
        Me.btnApply.Text = "&Save and Close"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(401, 195)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.gbSettings)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Updater Settings"
        Me.gbSettings.ResumeLayout(False)
        Me.gbSettings.PerformLayout()
        CType(Me.txtDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkEnabledAutoUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents txtDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDaysCheck As System.Windows.Forms.Label
    Friend WithEvents chkPromptBeforeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
End Class
