' Holds a translation table for a WinForms application, loaded by XmlSerializer from a file or a
' byte buffer, and pushes its strings onto live forms and controls. LoadLanguage or
' LoadDefaultLanguage replaces the header values and the Forms and Messages lists. SetLanguage or
' SetLanguageForControl then finds the matching form entry by name and walks its nested control
' entries. Each live object is located through reflection on a field of the owning class, and its
' layout, text, rich text, tooltip and help values are set. GetStringByID serves message texts
' with a fallback, failures are reported through OnError rather than thrown, and Message stores
' one id/text pair written to XML as a CDATA section.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ComponentModel

<Serializable()> _
<XmlRoot("language")> _
Public Class Language


#Region "Events"
    ''' <summary>
    ''' Raised only by RaiseLanguageChangedEvent; loading a language does not raise it, so callers
    ''' raise it after a successful load.
    ''' </summary>
    Public Event ApplicationLanguageChanged()
    ''' <summary>
    ''' Raised by AddError from the catch blocks, carrying the exception message and a
    ''' "Class.Method" source string.
    ''' </summary>
    Public Event OnError(ByVal vError As String, ByVal vSourceName As String)
#End Region

#Region "Members"
    ''' <summary>
    ''' Initial values stay in effect when a deserialized file omits the matching attribute, because
    ''' XmlSerializer builds the object with these initializers before reading it.
    ''' </summary>
    Private _Name As String = "English"
    Private _Code As String = "en"
    Private _StringIDStartNumber As Integer = 2000
    Private _Application As String = "Application"
    Private _Version As String = "1.0"
    ''' <summary>
    ''' Form and Message here are the project's own entry types, not the WinForms Form class; the
    ''' lists are replaced, not merged, on every successful load.
    ''' </summary>
    Private _Forms As New List(Of Form)
    Private _Messages As New List(Of Message)
#End Region

#Region "Properties"
    <XmlAttribute("name")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    <XmlAttribute("code")> _
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal value As String)
            _Code = value
        End Set
    End Property

    <XmlAttribute("start")> _
    Public Property StringIDStartNumber() As Integer
        Get
            Return _StringIDStartNumber
        End Get
        Set(ByVal value As Integer)
            _StringIDStartNumber = value
        End Set
    End Property

    <XmlAttribute("application")> _
    Public Property Application() As String
        Get
            Return _Application
        End Get
        Set(ByVal value As String)
            _Application = value
        End Set
    End Property

    <XmlAttribute("version")> _
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' Carries no XML attribute, so XmlSerializer writes it as a child element under the property's
    ''' own name.
    ''' </summary>
    Public Property Forms() As List(Of Form)
        Get
            Return _Forms
        End Get
        Set(ByVal value As List(Of Form))
            _Forms = value
        End Set
    End Property

    Public Property Messages() As List(Of Message)
        Get
            Return _Messages
        End Get
        Set(ByVal value As List(Of Message))
            _Messages = value
        End Set
    End Property
#End Region

