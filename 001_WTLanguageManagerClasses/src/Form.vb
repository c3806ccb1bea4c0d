' Describes one form of a language file: its name, title, help settings and the list of Control
' entries it holds, mapped to XML through XmlSerializer attributes. Both constructors set the same
' defaults, give a new random ID and create an empty control list. Callers can therefore add
' controls at once, unlike a fresh Control, whose child list starts as Nothing.
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Xml.Serialization
''' <summary>
''' Form Class of Language object.
''' </summary>
<Serializable()>
<Description("Form Class of Language object.")>
<XmlRoot("form")>
Public Class Form
    Private _id As Guid
    Private _Name As String
    Private _Text As String
    Private _UseHelpProvider As Boolean
    Private _ShowHelp As Boolean
    Private _HelpNamespace As String
    ''' <summary>
    ''' Parameterless constructor used by XmlSerializer. Name defaults to "Form" and the other
    ''' strings to empty.
    ''' </summary>
    Public Sub New()
        ' ID comes from Guid.NewGuid and is XmlIgnore, so a form read back from XML gets a new ID
        ' rather than the one it had when saved.
        _id = Guid.NewGuid
        _Name = "Form"
        _Text = ""
        _UseHelpProvider = False
        _ShowHelp = False
        _HelpNamespace = ""
        _Controls = New List(Of Classes.Control)
    End Sub
    ''' <summary>
    ''' Applies the same defaults as New() and then overwrites Name and Text. A Nothing argument
    ''' therefore leaves that field Nothing rather than at its default.
    ''' </summary>
    Public Sub New(ByVal vName As String, ByVal vText As String)
        _id = Guid.NewGuid
        _Name = "Form"
        _Text = ""
        _UseHelpProvider = False
        _ShowHelp = False
        _HelpNamespace = ""
        _Controls = New List(Of Classes.Control)
        _Name = vName
        _Text = vText
    End Sub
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
    ''' &lt;form name="">
    ''' </summary>
    <Category("Form")>
    <Description("Name of the form as in the application.")> _
    <XmlAttribute(AttributeName:="name")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    ''' <summary>
    ''' &lt;form text="">
    ''' </summary>
    <Category("Form")>
    <Description("Title of the form. Leave empty to use existing one in the applicaiton.")> _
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
    ''' Get/Set the Value associated with the UseHelpProvider property.
    ''' </summary>
    <Category("Help")> _
    <Description("Determines If Help Provider is used for this form.")> _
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
    <Description("Determines If Help should be displayed for this form.")> _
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
    ''' Get/Set the Value associated with the HelpNamespace property.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    <Category("Help")> _
    <Description("The Help namespace(HTML page url or CHM file path). Form Must contains at least one HelpProvider with default name [HelpProvider1].")> _
    <XmlElement("helpnamespace")> _
    Public Property HelpNamespace() As String
        Get
            ' Written as a child element, not an attribute, so paths and URLs do not have to fit
            ' into attribute text.
            Return _HelpNamespace
        End Get
        Set(ByVal value As String)
            _HelpNamespace = value
        End Set
    End Property
    ''' <summary>
    ''' Set child controls list
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Controls() As List(Of WTLanguageManager.Classes.Control)
        Get
            ' Both constructors create this list, so it is empty rather than Nothing unless a
            ' caller assigns Nothing through the setter. With no XML attribute, it serializes as a
            ' nested Controls element.
            Return _Controls
        End Get
        Set(ByVal value As List(Of WTLanguageManager.Classes.Control))
            _Controls = value
        End Set
    End Property
    Private _Controls As List(Of Classes.Control)
End Class
