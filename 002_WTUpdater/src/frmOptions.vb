' A dialog that shows an UpdaterOptions object and edits it in place. On load it fills the
' auto-update checkbox, the day-interval spinner and the prompt checkbox from the options,
' creating default options if none were given. The checkbox handlers write each change straight
' back to that object, while the interval is copied back only when Apply is pressed, which also
' sets DialogResult to OK. Each handler catches exceptions and passes the message and its own name
' to ErrorReporting.
Imports System.Windows.Forms
Imports System.Drawing
Imports WTUpdater.UpdaterLib
Imports WTUpdater.Errors

Public Class frmOptions
#Region " Private members "
    ''' <summary>
    ''' The checkbox handlers change this object as soon as a box is toggled, not only on Apply.
    ''' </summary>
    Private _Options As UpdaterOptions
    Private _ErrorReporting As ErrorReporting = Nothing
#End Region

#Region " Constructor "
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region


#Region " Public Properites "
    Public Property Options() As UpdaterOptions
        Get
            Return _Options
        End Get
        Set(value As UpdaterOptions)
            _Options = value
        End Set
    End Property

    Public Property ErrorReporting() As ErrorReporting
        Get
            Return _ErrorReporting
        End Get
        Set(value As ErrorReporting)
            _ErrorReporting = value
        End Set
    End Property

#End Region

#Region " Private methods "
    Private Sub frmOptions_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = System.Drawing.Icon.FromHandle(Global.WTUpdater.My.Resources.Resources.web_down16x16.GetHicon())

            'Create default options
            If _Options Is Nothing Then
                ' Later handlers dereference Options without checking it, so a default object is
                ' made here when the caller set none.
                _Options = New UpdaterOptions
            End If

            'Assign the options the user gave me
            chkEnabledAutoUpdate.Checked = Options.IsAutoUpdate
            ' NumericUpDown rejects values outside Minimum and Maximum, left at 0 and 100, so the
            ' interval is brought within them.
            txtDays.Value = Math.Min(Math.Max(Options.UpdateInterval, txtDays.Minimum), txtDays.Maximum)
            ' Assigning Checked raises CheckedChanged when the value changes, which runs the
            ' handlers below against Options. The prompt box shows checked only when auto update
            ' is on as well: with IsAutoUpdate False and the prompt flag True, it shows unchecked.
            chkPromptBeforeCheck.Checked = (chkEnabledAutoUpdate.Checked = True AndAlso Options.IsPromptBeforeUpdateCheck = True)
            ' The same enable rule is applied again in chkEnabledAutoUpdate_CheckedChanged.
            chkPromptBeforeCheck.Enabled = Options.IsAutoUpdate
            txtDays.Enabled = Options.IsAutoUpdate
            lblDaysCheck.Enabled = Options.IsAutoUpdate

            'Set Language if necessary
            If Language IsNot Nothing Then
                Language.SetLanguage(Me)
            End If
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmOptions.frmOptions_Load")
        End Try

    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click
        Try
            ' The decimal spinner value becomes a whole number of days. Only here does the
            ' interval reach Options.
            Options.UpdateInterval = Convert.ToInt32(txtDays.Value)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmOptions.btnApply_Click")
        End Try
    End Sub

    Private Sub chkEnabledAutoUpdate_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEnabledAutoUpdate.CheckedChanged
        Try
            ' Turning auto update off also clears the prompt flag, in Options and on screen.
            If chkEnabledAutoUpdate.Checked = False Then
                Options.IsPromptBeforeUpdateCheck = False
                chkPromptBeforeCheck.Checked = False
            End If

            Options.IsAutoUpdate = chkEnabledAutoUpdate.Checked

            chkPromptBeforeCheck.Enabled = Options.IsAutoUpdate
            txtDays.Enabled = Options.IsAutoUpdate
            lblDaysCheck.Enabled = Options.IsAutoUpdate
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmOptions.chkEnabledAutoUpdate_CheckedChanged")
        End Try
    End Sub


    Private Sub chkPromptBeforeCheck_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPromptBeforeCheck.CheckedChanged
        Try
            ' This also fires when Load or the auto-update handler sets Checked in code.
            Options.IsPromptBeforeUpdateCheck = chkPromptBeforeCheck.Checked
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmOptions.chkPromptBeforeCheck_CheckedChanged")
        End Try
    End Sub

#Region " NumericUpDown "
    Private Sub txtDays_Leave(sender As System.Object, e As System.EventArgs) Handles txtDays.Leave
        Try
            ' The user can clear the spinner's text while Value keeps the last number. Restoring
            ' the text keeps what is shown in step with the Value that Apply reads.
            If String.IsNullOrEmpty(txtDays.Text) Then
                txtDays.Text = CStr(txtDays.Value)
            End If
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmOptions.txtDays_Leave")
        End Try
    End Sub

#End Region

#End Region


End Class
