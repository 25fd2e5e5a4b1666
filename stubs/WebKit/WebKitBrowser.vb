' Stand-in for the WebKitBrowser control, which can't be had here: no HTML engine.
' It keeps DocumentText and Url, raises Navigating then Navigated after each load
' (DocumentText, OpenDocument, Navigate) as a browser does: Navigated comes later, from
' the message loop, once the control has a window. It paints the page's text.
Imports System.Text.RegularExpressions

Public Class WebKitBrowserNavigatingEventArgs
    Inherits EventArgs

    Public ReadOnly Property Url As Uri

    Public Sub New(url As Uri)
        Me.Url = url
    End Sub
End Class

Public Class WebKitBrowserPreferences
    Public Property UseFontSmoothing As Boolean = True
End Class

Public Class WebKitBrowser
    Inherits Panel

    Private _documentText As String = ""

    Public Event Navigating(sender As Object, e As WebKitBrowserNavigatingEventArgs)
    Public Event Navigated(sender As Object, e As WebBrowserNavigatedEventArgs)

    Public Property Url As Uri
    Public Property PrivateBrowsing As Boolean
    Public ReadOnly Property Preferences As New WebKitBrowserPreferences

    Public Sub New()
        DoubleBuffered = True
    End Sub

    Public Property DocumentText As String
        Get
            Return _documentText
        End Get
        Set(value As String)
            Load(New Uri("about:blank"), If(value, ""))
        End Set
    End Property

    Public Sub OpenDocument(path As String)
        Load(New Uri(IO.Path.GetFullPath(path)), IO.File.ReadAllText(path))
    End Sub

    Public Sub Navigate(url As String)
        Load(New Uri(url), "")
    End Sub

    Private Sub Load(target As Uri, text As String)
        RaiseEvent Navigating(Me, New WebKitBrowserNavigatingEventArgs(target))
        Url = target
        _documentText = text
        Invalidate()
        If IsHandleCreated Then
            BeginInvoke(New Action(Sub() RaiseEvent Navigated(Me, New WebBrowserNavigatedEventArgs(target))))
        Else
            RaiseEvent Navigated(Me, New WebBrowserNavigatedEventArgs(target))
        End If
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim shown As String = Regex.Replace(Regex.Replace(_documentText, "<(style|script)[^>]*>.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase), "<[^>]+>", " ")
        shown = Net.WebUtility.HtmlDecode(Regex.Replace(shown, "[ \t\r\n]+", " ")).Trim()
        If shown = "" AndAlso Url IsNot Nothing AndAlso Url.Scheme.StartsWith("http") Then shown = Url.ToString()
        e.Graphics.DrawString(shown, Font, Brushes.Black, New RectangleF(8, 8, Width - 16, Height - 16))
    End Sub
End Class
