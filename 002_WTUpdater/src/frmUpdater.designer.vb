<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdater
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
        Me.components = New System.ComponentModel.Container
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnContinue = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.pnlPrompt = New System.Windows.Forms.Panel
        Me.pnlUpdater = New System.Windows.Forms.Panel
        Me.lblError = New System.Windows.Forms.Label
        Me.lblCheckingupdates = New System.Windows.Forms.Label
        Me.picLoader = New System.Windows.Forms.PictureBox
        Me.wbTemplate = New ExtendedWebBrowser.ExtendedWebBrowser
        Me.btnCloseUpdater = New System.Windows.Forms.Button
        Me.bgUpdateChecker = New System.ComponentModel.BackgroundWorker
        Me.tmrSetHTML = New System.Windows.Forms.Timer(Me.components)
        Me.pnlPrompt.SuspendLayout()
        Me.pnlUpdater.SuspendLayout()
        CType(Me.picLoader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(278, 103)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(197, 103)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(75, 23)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "&Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(128, 50)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(294, 32)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "It's time to check updates."
        '
        'pnlPrompt
        '
        Me.pnlPrompt.BackgroundImage = Global.WTUpdater.My.Resources.Resources.OLD_Background
        Me.pnlPrompt.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlPrompt.Controls.Add(Me.btnClose)
        Me.pnlPrompt.Controls.Add(Me.btnContinue)
        Me.pnlPrompt.Controls.Add(Me.lblMessage)
        Me.pnlPrompt.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrompt.Name = "pnlPrompt"
        Me.pnlPrompt.Size = New System.Drawing.Size(550, 385)
        Me.pnlPrompt.TabIndex = 2
        '
        'pnlUpdater
        '
        Me.pnlUpdater.BackgroundImage = Global.WTUpdater.My.Resources.Resources.OLD_Background
        Me.pnlUpdater.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlUpdater.Controls.Add(Me.lblError)
        Me.pnlUpdater.Controls.Add(Me.lblCheckingupdates)
        Me.pnlUpdater.Controls.Add(Me.picLoader)
        Me.pnlUpdater.Controls.Add(Me.wbTemplate)
        Me.pnlUpdater.Controls.Add(Me.btnCloseUpdater)
        Me.pnlUpdater.Location = New System.Drawing.Point(0, 0)
        Me.pnlUpdater.Name = "pnlUpdater"
        Me.pnlUpdater.Size = New System.Drawing.Size(550, 385)
        Me.pnlUpdater.TabIndex = 3
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        Me.lblError.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(52, 89)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(447, 255)
        Me.lblError.TabIndex = 6
        Me.lblError.Text = "<Error Text>"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblCheckingupdates
        '
        Me.lblCheckingupdates.BackColor = System.Drawing.Color.Transparent
        Me.lblCheckingupdates.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheckingupdates.Location = New System.Drawing.Point(97, 50)
        Me.lblCheckingupdates.Name = "lblCheckingupdates"
        Me.lblCheckingupdates.Size = New System.Drawing.Size(402, 32)
        Me.lblCheckingupdates.TabIndex = 5
        Me.lblCheckingupdates.Text = "Please wait....checking updates"
        Me.lblCheckingupdates.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picLoader
        '
        Me.picLoader.BackColor = System.Drawing.Color.Transparent
        Me.picLoader.Image = Global.WTUpdater.My.Resources.Resources.ajax_loader1
        Me.picLoader.Location = New System.Drawing.Point(59, 50)
        Me.picLoader.Name = "picLoader"
        Me.picLoader.Size = New System.Drawing.Size(32, 32)
        Me.picLoader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLoader.TabIndex = 4
        Me.picLoader.TabStop = False
        '
        'wbTemplate
        '
        Me.wbTemplate.AllowNavigation = False
        Me.wbTemplate.AllowWebBrowserDrop = False
        Me.wbTemplate.IsWebBrowserContextMenuEnabled = False
        Me.wbTemplate.Location = New System.Drawing.Point(12, 50)
        Me.wbTemplate.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbTemplate.Name = "wbTemplate"
        Me.wbTemplate.ScriptErrorsSuppressed = True
        Me.wbTemplate.ScrollBarsEnabled = False
        Me.wbTemplate.Size = New System.Drawing.Size(526, 291)
        Me.wbTemplate.TabIndex = 3
        Me.wbTemplate.Url = New System.Uri("about:blank", System.UriKind.Absolute)
        '
        'btnCloseUpdater
        '
        Me.btnCloseUpdater.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseUpdater.Location = New System.Drawing.Point(463, 350)
        Me.btnCloseUpdater.Name = "btnCloseUpdater"
        Me.btnCloseUpdater.Size = New System.Drawing.Size(75, 23)
        Me.btnCloseUpdater.TabIndex = 1
        Me.btnCloseUpdater.Text = "&Close"
        Me.btnCloseUpdater.UseVisualStyleBackColor = True
        '
        'bgUpdateChecker
        '
        '
        'tmrSetHTML
        '
        '
        'frmUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 385)
        Me.Controls.Add(Me.pnlUpdater)
        Me.Controls.Add(Me.pnlPrompt)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdater"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Updater"
        Me.pnlPrompt.ResumeLayout(False)
        Me.pnlPrompt.PerformLayout()
        Me.pnlUpdater.ResumeLayout(False)
        Me.pnlUpdater.PerformLayout()
        CType(Me.picLoader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlPrompt As System.Windows.Forms.Panel
    Friend WithEvents pnlUpdater As System.Windows.Forms.Panel
    Friend WithEvents btnCloseUpdater As System.Windows.Forms.Button
    Friend WithEvents wbTemplate As ExtendedWebBrowser.ExtendedWebBrowser
    Friend WithEvents picLoader As System.Windows.Forms.PictureBox
    Friend WithEvents lblCheckingupdates As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents bgUpdateChecker As System.ComponentModel.BackgroundWorker
    Friend WithEvents tmrSetHTML As System.Windows.Forms.Timer
End Class
