Imports System.IO
Imports WTUpdater
Imports WTUpdater.Errors
Imports WTUpdater.UpdaterLib

''' <summary>
''' Tests that show frmOptions and frmUpdater through RunDialog, as a host would. For update checks,
''' a FeedServer answers the feed request.
''' </summary>
Public Class UpdaterTests
    ''' <summary>
    ''' The template refers to its images by relative file name. The check replaces each one with a
    ''' base64 data URI.
    ''' </summary>
    Private Shared Function Feed(ByVal vVersion As String, ByVal vDate As String) As String
        Return (<update>
                    <version><%= vVersion %></version>
                    <datemodified><%= vDate %></datemodified>
                    <template><![CDATA[<body background="bg.png"><img src="download.png"><img src="features.png"></body>]]></template>
                </update>).ToString()
    End Function

    ''' <summary>
    ''' Tag keeps the DialogResult, so a test can check it after the form has closed. Without vStep,
    ''' the dialog closes on the first timer tick.
    ''' </summary>
    Private Shared Function ShowOptions(ByVal vOptions As UpdaterOptions, Optional ByVal vStep As Func(Of frmOptions, Boolean) = Nothing) As frmOptions
        Dim mForm As New frmOptions With {.Options = vOptions, .ErrorReporting = New ErrorReporting}
        mForm.Tag = RunDialog(mForm, Function() vStep Is Nothing OrElse vStep(mForm))
        Return mForm
    End Function

    ''' <summary>
    ''' Shows frmUpdater for version 1.0.0.0 built on 2026-12-01 at noon, with vBody served as
    ''' the feed (no server when Nothing), until the check has ended.
    ''' </summary>
    Private Shared Function Check(ByVal vBody As String, Optional ByVal vOptions As UpdaterOptions = Nothing, Optional ByVal vSkipPrompt As Boolean = False, Optional ByVal vStep As Func(Of frmUpdater, Boolean) = Nothing) As frmUpdater
        ' The version and build time are fixed, so each test's feed version and date decide
        ' whether an update is found.
        Dim mForm As New frmUpdater With {.ErrorReporting = New ErrorReporting, .SkipPrompt = vSkipPrompt,
            .Updater = New Updater With {.ProductName = "Product", .Version = "1.0.0.0", .BuildDate = #12/1/2026 12:00:00 PM#, .Options = vOptions}}
        ' With no server the request fails, which the form reports as "Unable to check updates!".
        Dim mServer As FeedServer = If(vBody Is Nothing, Nothing, New FeedServer(vBody))
        Try
            ' btnCloseUpdater becomes enabled once the check has ended, so by default the dialog
            ' is closed at that point.
            RunDialog(mForm, Function() If(vStep Is Nothing, Find(Of Button)(mForm, "btnCloseUpdater").Enabled, vStep(mForm)))
            ' The server is kept after disposal so a test can read the paths it was asked for.
            mForm.Tag = mServer
        Finally
            ' Closing the listener frees the single port for the next test, because all tests use
            ' the same address.
            If mServer IsNot Nothing Then mServer.Dispose()
        End Try
        Return mForm
    End Function

    Private Shared Function Page(ByVal vForm As frmUpdater) As String
        ' Text the form wrote into the browser; an empty page means no update was shown.
        Return Find(Of ExtendedWebBrowser.ExtendedWebBrowser)(vForm, "wbTemplate").DocumentText
    End Function

    <Fact>
    Public Sub Options_ShowsTheGivenOptions()
        Dim mForm As frmOptions = ShowOptions(New UpdaterOptions With {.IsAutoUpdate = True, .IsPromptBeforeUpdateCheck = True, .UpdateInterval = 30})
        Assert.True(Find(Of CheckBox)(mForm, "chkEnabledAutoUpdate").Checked)
        Assert.True(Find(Of CheckBox)(mForm, "chkPromptBeforeCheck").Checked)
        Assert.Equal(30D, Find(Of NumericUpDown)(mForm, "txtDays").Value)
        Assert.True(Find(Of NumericUpDown)(mForm, "txtDays").Enabled)

        ' Prompting shows checked only while automatic checks are on.
        mForm = ShowOptions(New UpdaterOptions With {.IsAutoUpdate = False, .IsPromptBeforeUpdateCheck = True})
        Assert.False(Find(Of CheckBox)(mForm, "chkPromptBeforeCheck").Checked)
        Assert.False(Find(Of CheckBox)(mForm, "chkPromptBeforeCheck").Enabled)
        Assert.False(Find(Of NumericUpDown)(mForm, "txtDays").Enabled)
        Assert.False(Find(Of Label)(mForm, "lblDaysCheck").Enabled)
        Assert.Empty(mForm.ErrorReporting.ErrorLogs)
    End Sub

    <Fact>
    Public Sub Options_SaveAndCloseStoresTheChanges()
        Dim mOptions As New UpdaterOptions With {.IsAutoUpdate = True, .IsPromptBeforeUpdateCheck = True, .UpdateInterval = 30}
        ' The step runs once: auto update off, 7 days, then Save. Save closes the dialog with OK
        ' and writes False, False and 7 into the caller's object. The prompt flag becomes False
        ' although it was True, because automatic checks are now off.
        Dim mForm As frmOptions = ShowOptions(mOptions, Function(f)
                                                             Find(Of CheckBox)(f, "chkEnabledAutoUpdate").Checked = False
                                                             Find(Of NumericUpDown)(f, "txtDays").Value = 7
                                                             Find(Of Button)(f, "btnApply").PerformClick()
                                                             Return True
                                                         End Function)
        Assert.Equal(DialogResult.OK, mForm.Tag)
        Assert.False(mOptions.IsAutoUpdate)
        Assert.False(mOptions.IsPromptBeforeUpdateCheck)
        Assert.Equal(7, mOptions.UpdateInterval)
    End Sub

    <Fact>
    Public Sub Options_WithoutOptionsShowsTheDefaults()
        ' Without options the form falls back to new defaults (15 days, unchecked) and records no
        ' error.
        Dim mForm As frmOptions = ShowOptions(Nothing)
        Assert.Equal(15, mForm.Options.UpdateInterval)
        Assert.False(Find(Of CheckBox)(mForm, "chkEnabledAutoUpdate").Checked)
        Assert.Empty(mForm.ErrorReporting.ErrorLogs)
    End Sub

    <Fact>
    Public Sub Options_TranslatesItselfThroughTheHostsLanguage()
        ' Language is shared by every form, so the Finally clears it and later tests see
        ' untranslated text. The nested chkEnabledAutoUpdate entry under gbSettings is applied as
        ' well.
        WTUpdater.Language = LanguageTests.Loaded()
        Try
            Dim mForm As frmOptions = ShowOptions(New UpdaterOptions)
            Assert.Equal("Update-Einstellungen", mForm.Text)
            Assert.Equal("Einstellungen", Find(Of GroupBox)(mForm, "gbSettings").Text)
            Assert.Equal("Automatisch suchen", Find(Of CheckBox)(mForm, "chkEnabledAutoUpdate").Text)
            Assert.Equal("Speichern", Find(Of Button)(mForm, "btnApply").Text)
        Finally
            WTUpdater.Language = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub Options_RecordsAnErrorWithItsSource()
        ' Save and Close after the host took the options away.
        Dim mForm As frmOptions = ShowOptions(New UpdaterOptions, Function(f)
                                                                      ' Taking the options away makes Save fail inside
                                                                      ' btnApply_Click. The form catches the error and
                                                                      ' records it with that source and the current time,
                                                                      ' instead of letting it escape the dialog.
                                                                      f.Options = Nothing
                                                                      Find(Of Button)(f, "btnApply").PerformClick()
                                                                      Return True
                                                                  End Function)
        Dim mLog As ErrorLog = mForm.ErrorReporting.ErrorLogs.Single()
        Assert.Equal("WTUpdater.frmOptions.btnApply_Click", mLog.SourceName)
        Assert.NotEmpty(mLog.Error)
        Assert.True(Now.Subtract(mLog.ErrorDate).TotalMinutes < 1)
    End Sub

    <Fact>
    Public Sub Check_ShowsANewVersionWithItsImagesInlined()
        Dim mForm As frmUpdater = Check(Feed("2.0.0.0", "2026-11-01"))
        Assert.Equal("/Product.xml?force=" & Today.ToOADate(), CType(mForm.Tag, FeedServer).Paths.Single())
        Dim mPage As String = Page(mForm)
        Assert.Contains("<body background=""data:image/png;base64,", mPage)
        Assert.Contains("<img src=""data:image/png;base64,", mPage)
        ' No ".png" remains, so all three image references were inlined.
        Assert.DoesNotContain(".png", mPage)
        Assert.Empty(mForm.ErrorReporting.ErrorLogs)
    End Sub

    <Fact>
    Public Sub Check_FindsNoUpdateForAnOlderVersionOrTheSameVersionOfTheSameDay()
        ' The same version is new only when the feed is dated after the build's day.
        Assert.NotEmpty(Page(Check(Feed("1.0.0.0", "2026-12-02"))))

        ' Same version on the build's day, and older versions dated weeks after it: none is an
        ' update, so the date decides only when the versions are equal.
        For Each mFeed As String In {Feed("1.0.0.0", "2026-12-01"), Feed("0.9.0.0", "2026-12-24"), Feed("0.9.10.0", "2026-12-24")}
            Dim mForm As frmUpdater = Check(mFeed)
            Assert.Empty(Page(mForm))
            Assert.Equal("No Update Found!", Find(Of Label)(mForm, "lblCheckingupdates").Text)
        Next
    End Sub

    <Fact>
    Public Sub Check_ReportsAnAnswerThatIsNotXmlAndNoServer()
        ' An answer that is not XML counts as "no update" and points to the product website. A
        ' missing server gives "Unable to check updates!" with an "Unable to contact" message.
        Dim mForm As frmUpdater = Check("Not found")
        Assert.Equal("No Update Found!", Find(Of Label)(mForm, "lblCheckingupdates").Text)
        Assert.Equal("Please check product website for latest update.", Find(Of Label)(mForm, "lblError").Text)

        mForm = Check(Nothing)
        Assert.Equal("Unable to check updates!", Find(Of Label)(mForm, "lblCheckingupdates").Text)
        Assert.StartsWith("Unable to contact", Find(Of Label)(mForm, "lblError").Text)
    End Sub

    <Fact>
    Public Sub Check_PromptsFirstUnlessSkipped()
        Dim mOptions As New UpdaterOptions With {.IsAutoUpdate = True, .IsPromptBeforeUpdateCheck = True}
        Dim mPrompted As Boolean = False
        Dim mForm As frmUpdater = Check(Feed("2.0.0.0", "2026-11-01"), mOptions, False,
                                        Function(f)
                                            If Not mPrompted Then
                                                ' With prompting on, only pnlPrompt shows at first.
                                                ' The step records this, clicks btnContinue, and
                                                ' returns False so the dialog keeps waiting until
                                                ' the check ends.
                                                mPrompted = Find(Of Panel)(f, "pnlPrompt").Visible AndAlso Not Find(Of Panel)(f, "pnlUpdater").Visible
                                                Find(Of Button)(f, "btnContinue").PerformClick()
                                                Return False
                                            End If
                                            Return Find(Of Button)(f, "btnCloseUpdater").Enabled
                                        End Function)
        Assert.True(mPrompted)
        Assert.NotEmpty(Page(mForm))

        ' SkipPrompt bypasses the prompt panel, so the default wait for btnCloseUpdater is enough.
        Assert.NotEmpty(Page(Check(Feed("2.0.0.0", "2026-11-01"), mOptions, True)))
    End Sub

    <Fact>
    Public Sub NewWindow_IsCancelledAndOnlyWebLinksAreHandedOn()
        ' Stands in for the desktop's URL opener that Process.Start hands a link to.
        Dim mBin As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "wt-open-" & Guid.NewGuid().ToString("N"))).FullName
        Dim mLog As String = Path.Combine(mBin, "opened")
        ' A script named xdg-open, placed first on PATH, appends the link it receives to mLog, so
        ' the test can see what Process.Start handed on.
        File.WriteAllText(Path.Combine(mBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & mLog & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(mBin, "xdg-open")).WaitForExit()
        Dim mPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", mBin & ":" & mPath)
        Try
            Dim mForm As New frmUpdater With {.ErrorReporting = New ErrorReporting}
            Dim mBrowser = Find(Of ExtendedWebBrowser.ExtendedWebBrowser)(mForm, "wbTemplate")

            ' True means the handler cancelled the new window. An ftp link is neither opened nor
            ' recorded as an error.
            Assert.True(mBrowser.RaiseNewWindow(New Uri("ftp://localhost/file")))
            Threading.Thread.Sleep(500)
            Assert.False(File.Exists(mLog))
            Assert.Empty(mForm.ErrorReporting.ErrorLogs)

            ' Handed on: opened, or the failure of Process.Start recorded.
            Assert.True(mBrowser.RaiseNewWindow(New Uri("http://localhost:8080/download")))
            ' The pause gives the started script time to write its log before the check.
            Threading.Thread.Sleep(500)
            Assert.True((File.Exists(mLog) AndAlso File.ReadAllText(mLog).Trim() = "http://localhost:8080/download") OrElse
                        mForm.ErrorReporting.ErrorLogs.Single().SourceName = "WTUpdater.frmUpdater.wbTemplate_NewWindowExtended")
        Finally
            ' PATH is restored even when an assertion fails, so later tests start processes as
            ' usual.
            Environment.SetEnvironmentVariable("PATH", mPath)
        End Try
    End Sub
End Class