#Region "Methods & Functions"

    ''' <summary>
    ''' Deserializes into a temporary Language and copies its values into this instance only when
    ''' the file matches the calling assembly. A missing file returns False with no message or
    ''' error. A file that reads but fails the checks shows a message box and returns False.
    ''' Exceptions go to OnError and also return False.
    ''' </summary>
    Public Function LoadLanguage(ByVal vFilename As String) As Boolean
        Try
            Dim mLanguage As Language = Nothing
            Dim mFileStream As FileStream = Nothing
            Dim mSerializer As XmlSerializer = Nothing
            Try
                ' Me.GetType() lets the serializer produce a derived type if this instance is one.
                mSerializer = New XmlSerializer(Me.GetType())
                Dim mFileInfo As New FileInfo(vFilename)
                If mFileInfo.Exists Then
                    mFileStream = mFileInfo.OpenRead()
                    mLanguage = mSerializer.Deserialize(mFileStream)
                    ' GetCallingAssembly names the assembly whose code called LoadLanguage, so the
                    ' checks compare the file against the caller's name and version, not this
                    ' library's.
                    Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Assembly.GetCallingAssembly.Location)
                    If mLanguage IsNot Nothing Then
                        ' The file's application attribute may equal either the caller's file name
                        ' without extension or its FileDescription.
                        If mLanguage.Application = Path.GetFileNameWithoutExtension(Assembly.GetCallingAssembly.Location) OrElse mLanguage.Application = versionInfo.FileDescription Then
                            ' Only major.minor are compared: with a product version of 3.2.5 the
                            ' expected text is "3.2", so a file with version="3.2" passes and
                            ' version="3.2.5" fails.
                            If mLanguage.Version.Trim = String.Format("{0}.{1}", versionInfo.ProductMajorPart, versionInfo.ProductMinorPart).Trim Then
                                _Application = mLanguage.Application
                                _Version = mLanguage.Version

                                _Name = mLanguage.Name
                                _Code = mLanguage.Code
                                _StringIDStartNumber = mLanguage.StringIDStartNumber

                                ' The lists are taken by reference from the temporary object, not
                                ' copied.
                                _Forms = mLanguage.Forms
                                _Messages = mLanguage.Messages
                                Return True
                            End If
                        End If
                        ' The integer IDs are passed to a String parameter, so 2125 is looked up
                        ' as "2125"; the message comes from the language currently loaded, or the
                        ' given default.
                        MsgBox(GetStringByID(2125, "Unable to load language file!") & vbCrLf & GetStringByID(2126, "Language file is invalid or not compatible with current version."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Else
                        MsgBox(GetStringByID(2125, "Unable to load language file!") & vbCrLf & GetStringByID(2126, "Language file is invalid or not compatible with current version."), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If
            Catch ex As Exception
                AddError(ex.Message, "Language.LoadLanguage")
            Finally
                If mFileStream IsNot Nothing Then
                    mFileStream.Close()
                End If
            End Try
        Catch ex As Exception
            AddError(ex.Message, "Language.LoadLanguage")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Loads without the application and version checks of LoadLanguage, so it suits a built-in
    ''' fallback language. An empty buffer returns False with no error. A Nothing buffer throws on
    ''' Length, is caught by the outer Try and is reported through OnError.
    ''' </summary>
    Public Function LoadDefaultLanguage(ByVal vBuffer As Byte()) As Boolean
        Try
            If vBuffer.Length > 0 Then
                Dim mLanguage As Language = Nothing
                Dim mMemoryStream As MemoryStream = Nothing
                Dim mSerializer As XmlSerializer = Nothing

                Try
                    mSerializer = New XmlSerializer(Me.GetType())
                    mMemoryStream = New MemoryStream(vBuffer)
                    mLanguage = mSerializer.Deserialize(mMemoryStream)

                    If mLanguage IsNot Nothing Then
                        _Application = mLanguage.Application
                        _Version = mLanguage.Version

                        _Name = mLanguage.Name
                        _Code = mLanguage.Code
                        _StringIDStartNumber = mLanguage.StringIDStartNumber

                        _Forms = mLanguage.Forms
                        _Messages = mLanguage.Messages
                        Return True
                    End If
                Catch ex As Exception
                    AddError(ex.Message, "Language.LoadDefaultLanguage")
                Finally
                    If mMemoryStream IsNot Nothing Then
                        mMemoryStream.Close()
                    End If
                End Try
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.LoadDefaultLanguage")
        End Try
        Return False
    End Function

    Public Sub RaiseLanguageChangedEvent()
        RaiseEvent ApplicationLanguageChanged()
    End Sub

    ''' <summary>
    ''' Finds the entry whose trimmed, upper-cased name equals the form's name, then sets the
    ''' caption, help settings and all nested control entries. A form with no entry is left
    ''' unchanged.
    ''' </summary>
    Public Sub SetLanguage(ByRef vForm As System.Windows.Forms.Form)
        Try
            Dim mForm As Form
            Dim mFormName As String
            If vForm IsNot Nothing Then
                mFormName = vForm.Name.Trim.ToUpper
                mForm = _Forms.Find(Function(x) x.Name.Trim.ToUpper = mFormName)
                If mForm IsNot Nothing Then
                    '///////////////////////////////////////////////
                    '// Set Form Text
                    '///////////////////////////////////////////////
                    If mForm.Text <> String.Empty Then
                        vForm.Text = mForm.Text
                    End If
                    '///////////////////////////////////////////////
                    '// Set ShowHelp of Helpprovider if defined
                    '///////////////////////////////////////////////
                    If mForm.UseHelpProvider Then
                        ' Uses the reflection overload: reads the form's instance field named with
                        ' the default "_" prefix plus "HelpProvider1", ignoring case.
                        Dim mHelpProvider As System.Windows.Forms.HelpProvider = GetControlByName("HelpProvider1", vForm)
                        If mHelpProvider IsNot Nothing Then
                            mHelpProvider.SetShowHelp(vForm, mForm.ShowHelp)
                            '///////////////////////////////////////////////
                            '// Add language dependent help file to helpprovider
                            '///////////////////////////////////////////////
                            Dim mHelpFile As String = Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath)
                            mHelpFile = Path.Combine(mHelpFile, "Help")
                            If Directory.Exists(mHelpFile) Then
                                mHelpFile = Path.Combine(mHelpFile, mForm.HelpNamespace)
                                If File.Exists(mHelpFile) Then
                                    mHelpProvider.HelpNamespace = mHelpFile
                                End If
                            End If
                        End If
                    End If
                    SetControls(vForm, mForm.Controls)
                End If
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetLanguage")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the child entries of one named control entry to a live control. The control's own
    ''' class fields are then searched for those child names, which suits a user control whose parts
    ''' are fields of its class.
    ''' </summary>
    Public Sub SetLanguageForControl(ByRef vControl As System.Windows.Forms.Control)
        Try
            Dim mControl As Control = Nothing
            If vControl IsNot Nothing Then
                For Each mForm As Form In _Forms
                    ' When the control sits on a form, only the entry with that form's name is
                    ' searched (upper-cased, not trimmed). When it has no form, every entry form
                    ' is searched in list order and the first hit wins.
                    If vControl.FindForm IsNot Nothing AndAlso vControl.FindForm.Name.ToUpper = mForm.Name.ToUpper Then
                        mControl = GetControlByName(mForm, vControl.Name)
                    ElseIf vControl.FindForm Is Nothing Then
                        mControl = GetControlByName(mForm, vControl.Name)
                    End If
                    If mControl IsNot Nothing Then
                        Exit For
                    End If
                Next

                If mControl IsNot Nothing Then
                    SetControls(vControl, mControl.Controls)
                End If
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetLanguageForControl")
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no entry matches; a Nothing argument throws inside the Try and also
    ''' returns Nothing after OnError.
    ''' </summary>
    Public Function GetFormByName(ByVal vFormName As String) As Form
        Dim mForm As Form = Nothing
        Try
            Dim mFormName = vFormName.Trim.ToUpper
            mForm = _Forms.Find(Function(x) x.Name.Trim.ToUpper = mFormName)
        Catch ex As Exception
            AddError(ex.Message, "Language.GetFormByName")
        End Try
        Return mForm
    End Function

    ''' <summary>
    ''' Resolves a live WinForms form to its entry by name, then searches that entry's control tree
    ''' depth-first; the result is a clone of the matching entry.
    ''' </summary>
    Public Function GetControlByName(ByVal vForm As System.Windows.Forms.Form, ByVal vControlName As String) As Control
        Dim mControl As Control = Nothing
        Try
            If vForm IsNot Nothing AndAlso Not String.IsNullOrEmpty(vControlName) Then
                Dim mFormName = vForm.Name.Trim.ToUpper
                Dim mForm As Form = _Forms.Find(Function(x) x.Name.Trim.ToUpper = mFormName)
                If mForm IsNot Nothing Then
                    mControl = Nothing
                    FindControlInCollectionByName(mForm.Controls, vControlName, mControl)
                End If
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
        Return mControl
    End Function
    ''' <summary>
    ''' Same search as the overload above, but starting from an entry form already in hand.
    ''' </summary>
    Public Function GetControlByName(ByVal vForm As Form, ByVal vControlName As String) As Control
        Dim mControl As Control = Nothing
        Try
            If vForm IsNot Nothing AndAlso Not String.IsNullOrEmpty(vControlName) Then
                mControl = Nothing
                FindControlInCollectionByName(vForm.Controls, vControlName, mControl)
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
        Return mControl
    End Function

    ''' <summary>
    ''' Compares IDs trimmed and case-insensitively, so "abc" matches an entry with id " ABC ". The
    ''' default is returned when no entry matches or the lookup throws.
    ''' </summary>
    Public Function GetStringByID(ByVal vId As String, ByVal vDefault As String) As String
        Dim mText As String = vDefault
        Try
            Dim mMessage As Message = Messages.Find(Function(x) x.ID.Trim.ToUpper = vId.Trim.ToUpper)
            If mMessage IsNot Nothing Then
                mText = mMessage.Text
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.GetStringByID")
        End Try
        Return mText
    End Function

    ''' <summary>
    ''' Depth-first search whose result travels in the ByRef vControl. A call whose vControl is
    ''' already set does nothing, which stops deeper levels once a match exists.
    ''' </summary>
    Private Sub FindControlInCollectionByName(ByRef vControls As List(Of Control), ByVal vControlName As String, ByRef vControl As Control)
        Try
            If vControls IsNot Nothing AndAlso Not String.IsNullOrEmpty(vControlName) AndAlso vControl Is Nothing Then
                For Each mctrl As Control In vControls
                    ' Stops the sibling loop when a nested recursive call below has already found
                    ' the match.
                    If vControl IsNot Nothing Then
                        Exit For
                    End If
                    If mctrl.Name.Trim.ToUpper = vControlName.Trim.ToUpper Then
                        ' Stores a clone, not the list entry itself.
                        vControl = CType(mctrl.Clone(), Control)
                        Exit For
                    End If
                    FindControlInCollectionByName(mctrl.Controls, vControlName, vControl)
                Next
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.FindControlInCollectionByName")
        End Try
    End Sub

    ''' <summary>
    ''' Finds an instance field, public or not, named vPrefix plus vName on the live control's
    ''' runtime type, ignoring case. With "btnOK" it reads "_btnOK". A missing field returns
    ''' Nothing, and a Nothing control throws and returns Nothing after OnError.
    ''' </summary>
    Public Function GetControlByName(ByVal vName As String, ByVal vCurrentControl As Windows.Forms.Control, Optional ByVal vPrefix As String = "_") As Object
        Dim mFieldValue As Object = Nothing
        Try
            Dim mFieldInfo As FieldInfo = vCurrentControl.GetType().GetField(vPrefix & vName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase)
            If mFieldInfo Is Nothing Then Return Nothing
            mFieldValue = mFieldInfo.GetValue(vCurrentControl)
        Catch ex As Exception
            AddError(ex.Message, "Language.GetControlByName")
        End Try
        Return mFieldValue
    End Function

    ''' <summary>
    ''' Applies each file entry to the field of the same name on vControl. mObject is Object, so
    ''' AutoSize, Size, Location and Text are late-bound and fail at run time when
    ''' the member is missing. Each section has its own Try, so one failing property does not
    ''' stop the others.
    ''' </summary>
    Private Sub SetControls(ByRef vControl As System.Windows.Forms.Control, ByRef vControls As List(Of Control))
        ' Recurses for every entry, named or not and found or not. Nested entries are therefore
        ' resolved as fields of the same vControl class, not of their parent control.
        Try
            If vControl IsNot Nothing AndAlso vControls IsNot Nothing Then
                For Each mControl As Control In vControls
                    Dim mObject As Object
                    If Not String.IsNullOrEmpty(mControl.Name) Then
                        ' Entries with no name are skipped for property setting, but their
                        ' children are still visited.
                        mObject = GetControlByName(mControl.Name, vControl)
                        If mObject IsNot Nothing Then
                            '///////////////////////////////////
                            '// Set Layout properties
                            '///////////////////////////////////
                            Try
                                ' Layout is applied only for entries not marked AutoSize. A size
                                ' of 0×0 or a location of (0,0) counts as unset, so those exact
                                ' values can never be applied from the file.
                                If Not mControl.AutoSize Then
                                    If mControl.Size <> Size.Empty Then
                                        ' AutoSize is switched off first so the live control keeps
                                        ' the translated size instead of recomputing it.
                                        mObject.AutoSize = False
                                        mObject.Size = mControl.Size
                                    End If
                                    If mControl.Location <> Point.Empty Then
                                        mObject.Location = mControl.Location
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            '///////////////////////////////////
                            '// Set text of control
                            '///////////////////////////////////
                            Try
                                If Not String.IsNullOrEmpty(mControl.Text) Then
                                    ' The text goes to the first property found in the order Text,
                                    ' HeaderText, Caption. Objects with none of them fall back to
                                    ' a late-bound Text assignment.
                                    Dim mPropTitle As PropertyInfo = mObject.GetType.GetProperty("Text")
                                    Dim mPropHeader As PropertyInfo = mObject.GetType.GetProperty("HeaderText")
                                    Dim mPropCaption As PropertyInfo = mObject.GetType.GetProperty("Caption")

                                    If mPropTitle IsNot Nothing Then
                                        mPropTitle.SetValue(mObject, mControl.Text, Nothing)
                                    ElseIf mPropHeader IsNot Nothing Then
                                        mPropHeader.SetValue(mObject, mControl.Text, Nothing)
                                    ElseIf mPropCaption IsNot Nothing Then
                                        mPropCaption.SetValue(mObject, mControl.Text, Nothing)
                                    Else
                                        mObject.Text = mControl.Text
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            '///////////////////////////////////
                            '// Set RTB (RichText)
                            '///////////////////////////////////
                            Try
                                ' An Rtf property receives the value directly. For a combo box
                                ' entry the same value is read as a line-feed separated item list
                                ' instead.
                                If Not String.IsNullOrEmpty(mControl.Rtf) Then
                                    Dim mPropRtf As PropertyInfo = mObject.GetType.GetProperty("Rtf")
                                    If mPropRtf IsNot Nothing Then
                                        mPropRtf.SetValue(mObject, mControl.Rtf, Nothing)
                                    ElseIf mControl.Type = Control.CONTROL_TYPES.CT_ComboBox Then
                                        Dim mComboBox As System.Windows.Forms.ComboBox = TryCast(mObject, ComboBox)
                                        If mComboBox IsNot Nothing Then
                                            Dim mStrings As String() = Split(mControl.Rtf, vbLf)
                                            ' Items are replaced only when the combo already holds
                                            ' at least as many items as there are lines: with 3
                                            ' items, "A\nB\nC" becomes the new list, while four
                                            ' lines leave it unchanged.
                                            If mStrings.Length > 0 AndAlso mComboBox.Items.Count >= mStrings.Length Then
                                                ' The selected index is saved before Clear and
                                                ' restored only if it still falls inside the new
                                                ' list.
                                                Dim mSelectedIndex As Integer = mComboBox.SelectedIndex
                                                mComboBox.Items.Clear()
                                                mComboBox.Items.AddRange(mStrings)
                                                If mSelectedIndex <> -1 AndAlso mSelectedIndex < mComboBox.Items.Count Then
                                                    mComboBox.SelectedIndex = mSelectedIndex
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            '///////////////////////////////////
                            '// Set Tooltip
                            '///////////////////////////////////
                            Try
                                If Not String.IsNullOrEmpty(mControl.ToolTip) Then
                                    ' The tooltip goes to a ToolTip or ToolTipText property first.
                                    ' Otherwise it is registered with the top-level form's field
                                    ' for "ToolTip1", and nothing happens if that field is absent.
                                    Dim mPropToolTip As PropertyInfo = mObject.GetType.GetProperty("ToolTip")
                                    Dim mPropToolTipText As PropertyInfo = mObject.GetType.GetProperty("ToolTipText")
                                    If mPropToolTip IsNot Nothing Then
                                        mPropToolTip.SetValue(mObject, mControl.ToolTip, Nothing)
                                    ElseIf mPropToolTipText IsNot Nothing Then
                                        mPropToolTipText.SetValue(mObject, mControl.ToolTip, Nothing)
                                    Else
                                        Dim mToolTip As ToolTip = GetControlByName("ToolTip1", vControl.TopLevelControl)
                                        If mToolTip IsNot Nothing Then
                                            mToolTip.SetToolTip(mObject, mControl.ToolTip)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            '///////////////////////////////////
                            '// Set HelpProvider
                            '///////////////////////////////////
                            Try
                                If mControl.UseHelpProvider Then
                                    ' All four help settings are taken from the entry and applied
                                    ' through the top-level form's "HelpProvider1" field, matching
                                    ' the form-level lookup in SetLanguage.
                                    Dim mHelpProvider As System.Windows.Forms.HelpProvider = GetControlByName("HelpProvider1", vControl.TopLevelControl)
                                    If mHelpProvider IsNot Nothing Then
                                        mHelpProvider.SetHelpKeyword(mObject, mControl.HelpKeyword)
                                        mHelpProvider.SetHelpNavigator(mObject, mControl.HelpNavigator)
                                        mHelpProvider.SetHelpString(mObject, mControl.HelpString)
                                        mHelpProvider.SetShowHelp(mObject, mControl.ShowHelp)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    SetControls(vControl, mControl.Controls)
                Next
            End If
        Catch ex As Exception
            AddError(ex.Message, "Language.SetControls")
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions thrown by OnError handlers are swallowed so reporting never breaks the caller's
    ''' flow.
    ''' </summary>
    Private Sub AddError(ByVal vError As String, ByVal vSourceName As String)
        Try
            RaiseEvent OnError(vError, vSourceName)
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class

<Serializable()> _
<DisplayName("Message")> _
<Description("Message Class of Language object.")> _
<XmlRoot("message")> _
Public Class Message
    Implements ICloneable

    ''' <summary>
    ''' Defaults are empty strings, so a message read without an id matches only lookups whose
    ''' trimmed value is empty.
    ''' </summary>
    Private _ID As String = ""
    Private _Text As String = ""
    Private _TextCDATA As XmlCDataSection = Nothing

    <[ReadOnly](True)> _
    <Category("Message")> _
    <Description("Unique Message ID.")> _
    <XmlAttribute("id")> _
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML; the text is written and read through TextCDATA instead, so markup
    ''' characters survive unescaped.
    ''' </summary>
    <Category("Message")> _
    <XmlIgnore()> _
    <Description("Message Text [ Click (...) button to edit message text ].")> _
    <[ReadOnly](False)> _
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property

    <XmlElement("text")> _
    <Browsable(False)> _
    Public Property TextCDATA() As XmlCDataSection
        Get
            ' A fresh CDATA node is built from _Text on every read, so the stored node never goes
            ' stale after Text changes.
            Dim mDoc As New XmlDocument
            _TextCDATA = mDoc.CreateCDataSection(_Text)
            Return _TextCDATA
        End Get
        Set(ByVal Value As XmlCDataSection)
            ' Reading Value from the incoming node keeps Text in step with what was deserialized.
            _TextCDATA = Value
            _Text = _TextCDATA.Value
        End Set
    End Property

#Region "IClonable Implementation"
    ''' <summary>
    ''' Copies only ID and Text; the CDATA node is rebuilt from Text the next time TextCDATA is
    ''' read.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim mMessage As New Message
        With mMessage
            .ID = _ID
            .Text = _Text
        End With

        Return mMessage
    End Function

#End Region
End Class
