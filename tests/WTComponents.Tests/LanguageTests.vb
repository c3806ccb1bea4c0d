Imports System.IO
Imports System.Reflection
Imports WTLanguageManager.Classes

''' <summary>
''' Tests for Language: loading a file checked against this test assembly, loading from bytes
''' without that check, and applying the loaded entries to live forms.
''' </summary>
Public Class LanguageTests
    ''' <summary>
    ''' A language file for this test assembly, as LoadLanguage expects it from its caller.
    ''' </summary>
    Friend Shared Function LanguageXml(Optional ByVal vApplication As String = Nothing, Optional ByVal vName As String = "Deutsch") As XElement
        ' The defaults match this test assembly: application is the file name without its
        ' extension and version is major.minor of the product version. LoadLanguage accepts the
        ' file only when both match, so any other vApplication makes the file belong to another
        ' program.
        Dim mInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location)
        ' " TESTFORM " and "BTNOK" still match TestForm and btnOk, and GetFormByName("testform")
        ' finds the entry. The tests therefore show that form names are matched trimmed and
        ' without regard to case, and control names without regard to case. The CDATA message
        ' keeps its angle brackets as plain text.
        Return <language name=<%= vName %> code="de" start="2100"
                   application=<%= If(vApplication, Path.GetFileNameWithoutExtension(mInfo.FileName)) %>
                   version=<%= mInfo.ProductMajorPart & "." & mInfo.ProductMinorPart %>>
                   <Forms>
                       <Form name="HostForm" text="Host">
                           <Controls>
                               <Control name="ucPanel"><Controls><Control name="lblTitle" text="Host title"/></Controls></Control>
                           </Controls>
                       </Form>
                       <Form name=" TESTFORM " text="Translated" usehelpprovider="true" showhelp="true">
                           <Controls>
                               <Control name="BTNOK" text="Translated OK" type="CT_Button">
                                   <Location><X>10</X><Y>12</Y></Location><Size><Width>100</Width><Height>30</Height></Size>
                               </Control>
                               <Control name="gbMain" text="Group" type="CT_GroupBox">
                                   <Controls>
                                       <Control name="lblName" text="Name :" autosize="true">
                                           <Location><X>40</X><Y>40</Y></Location><Size><Width>300</Width><Height>40</Height></Size>
                                       </Control>
                                   </Controls>
                               </Control>
                               <Control name="txtInput" text="" tooltip="Enter text" usehelpprovider="true" showhelp="true" helpkeyword="kw">
                                   <helpstring>Help text</helpstring>
                               </Control>
                               <Control name="rtbInfo" type="CT_RichTextBox"><rtftext><![CDATA[{\rtf1\ansi Hello}]]></rtftext></Control>
                               <Control name="cboChoice" type="CT_ComboBox"><rtftext><![CDATA[A
B
C]]></rtftext></Control>
                               <Control name="cboSmall" type="CT_ComboBox"><rtftext><![CDATA[X
Y]]></rtftext></Control>
                           </Controls>
                       </Form>
                       <Form name="frmOptions" text="Update-Einstellungen">
                           <Controls>
                               <Control name="gbSettings" text="Einstellungen">
                                   <Controls><Control name="chkEnabledAutoUpdate" text="Automatisch suchen"/></Controls>
                               </Control>
                               <Control name="btnApply" text="Speichern"/>
                           </Controls>
                       </Form>
                   </Forms>
                   <Messages>
                       <Message id="2125"><text><![CDATA[Sprachdatei <nicht> geladen!]]></text></Message>
                       <Message id="2126"><text><![CDATA[Ungültig.]]></text></Message>
                   </Messages>
               </language>
    End Function

    ''' <summary>
    ''' The default "Other" is not this assembly's name, so a successful load here shows that
    ''' LoadDefaultLanguage skips the application check.
    ''' </summary>
    Friend Shared Function Loaded(Optional ByVal vApplication As String = "Other") As Language
        Dim mLanguage As New Language
        ' The assert sits inside the helper, so a load that fails stops the calling test here,
        ' before any form is touched.
        Assert.True(mLanguage.LoadDefaultLanguage(Text.Encoding.UTF8.GetBytes(LanguageXml(vApplication).ToString())))
        Return mLanguage
    End Function

    <Fact>
    Public Sub LoadLanguage_LoadsAFileOfTheCallingProgram()
        Dim mLanguage As New Language
        Assert.True(mLanguage.LoadLanguage(TempFile(LanguageXml().ToString())))
        Assert.Equal("Deutsch", mLanguage.Name)
        Assert.Equal("de", mLanguage.Code)
        Assert.Equal(2100, mLanguage.StringIDStartNumber)
        ' The file holds three forms (HostForm, TESTFORM, frmOptions) and two messages, and
        ' start="2100" becomes StringIDStartNumber.
        Assert.Equal(3, mLanguage.Forms.Count)
        Assert.Equal(2, mLanguage.Messages.Count)
        Assert.Equal("Sprachdatei <nicht> geladen!", mLanguage.GetStringByID(2125, "default"))
    End Sub

    <Fact>
    Public Sub LoadLanguage_RejectsAnotherApplicationAndAMissingFile()
        Dim mLanguage As New Language
        Assert.True(mLanguage.LoadLanguage(TempFile(LanguageXml().ToString())))
        Dim mOther As String = TempFile(LanguageXml("AnotherProgram", "Français").ToString())
        Dim mResult As Boolean = True
        ' Rejecting a file for another program shows exactly one message box, which
        ' CloseMessageBoxes closes and counts. The call returns False and keeps the language
        ' already loaded.
        Assert.Equal(1, CloseMessageBoxes(Sub() mResult = mLanguage.LoadLanguage(mOther)))
        Assert.False(mResult)
        Assert.Equal("Deutsch", mLanguage.Name)

        ' A path that does not exist also returns False and leaves the loaded language in place.
        Assert.False(mLanguage.LoadLanguage(Path.Combine(Path.GetTempPath(), "missing-language.xml")))
        Assert.Equal("Deutsch", mLanguage.Name)
    End Sub

    <Fact>
    Public Sub LoadDefaultLanguage_SkipsTheChecksAndReportsErrors()
        Dim mLanguage As Language = Loaded("AnotherProgram")
        Assert.Equal("AnotherProgram", mLanguage.Application)

        Dim mErrors As New List(Of String)
        AddHandler mLanguage.OnError, Sub(vError, vSource) mErrors.Add(vSource)
        ' An empty array fails without raising OnError. Nothing fails and raises it once, with the
        ' source "Language.LoadDefaultLanguage". Neither call replaces the loaded language.
        Assert.False(mLanguage.LoadDefaultLanguage(New Byte() {}))
        Assert.Empty(mErrors)
        Assert.False(mLanguage.LoadDefaultLanguage(Nothing))
        Assert.Equal({"Language.LoadDefaultLanguage"}, mErrors)
        Assert.Equal("Deutsch", mLanguage.Name)
    End Sub

    <Fact>
    Public Sub SetLanguage_TranslatesTitleTextAndLayout()
        Dim mForm As New TestForm
        Loaded().SetLanguage(mForm)
        Assert.Equal("Translated", mForm.Text)
        Assert.Equal("Translated OK", mForm.btnOk.Text)
        ' The entry's layout replaces the designer's: btnOk moves from 75x23 at (1,1) to 100x30 at
        ' (10,12).
        Assert.Equal(New Size(100, 30), mForm.btnOk.Size)
        Assert.Equal(New Point(10, 12), mForm.btnOk.Location)
        ' A nested entry; AutoSize keeps the designer's layout.
        Assert.Equal("Group", mForm.gbMain.Text)
        Assert.Equal("Name :", mForm.lblName.Text)
        ' The entry asks for 300x40 but sets autosize, so the designer's 50x15 stays.
        Assert.Equal(New Size(50, 15), mForm.lblName.Size)
        ' An empty text and a zero size and location keep the designer's.
        Assert.Equal("Designed", mForm.txtInput.Text)
        Assert.Equal(New Size(80, 20), mForm.txtInput.Size)
        Assert.Equal(New Point(5, 60), mForm.txtInput.Location)
    End Sub

    <Fact>
    Public Sub SetLanguage_FillsRichTextAndComboBoxItems()
        Dim mForm As New TestForm
        Loaded().SetLanguage(mForm)
        ' The rtftext is RTF, and the box's plain Text is compared trimmed.
        Assert.Equal("Hello", mForm.rtbInfo.Text.Trim())
        ' The three lines replace the designer's items "1", "2" and "3". The selected index 1 is
        ' kept.
        Assert.Equal({"A", "B", "C"}, mForm.cboChoice.Items.Cast(Of String))
        Assert.Equal(1, mForm.cboChoice.SelectedIndex)
        ' Fewer items than lines: left as designed.
        Assert.Equal({"only"}, mForm.cboSmall.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub SetLanguage_SetsToolTipAndHelp()
        Dim mForm As New TestForm
        Loaded().SetLanguage(mForm)
        ' Form-level usehelpprovider and showhelp turn on ShowHelp for the form itself. The
        ' txtInput entry supplies the tooltip, the keyword, the help string and its own ShowHelp.
        Assert.Equal("Enter text", mForm.ToolTip1.GetToolTip(mForm.txtInput))
        Assert.True(mForm.HelpProvider1.GetShowHelp(mForm))
        Assert.Equal("kw", mForm.HelpProvider1.GetHelpKeyword(mForm.txtInput))
        Assert.Equal("Help text", mForm.HelpProvider1.GetHelpString(mForm.txtInput))
        Assert.True(mForm.HelpProvider1.GetShowHelp(mForm.txtInput))
    End Sub

    <Fact>
    Public Sub SetLanguage_LeavesAFormThatTheFileDoesNotName()
        ' Only the form name selects an entry: "OtherForm" has none, so nothing changes, even
        ' though its controls have the same names as TESTFORM's entries.
        Dim mForm As New TestForm("OtherForm")
        Loaded().SetLanguage(mForm)
        Assert.Equal("Designed", mForm.Text)
        Assert.Equal("OK", mForm.btnOk.Text)
    End Sub

    <Fact>
    Public Sub SetLanguageForControl_UsesTheEntryOfItsFormOrAnyForm()
        Dim mLanguage As Language = Loaded()
        ' A second ucPanel entry with a different title goes under frmOptions, so the two lookups
        ' below can be told apart.
        mLanguage.GetFormByName("frmOptions").Controls.Add(New WTLanguageManager.Classes.Control("ucPanel", "") With {
            .Controls = New List(Of WTLanguageManager.Classes.Control) From {New WTLanguageManager.Classes.Control("lblTitle", "Options title")}})

        Dim mLoose As New TestPanel
        ' A panel with no parent form gets "Host title" from HostForm's entry.
        mLanguage.SetLanguageForControl(mLoose)
        Assert.Equal("Host title", mLoose.lblTitle.Text)

        Dim mForm As New TestForm("frmOptions")
        Dim mPanel As New TestPanel
        mForm.Controls.Add(mPanel)
        ' Once the panel sits on a form named frmOptions, that form's entry wins.
        mLanguage.SetLanguageForControl(mPanel)
        Assert.Equal("Options title", mPanel.lblTitle.Text)
    End Sub

    <Fact>
    Public Sub GetControlByName_FindsEntriesAndFields()
        Dim mLanguage As Language = Loaded()
        ' Index 1 of the loaded TESTFORM entry is gbMain, because BTNOK comes first.
        Dim mLoaded As WTLanguageManager.Classes.Control = mLanguage.GetFormByName("testform").Controls(1)
        Dim mCopy As WTLanguageManager.Classes.Control = mLanguage.GetControlByName(mLanguage.GetFormByName("TestForm"), "GBMAIN")
        ' GetControlByName over an entry returns a copy, and its child entries are copied too, so
        ' editing the result leaves the loaded language unchanged.
        Assert.NotSame(mLoaded, mCopy)
        Assert.Equal("Group", mCopy.Text)
        Assert.Equal("Name :", mCopy.Controls.Single().Text)
        Assert.NotSame(mLoaded.Controls(0), mCopy.Controls(0))

        Dim mForm As New TestForm
        ' With a live form, this overload searches the language entry of that form and returns
        ' entry data, here the text "Name :".
        Assert.Equal("Name :", mLanguage.GetControlByName(mForm, "lblName").Text)
        ' With the name first, the overload returns the live control itself, or Nothing when the
        ' form has no control of that name.
        Assert.Same(mForm.btnOk, mLanguage.GetControlByName("btnOk", mForm))
        Assert.Null(mLanguage.GetControlByName("btnMissing", mForm))
    End Sub

    <Fact>
    Public Sub GetStringByID_ReturnsTheTextOrTheDefault()
        Dim mLanguage As Language = Loaded()
        Assert.Equal("Ungültig.", mLanguage.GetStringByID(2126, "default"))
        ' 9999 is not among the messages, so the caller's default is returned.
        Assert.Equal("default", mLanguage.GetStringByID(9999, "default"))
    End Sub

    <Fact>
    Public Sub RaiseLanguageChangedEvent_RaisesApplicationLanguageChanged()
        ' The event can be raised on a Language that has loaded no file.
        Dim mLanguage As New Language
        Dim mRaised As Integer = 0
        AddHandler mLanguage.ApplicationLanguageChanged, Sub() mRaised += 1
        mLanguage.RaiseLanguageChangedEvent()
        Assert.Equal(1, mRaised)
    End Sub

    <Fact>
    Public Sub EditorEntries_CloneMessagesAndMapControlTypes()
        Dim mMessage As New Message With {.ID = "7", .Text = "Seven"}
        Dim mCopy As Message = mMessage.Clone()
        Assert.NotSame(mMessage, mCopy)
        Assert.Equal("7", mCopy.ID)
        Assert.Equal("Seven", mCopy.Text)

        Assert.Equal(GetType(Button), New WTLanguageManager.Classes.Control With {.Type = WTLanguageManager.Classes.Control.CONTROL_TYPES.CT_Button}.GetControlSystemType())
        ' CT_Button maps to Button. A value outside the enum, here 99, maps to Nothing instead of
        ' throwing.
        Assert.Null(New WTLanguageManager.Classes.Control With {.Type = CType(99, WTLanguageManager.Classes.Control.CONTROL_TYPES)}.GetControlSystemType())
    End Sub
End Class
