' Stand-in for the outside ExtendedWebBrowser control, which no package registry serves, and for
' the browser engine behind it, which Mono lacks. It keeps the HTML written to its Document and
' renders nothing; RaiseNewWindow raises NewWindowExtended as the engine does when a page link
' asks for a new window.
Imports System.ComponentModel

Public Class ExtendedWebBrowser
    Inherits System.Windows.Forms.WebBrowser

    Public Event NewWindowExtended(ByVal sender As Object, ByVal e As WebBrowserNewWindowExtendedEventArgs)

    Private ReadOnly _Document As New HtmlText

    Public Shadows ReadOnly Property Document() As HtmlText
        Get
            Return _Document
        End Get
    End Property

    Public Shadows Property DocumentText() As String
        Get
            Return _Document.Html
        End Get
        Set(ByVal value As String)
            _Document.Html = value
        End Set
    End Property

    ''' <summary>
    ''' Returns whether a handler cancelled the new window.
    ''' </summary>
    Public Function RaiseNewWindow(ByVal vUrl As Uri) As Boolean
        Dim e As New WebBrowserNewWindowExtendedEventArgs(vUrl)
        RaiseEvent NewWindowExtended(Me, e)
        Return e.Cancel
    End Function
End Class

Public Class HtmlText
    Public Property Html As String = ""

    Public Sub Write(ByVal vText As String)
        Html &= vText
    End Sub
End Class

Public Class WebBrowserNewWindowExtendedEventArgs
    Inherits CancelEventArgs

    Public ReadOnly Property Url As Uri

    Public Sub New(ByVal vUrl As Uri)
        Url = vUrl
    End Sub
End Class
