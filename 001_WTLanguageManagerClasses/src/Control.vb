' Describes one translatable UI element of a language file: its name, type, caption, rich text,
' tooltip, layout and help settings, plus a tree of child elements. XmlSerializer attributes map
' it to and from XML, and the Category, Description, Browsable and DisplayName attributes shape
' how it appears in a property grid. Most properties are plain wrappers over private fields. Rich
' text is held in _Rtf but is written and read through TextCDATA, so it lands in a CDATA element
' instead of an attribute. GetControlSystemType turns the Type value into a Windows Forms type,
' and Clone copies the element together with its whole child tree.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.Serialization
''' <summary>
''' Control Class of Language object.
''' </summary>
<Serializable()>
<XmlRoot("control")>
<System.ComponentModel.Description("Control Class of Language object.")>
Public Class Control
    Implements ICloneable
    ''' <summary>
    ''' Parameterless constructor used by XmlSerializer when reading XML. It leaves every field at
    ''' its default, so Controls is Nothing and Type is CT_Form (0) until something sets them.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets only the name and text. Every other field keeps its default, and that includes
    ''' Controls, which stays Nothing.
    ''' </summary>
    Public Sub New(vName As String, vText As String)
        _Name = vName
        _Text = vText
    End Sub
    ''' <summary>
    ''' &lt;control type="id"&gt;
    ''' </summary>
    Enum CONTROL_TYPES
        ''' <summary>
        ''' The numbers are fixed explicitly. XmlSerializer, however, writes the type attribute
        ''' using the member names (for example CT_Button), so renaming a member changes the file
        ''' format. The Description text is only a display label.
        ''' </summary>
        <System.ComponentModel.Description("Form")> CT_Form = 0
        <System.ComponentModel.Description("Control")> CT_Control = 1
        <System.ComponentModel.Description("Textbox")> CT_Textbox = 2
        <System.ComponentModel.Description("Label")> CT_Label = 3
        <System.ComponentModel.Description("Link Label")> CT_LinkLabel = 4
        <System.ComponentModel.Description("Button")> CT_Button = 5
        <System.ComponentModel.Description("CheckBox")> CT_CheckBox = 6
        <System.ComponentModel.Description("RadioButton")> CT_RadioButton = 7
        <System.ComponentModel.Description("DataGridView")> CT_DataGridView = 8
        <System.ComponentModel.Description("DataGridViewColumn")> CT_DataGridViewColumn = 9
        <System.ComponentModel.Description("GroupBox")> CT_GroupBox = 10
        ''' <summary>
        ''' Shown as DropDown although the member is named CT_ComboBox; GetControlSystemType maps it
        ''' to ComboBox.
        ''' </summary>
        <System.ComponentModel.Description("DropDown")> CT_ComboBox = 11
        <System.ComponentModel.Description("DropDownItem")> CT_ComboBoxItem = 12
        <System.ComponentModel.Description("ToolStripButton")> CT_ToolStripButton = 13
        <System.ComponentModel.Description("ToolStripSeparator")> CT_ToolStripSeparator = 14
        <System.ComponentModel.Description("MenuItem")> CT_MenuItem = 15
        <System.ComponentModel.Description("ToolStrip")> CT_ToolStrip = 16
        <System.ComponentModel.Description("ToolStripItem")> CT_ToolStripItem = 17
        <System.ComponentModel.Description("MainMenu")> CT_MainMenu = 18
        <System.ComponentModel.Description("ContextMenu")> CT_ContextMenu = 19
        <System.ComponentModel.Description("StatusStrip")> CT_StatusStrip = 20
        <System.ComponentModel.Description("ToolStripStatusLabel")> CT_ToolStripStatusLabel = 21
        <System.ComponentModel.Description("Panel")> CT_Panel = 22
        <System.ComponentModel.Description("PictureBox")> CT_PictureBox = 23
        <System.ComponentModel.Description("DataGridViewTextBoxColumn")> CT_DataGridViewTextBoxColumn = 24
        <System.ComponentModel.Description("RichTextBox")> CT_RichTextBox = 25
        <System.ComponentModel.Description("TreeView")> CT_TreeView = 26
        <System.ComponentModel.Description("TreeListView")> CT_TreeListView = 27
        <System.ComponentModel.Description("TreeListColumn")> CT_TreeListColumn = 28
        <System.ComponentModel.Description("SplitContainer")> CT_SplitContainer = 29
        <System.ComponentModel.Description("SplitterPanel")> CT_SplitterPanel = 30
    End Enum
    Private _id As Guid
    Private _Name As String
    Private _Text As String
    Private _Rtf As String
    ''' <summary>
    ''' Only a holding place for the last section TextCDATA produced or received. _Rtf stays the
    ''' real content, and each read of TextCDATA rebuilds this field from it.
    ''' </summary>
    Private _TextCDATA As XmlCDataSection
    Private _Type As CONTROL_TYPES
    Private _ToolTip As String
    Private _AutoSize As Boolean
    ''' <summary>
    ''' Location and Size carry no XML attribute, so XmlSerializer writes them as child elements
    ''' under their property names.
    ''' </summary>
    Private _Location As Point
    Private _Size As Size
    Private _UseHelpProvider As Boolean
    Private _ShowHelp As Boolean
    Private _HelpKeyword As String
    Private _HelpNavigator As HelpNavigator
    Private _HelpString As String
    ''' <summary>
    ''' Unique ID ( Internal Use Only ).
    ''' </summary>
    <Category("Form")>
    <Browsable(False)>
    <Description("Unique ID ( Internal Use Only ).")>
    <XmlIgnore()> _
    Public ReadOnly Property ID As Guid
        Get
            Return _id
        End Get
    End Property
    ''' <summary>
    ''' &lt;control name="">
    ''' </summary>
    <Category("Control")> _
    <Description("Enter name of the control as in the application.")> _
    <XmlAttribute("name")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    ''' <summary>
    ''' &lt;control text="">
    ''' </summary>
    <Category("Control")> _
    <Description("Caption or text of the the control. Leave empty to use existing one in the applicaiton")> _
    <XmlAttribute("text")> _
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
        End Set
    End Property
    ''' <summary>
    ''' Rich text of the the RichText control. Leave empty to use existing one in the applicaiton
    ''' </summary>
    <Description("Rich text of the the RichText control. Leave empty to use existing one in the applicaiton")>
    <Category("Control")> _
    <Xml.Serialization.XmlIgnore()> _
    <DisplayName("RichText")> _
    Public Property Rtf() As String
        Get
            Return _Rtf
        End Get
        Set(ByVal value As String)
            _Rtf = value
        End Set
    End Property
    ''' <summary>
    ''' &lt;control type="CONTROL_TYPES">
    ''' </summary>
    <Category("Control")> _
    <Description("Select type of the control as in the application.")> _
    <XmlAttribute("type")> _
    Public Property Type() As CONTROL_TYPES
        Get
            Return _Type
        End Get
        Set(ByVal value As CONTROL_TYPES)
            _Type = value
        End Set
    End Property
    ''' <summary>
    ''' &lt;control tooltip="">
    ''' </summary>
    <Category("Control")> _
    <Description("Enter tooltip of the control.")> _
    <XmlAttribute("tooltip")> _
    Public Property ToolTip() As String
        Get
            Return _ToolTip
        End Get
        Set(ByVal value As String)
            _ToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' &lt;control autosize="">
    ''' </summary>
    <Category("Control")> _
    <Description("Set autosize to [True] of the control to overwrite the default size and location of the control in the application.")> _
    <XmlAttribute("autosize")> _
    Public Property AutoSize() As Boolean
        Get
            Return _AutoSize
        End Get
        Set(ByVal value As Boolean)
            _AutoSize = value
        End Set
    End Property
    ''' <summary>
    ''' Set custom location of the control to overwrite the default location in the application.
    ''' </summary>
    <Category("Control")> _
    <Description("Set custom location of the control to overwrite the default location in the application.")> _
    Public Property Location() As Point
        Get
            Return _Location
        End Get
        Set(ByVal value As Point)
            _Location = value
        End Set
    End Property
    ''' <summary>
    ''' Set custom size of the control to overwrite the default size in the application.
    ''' </summary>
    <Category("Control")> _
    <Description("Set custom size of the control to overwrite the default size in the application.")> _
    Public Property Size() As Size
        Get
            Return _Size
        End Get
        Set(ByVal value As Size)
            _Size = value
        End Set
    End Property
    ''' <summary>
    ''' Get/Set the Value associated with the UseHelpProvider property.
    ''' </summary>
    <Category("Help")> _
    <Description("Determines If Help Provider is used for this control.")> _
    <XmlAttribute("usehelpprovider")> _
    Public Property UseHelpProvider() As Boolean
        Get
            Return _UseHelpProvider
        End Get
        Set(ByVal value As Boolean)
            _UseHelpProvider = value
        End Set
    End Property
    ''' <summary>
    ''' Get/Set the Value associated with the ShowHelp property.
    ''' </summary>
    <Category("Help")> _
    <Description("Determines If Help should be displayed for this control.")> _
    <XmlAttribute("showhelp")> _
    Public Property ShowHelp() As Boolean
        Get
            Return _ShowHelp
        End Get
        Set(ByVal value As Boolean)
            _ShowHelp = value
        End Set
    End Property
    ''' <summary>
    ''' Get/Set the Value associated with the HelpKeyword property.
    ''' </summary>
    <Category("Help")> _
    <Description("Determines the Help Keyword associated with this control.")> _
    <XmlAttribute("helpkeyword")> _
    Public Property HelpKeyword() As String
        Get
            Return _HelpKeyword
        End Get
        Set(ByVal value As String)
            _HelpKeyword = value
        End Set
    End Property
    ''' <summary>
    ''' Get/Set the Value associated with the HelpNavigator property.
    ''' </summary>
    <Category("Help")> _
    <Description("Determines the Kind of Help associated with this control.")> _
    <XmlAttribute("helpnavigator")> _
    Public Property HelpNavigator() As HelpNavigator
        Get
            Return _HelpNavigator
        End Get
        Set(ByVal value As HelpNavigator)
            _HelpNavigator = value
        End Set
    End Property
    ''' <summary>
    ''' Get/Set the Value associated with the HelpString property.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    <Category("Help")> _
    <Description("Determines the Help String associated with this control.")> _
    <XmlElement("helpstring")> _
    Public Property HelpString() As String
        Get
            Return _HelpString
        End Get
        Set(ByVal value As String)
            _HelpString = value
        End Set
    End Property
    ''' <summary>
    ''' Serialization bridge for Rtf. Because Rtf is XmlIgnore, this property carries the rich text
    ''' in XML, inside an &lt;rtftext&gt; CDATA section, so the RTF markup is stored as-is rather
    ''' than as escaped attribute text.
    ''' </summary>
    <Browsable(False)> _
    <XmlElement("rtftext")> _
    Public Property TextCDATA() As System.Xml.XmlCDataSection
        Get
            ' Each read uses a throwaway XmlDocument as the node factory and builds a fresh
            ' section from the current _Rtf. The value returned therefore always matches Rtf at
            ' the moment of the read.
            Dim Doc As New XmlDocument
            _TextCDATA = Doc.CreateCDataSection(_Rtf)
            Return _TextCDATA
        End Get
        Set(ByVal value As System.Xml.XmlCDataSection)
            _TextCDATA = value
            ' Copies the section text back into _Rtf, which is how deserialization fills Rtf.
            ' Assigning Nothing throws here, because .Value is read on the argument.
            _Rtf = _TextCDATA.Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the Windows Forms type that matches Type. Callers must not assume the result derives
    ''' from Control: DataGridViewColumn, ToolStripItem, MainMenu, ContextMenu and ListViewItem are
    ''' among the possible results.
    ''' </summary>
    Public Function GetControlSystemType() As System.Type
        Dim ct As System.Type = Nothing
        ' Example: Type = CT_Button (5) matches the first case and returns GetType(Button).
        Select Case _Type
            Case CONTROL_TYPES.CT_Button
                ct = GetType(System.Windows.Forms.Button)
            Case CONTROL_TYPES.CT_CheckBox
                ct = GetType(System.Windows.Forms.CheckBox)
            Case CONTROL_TYPES.CT_ComboBox
                ct = GetType(System.Windows.Forms.ComboBox)
            Case CONTROL_TYPES.CT_ComboBoxItem
                ct = GetType(System.Windows.Forms.ListViewItem)
            Case CONTROL_TYPES.CT_Control
                ct = GetType(System.Windows.Forms.Control)
            Case CONTROL_TYPES.CT_DataGridView
                ct = GetType(System.Windows.Forms.DataGridView)
            Case CONTROL_TYPES.CT_DataGridViewColumn
                ct = GetType(System.Windows.Forms.DataGridViewColumn)
            Case CONTROL_TYPES.CT_Form
                ct = GetType(System.Windows.Forms.Form)
            Case CONTROL_TYPES.CT_GroupBox
                ct = GetType(System.Windows.Forms.GroupBox)
            Case CONTROL_TYPES.CT_Label
                ct = GetType(System.Windows.Forms.Label)
            Case CONTROL_TYPES.CT_LinkLabel
                ct = GetType(System.Windows.Forms.LinkLabel)
            Case CONTROL_TYPES.CT_RadioButton
                ct = GetType(System.Windows.Forms.RadioButton)
            Case CONTROL_TYPES.CT_Textbox
                ct = GetType(System.Windows.Forms.TextBox)
            Case CONTROL_TYPES.CT_ToolStripButton
                ct = GetType(System.Windows.Forms.ToolStripButton)
            Case CONTROL_TYPES.CT_ToolStripSeparator
                ct = GetType(System.Windows.Forms.ToolStripSeparator)
            Case CONTROL_TYPES.CT_MenuItem
                ct = GetType(System.Windows.Forms.MenuStrip)
            Case CONTROL_TYPES.CT_ToolStrip
                ct = GetType(System.Windows.Forms.ToolStrip)
            Case CONTROL_TYPES.CT_ToolStripItem
                ct = GetType(System.Windows.Forms.ToolStripItem)
            Case CONTROL_TYPES.CT_MainMenu
                ct = GetType(System.Windows.Forms.MainMenu)
            Case CONTROL_TYPES.CT_ContextMenu
                ct = GetType(System.Windows.Forms.ContextMenu)
            Case CONTROL_TYPES.CT_StatusStrip
                ct = GetType(System.Windows.Forms.StatusStrip)
            Case CONTROL_TYPES.CT_ToolStripStatusLabel
                ct = GetType(System.Windows.Forms.ToolStripStatusLabel)
            Case CONTROL_TYPES.CT_Panel
                ct = GetType(System.Windows.Forms.Panel)
            Case CONTROL_TYPES.CT_PictureBox
                ct = GetType(System.Windows.Forms.PictureBox)
            Case CONTROL_TYPES.CT_DataGridViewTextBoxColumn
                ct = GetType(System.Windows.Forms.DataGridViewTextBoxColumn)
            Case CONTROL_TYPES.CT_RichTextBox
                ct = GetType(System.Windows.Forms.RichTextBox)
            Case CONTROL_TYPES.CT_TreeView
                ct = GetType(System.Windows.Forms.TreeView)
            Case CONTROL_TYPES.CT_TreeListView
                ' The two tree-list entries have no matching Windows Forms type, so both fall back
                ' to the base Control type.
                ct = GetType(System.Windows.Forms.Control)
            Case CONTROL_TYPES.CT_TreeListColumn
                ct = GetType(System.Windows.Forms.Control)
            Case CONTROL_TYPES.CT_SplitContainer
                ct = GetType(System.Windows.Forms.SplitContainer)
            Case CONTROL_TYPES.CT_SplitterPanel
                ct = GetType(System.Windows.Forms.SplitterPanel)
            ' Reached only for a number outside the enum, such as a cast 31, because each of the
            ' 31 named members has its own case.
            Case Else
                ct = Nothing
        End Select
        Return ct
    End Function
    ''' <summary>
    ''' Add child controls.
    ''' </summary>
    <Browsable(False)>
    <Description("Add child controls.")> _
    Public Property Controls() As List(Of Control)
        Get
            ' Controls carries no XML attribute, so XmlSerializer writes it as a nested Controls
            ' element. It stays Nothing unless set, so a caller must assign a list before adding
            ' children.
            Return _Controls
        End Get
        Set(ByVal value As List(Of Control))
            _Controls = value
        End Set
    End Property
    Private _Controls As List(Of Control)
    ''' <summary>
    ''' Deep copy. All data fields are copied; _TextCDATA is skipped because TextCDATA rebuilds it
    ''' from _Rtf. A Nothing child list stays Nothing, while an empty one becomes a new empty list.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim lnew As New Control
        With lnew
            ._Name = Me._Name
            ._Text = Me._Text
            ._Type = Me._Type
            ._Rtf = Me._Rtf
            ._ToolTip = Me._ToolTip
            ._AutoSize = Me._AutoSize
            ._Size = Me._Size
            ._Location = Me._Location
            ._UseHelpProvider = Me._UseHelpProvider
            ._ShowHelp = Me._ShowHelp
            ._HelpKeyword = Me._HelpKeyword
            ._HelpNavigator = Me._HelpNavigator
            ._HelpString = Me._HelpString
            Dim lctr As Control
            If Me._Controls IsNot Nothing Then
                ._Controls = New List(Of Control)
                ' Each child is cloned recursively, so the copy shares no child objects with the
                ' original, and the recursion goes as deep as the child tree.
                For Each lctr In Me._Controls
                    ' Clone returns Object, so this Add relies on an implicit narrowing conversion
                    ' to Control.
                    ._Controls.Add(lctr.Clone)
                Next
            End If
        End With
        Return lnew
    End Function
End Class
