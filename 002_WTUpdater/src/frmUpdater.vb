' Checks for a newer release by fetching an XML descriptor on a BackgroundWorker and, when a newer
' release is found, showing the descriptor's HTML template in an embedded browser. Load either
' shows a prompt panel or calls CheckUpdates, which resets the UI and shared state and then starts
' the worker with the descriptor URL. The worker records its outcome in mUpdateState and the
' parsed document in mXMLDoc. RunWorkerCompleted then reads both on the UI thread to pick a
' message or render the template through SetHTML.
Imports System.Resources
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Public Class frmUpdater
    ''' <summary>
    ''' Outcome of one check, written by the worker and read by the completion handler.
    ''' US_NoFileExists marks a response that could not be parsed as XML.
    ''' </summary>
    Private Enum UPDATE_STATUS
        US_NoUpdates
        US_NewVersion
        US_Error
        US_NoFileExists
    End Enum

    Private Delegate Sub delSetHTML(ByVal vHtml As String)

    ''' <summary>
    ''' Parsed descriptor from the latest check. It is set on the worker thread and read in
    ''' RunWorkerCompleted to get the template.
    ''' </summary>
    Private mXMLDoc As XmlDocument = Nothing
    Private mUpdateState As UPDATE_STATUS = UPDATE_STATUS.US_NoUpdates

    Private _Updater As UpdaterLib.Updater
    Private _ErrorReporting As Errors.ErrorReporting = Nothing
    ''' <summary>
    ''' When True, the check starts at once even if the options ask for a prompt first.
    ''' </summary>
    Private _SkipPrompt As Boolean = False

    Public Property Updater() As UpdaterLib.Updater
        Get
            Return _Updater
        End Get
        Set(ByVal value As UpdaterLib.Updater)
            _Updater = value
        End Set
    End Property

    Public Property ErrorReporting() As Errors.ErrorReporting
        Get
            Return _ErrorReporting
        End Get
        Set(ByVal value As Errors.ErrorReporting)
            _ErrorReporting = value
        End Set
    End Property

    Public Property SkipPrompt() As Boolean
        Get
            Return _SkipPrompt
        End Get
        Set(ByVal value As Boolean)
            _SkipPrompt = value
        End Set
    End Property

    Private Sub frmUpdater_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = Icon.FromHandle(My.Resources.web_down16x16.GetHicon())

            ' Missing options are replaced with a default instance so the prompt test below has
            ' something to read.
            If (_Updater.Options Is Nothing) Then
                _Updater.Options = New UpdaterLib.UpdaterOptions
            End If

            ' With prompting on and not skipped, only the prompt panel is shown, and the check
            ' waits for btnContinue.
            If (_Updater.Options.IsPromptBeforeUpdateCheck = True) Then
                If (_SkipPrompt = False) Then
                    pnlPrompt.Visible = _Updater.Options.IsPromptBeforeUpdateCheck
                    pnlUpdater.Visible = Not pnlPrompt.Visible
                    Return
                End If
            End If

            CheckUpdates()
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmUpdater.frmUpdater_Load")
        End Try
    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Try
            CheckUpdates()
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmUpdater.btnContinue_Click")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnCloseUpdater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseUpdater.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so it touches no controls and reports only through mUpdateState
    ''' and mXMLDoc. e.Argument is the URL built in CheckUpdates.
    ''' </summary>
    Private Sub bgUpdateChecker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgUpdateChecker.DoWork
        Dim lVersionTest As Version
        Dim lActualVersion As Version
        Dim lDateTest As Date
        Dim lXNVersion As XmlNode, lXNDate As XmlNode
        Dim lTest As String
        Dim lXNTemplate As XmlNode, lXNUpdate As XmlNode

        Try
            mXMLDoc = New XmlDocument

            mXMLDoc.PreserveWhitespace = False
            mXMLDoc.Load(e.Argument)

            lXNUpdate = mXMLDoc.SelectSingleNode("//update")
            lXNTemplate = mXMLDoc.SelectSingleNode("//template")

            ' A descriptor needs both an update and a template element. Without either, the result
            ' is no update rather than an error.
            If lXNUpdate Is Nothing OrElse _
                lXNTemplate Is Nothing Then
                mUpdateState = UPDATE_STATUS.US_NoUpdates
                Exit Sub
            End If

            ' --- try to validate the version number '
            lTest = ""
            lDateTest = Date.MinValue
            ' A path starting with // searches the whole document, not only below the update node.
            lXNVersion = lXNUpdate.SelectSingleNode("//version")
            lXNDate = lXNUpdate.SelectSingleNode("//datemodified")

            If Not lXNVersion Is Nothing AndAlso _
                Not lXNVersion.FirstChild Is Nothing AndAlso _
                 Not String.IsNullOrEmpty(lXNVersion.FirstChild.Value) Then
                lTest = lXNVersion.FirstChild.Value
            End If

            If Not lXNDate Is Nothing AndAlso Not lXNDate.FirstChild Is Nothing Then
                Date.TryParse(lXNDate.FirstChild.Value, lDateTest)
            End If

            ' Both a non-empty version text and a parsed date are required. TryParse leaves
            ' Date.MinValue on failure, so an unreadable date also ends as no update.
            If String.IsNullOrEmpty(lTest) OrElse _
                lDateTest = Date.MinValue Then
                mUpdateState = UPDATE_STATUS.US_NoUpdates
                Return
            End If

            ' Version text that is not two to four dot-separated numbers throws here, and the
            ' Catch turns it into US_Error.
            lVersionTest = New Version(lTest)
            lActualVersion = New Version(_Updater.Version)

            If lVersionTest > lActualVersion Then
                mUpdateState = UPDATE_STATUS.US_NewVersion
            End If

            ' With equal versions the date decides. .Date drops the time and CLng of the OLE date
            ' gives a whole day number, so a release published a day after the build date counts
            ' as new, while one from the same day does not. A published 1.3.0 against an installed
            ' 1.2.9 is already new above.
            If (mUpdateState <> UPDATE_STATUS.US_NewVersion) Then
                If lVersionTest = lActualVersion Then
                    If CLng(_Updater.BuildDate.Date.ToOADate) < CLng(lDateTest.Date.ToOADate) Then
                        mUpdateState = UPDATE_STATUS.US_NewVersion
                    End If
                End If
            End If
        Catch ex As Exception
            ' A response that is not XML is told apart by the exception's type, and is shown as
            ' "no update" instead of a connection error.
            If TypeOf ex Is XmlException Then
                mUpdateState = UPDATE_STATUS.US_NoFileExists
            Else
                mUpdateState = UPDATE_STATUS.US_Error
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns, so it may update controls. The close button is
    ''' re-enabled whatever the outcome.
    ''' </summary>
    Private Sub bgUpdateChecker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgUpdateChecker.RunWorkerCompleted
        Try
            btnCloseUpdater.Enabled = True

            Select Case mUpdateState
                Case UPDATE_STATUS.US_Error
                    lblCheckingupdates.Text = "Unable to check updates!"
                    picLoader.Visible = False

                    lblError.ForeColor = Color.Red
                    lblError.Text = "Unable to contact the Fabrikam Software server!" & vbCrLf & _
                        "Please check your internet connection."
                    lblError.Visible = True
                Case UPDATE_STATUS.US_NewVersion
                    lblCheckingupdates.Visible = False
                    picLoader.Visible = False

                    Dim lXNTemplate As XmlNode = mXMLDoc.SelectSingleNode("//template")

                    If Not lXNTemplate Is Nothing Then
                        ' The template's first child text is the page HTML.
                        SetHTML(lXNTemplate.FirstChild.Value)
                    Else
                        lblCheckingupdates.Text = "Unable to check updates!"
                        picLoader.Visible = False
                    End If
                Case UPDATE_STATUS.US_NoUpdates
                    picLoader.Visible = False
                    lblCheckingupdates.Text = "No Update Found!"
                Case UPDATE_STATUS.US_NoFileExists
                    picLoader.Visible = False
                    lblCheckingupdates.Text = "No Update Found!"
                    lblError.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    lblError.Text = "Please check product website for latest update."
                    lblError.Visible = True
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pop-up windows from the template are cancelled. Only absolute http or https links are passed
    ''' to Process.Start, which opens them in the system's default handler; any other address is
    ''' dropped.
    ''' </summary>
    Private Sub wbTemplate_NewWindowExtended(ByVal sender As Object, ByVal e As ExtendedWebBrowser.WebBrowserNewWindowExtendedEventArgs) Handles wbTemplate.NewWindowExtended
        Try
            e.Cancel = True

            Dim lUri As Uri = Nothing

            If e.Url IsNot Nothing AndAlso _
                Uri.TryCreate(e.Url.ToString(), UriKind.Absolute, lUri) AndAlso _
                (lUri.Scheme = Uri.UriSchemeHttp OrElse lUri.Scheme = Uri.UriSchemeHttps) Then
                Process.Start(lUri.AbsoluteUri)
            End If
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmUpdater.wbTemplate_NewWindowExtended")
        End Try
    End Sub

    ''' <summary>
    ''' Puts the UI into its waiting state before starting the worker. DoEvents lets the panel
    ''' switch and loader repaint first.
    ''' </summary>
    Private Sub CheckUpdates()
        Try
            wbTemplate.DocumentText = String.Empty
            btnCloseUpdater.Enabled = False
            picLoader.Visible = True
            lblCheckingupdates.Visible = True
            wbTemplate.Visible = False
            lblError.Visible = False

            lblCheckingupdates.Text = "Please wait....checking updates"
            lblError.Text = ""

            pnlPrompt.Visible = False
            pnlUpdater.Visible = Not pnlPrompt.Visible
            Application.DoEvents()

            ' The literal is joined to Today.ToOADate before formatting, so the URL is the
            ' settings base, then the product name, then ".xml?force=" and today's day number. The
            ' URL therefore changes once a day.
            Dim lUpdateURL As String = String.Format("{0}{1}.xml?force=" & Today.ToOADate, My.Settings.UPDATE_URL, _Updater.ProductName)

            ' Each run starts from US_NoUpdates, and DoWork changes that only for a newer release
            ' or an exception.
            mUpdateState = UPDATE_STATUS.US_NoUpdates
            mXMLDoc = Nothing
            bgUpdateChecker.RunWorkerAsync(lUpdateURL)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' From a non-UI thread it re-invokes itself through Invoke. On the UI thread it replaces the
    ''' texts bg.png, download.png and features.png with base64 PNG data URIs of embedded resources,
    ''' so the page needs no separate image files.
    ''' </summary>
    Private Sub SetHTML(ByVal vHtml As String)
        If Me.InvokeRequired Then
            Dim lDelegate As New delSetHTML(AddressOf SetHTML)

            Me.Invoke(lDelegate, New Object() {vHtml})
        Else
            Dim lsImgBg As String = GetImageBase64String(My.Resources.bg)
            Dim lsImgDown As String = GetImageBase64String(My.Resources.web_down1)
            Dim lsImgFeature As String = GetImageBase64String(My.Resources.app_options)

            ' An empty string from GetImageBase64String leaves that name in the HTML unchanged.
            If Not String.IsNullOrEmpty(lsImgBg) Then vHtml = vHtml.Replace("bg.png", String.Format("data:image/png;base64,{0}", lsImgBg))
            If Not String.IsNullOrEmpty(lsImgDown) Then vHtml = vHtml.Replace("download.png", String.Format("data:image/png;base64,{0}", lsImgDown))
            If Not String.IsNullOrEmpty(lsImgFeature) Then vHtml = vHtml.Replace("features.png", String.Format("data:image/png;base64,{0}", lsImgFeature))

            wbTemplate.Document.Write(vHtml)
            wbTemplate.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the image as PNG into memory and returns it as base64. It returns an empty string for
    ''' Nothing, or after logging when saving fails.
    ''' </summary>
    Private Function GetImageBase64String(ByVal vImage As Image) As String
        Dim lsBase64 As String = ""

        Try
            If Not vImage Is Nothing Then
                Dim lMem As New MemoryStream

                vImage.Save(lMem, Imaging.ImageFormat.Png)
                lsBase64 = System.Convert.ToBase64String(lMem.ToArray())
                lMem.Dispose()
            End If
        Catch ex As Exception
            _ErrorReporting.AddError(ex.Message, "WTUpdater.frmUpdater.GetImageBase64String")
        End Try

        Return lsBase64
    End Function
End Class
