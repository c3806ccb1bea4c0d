''' <summary>
''' Forms whose controls are Friend WithEvents fields, as the designer writes them.
''' </summary>
Public Class TestForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The designer location and size differ from the TESTFORM entry's, so the layout that
    ''' SetLanguage applies can be seen.
    ''' </summary>
    Friend WithEvents btnOk As New Button With {.Name = "btnOk", .Text = "OK", .Location = New Point(1, 1), .Size = New Size(75, 23)}
    Friend WithEvents gbMain As New GroupBox With {.Name = "gbMain", .Text = "Main"}
    ''' <summary>
    ''' The 50x15 size must survive translation because its entry sets autosize.
    ''' </summary>
    Friend WithEvents lblName As New Label With {.Name = "lblName", .Text = "Name", .Size = New Size(50, 15)}
    ''' <summary>
    ''' Its entry has an empty text and no Location or Size, so "Designed", (5,60) and 80x20 must
    ''' stay.
    ''' </summary>
    Friend WithEvents txtInput As New TextBox With {.Name = "txtInput", .Text = "Designed", .Location = New Point(5, 60), .Size = New Size(80, 20)}
    Friend WithEvents rtbInfo As New RichTextBox With {.Name = "rtbInfo"}
    Friend WithEvents cboChoice As New ComboBox With {.Name = "cboChoice"}
    ''' <summary>
    ''' One item against the entry's two lines, so the items stay as designed.
    ''' </summary>
    Friend WithEvents cboSmall As New ComboBox With {.Name = "cboSmall"}
    Friend WithEvents ToolTip1 As New ToolTip
    Friend WithEvents HelpProvider1 As New HelpProvider

    ''' <summary>
    ''' vName lets a test use a form with no entry ("OtherForm") or one that matches the frmOptions
    ''' entry.
    ''' </summary>
    Public Sub New(Optional ByVal vName As String = "TestForm")
        Name = vName
        Text = "Designed"
        gbMain.Controls.Add(lblName)
        Controls.AddRange({btnOk, gbMain, txtInput, rtbInfo, cboChoice, cboSmall})
        cboChoice.Items.AddRange({"1", "2", "3"})
        cboChoice.SelectedIndex = 1
        cboSmall.Items.Add("only")
    End Sub
End Class

Public Class TestPanel
    Inherits UserControl

    Friend WithEvents lblTitle As New Label With {.Name = "lblTitle", .Text = "Title"}

    Public Sub New()
        ' Named to match the ucPanel entries under HostForm and frmOptions.
        Name = "ucPanel"
        Controls.Add(lblTitle)
    End Sub
End Class
