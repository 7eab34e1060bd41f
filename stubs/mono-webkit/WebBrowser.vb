' Stands in for the browser engine (a renderer) that Mono's WinForms WebBrowser loads when
' MONO_BROWSER_ENGINE=webkit: Mono.WebBrowser's Manager loads the assembly "mono-webkit" and creates
' Mono.WebKit.WebBrowser as its IWebBrowser. A headless engine: it fetches pages over HTTP keeping
' their cookies, parses them with HtmlAgilityPack (Dom.vb) and raises the load events WinForms turns
' into Navigating and DocumentCompleted. No drawing, no script.

''' <summary>
''' What the Manager creates: an Engine behind a proxy (Forwarder.vb).
''' </summary>
<Forwarded>
Public Class WebBrowser
    Inherits ContextBoundObject
End Class

''' <summary>
''' The members of IWebBrowser and INavigation that WinForms calls for the program.
''' </summary>
Friend Class Engine
    Public LoadStarted As LoadStartedEventHandler
    Public LoadCommited As LoadCommitedEventHandler
    Public LoadFinished As LoadFinishedEventHandler
    Private ReadOnly moCookies As New CookieContainer
    Private ReadOnly moTop As Page

    Public Sub New()
        moTop = New Page(Me)
    End Sub

    ''' <summary>
    ''' WinForms' WebBrowser takes the engine into use only when this returns True.
    ''' </summary>
    Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
        Return True
    End Function

    Public ReadOnly Property Document As Object
        Get
            Return Expose(moTop)
        End Get
    End Property

    Public ReadOnly Property Window As Object
        Get
            Return Expose(moTop)
        End Get
    End Property

    Public ReadOnly Property Navigation As Object
        Get
            Return Expose(Me)
        End Get
    End Property

    Public Sub Go(url As String)
        Navigate(moTop, url, Nothing)
    End Sub

    ''' <summary>
    ''' WebBrowser.Refresh drops its document until the next load ends, so this loads the top page
    ''' again.
    ''' </summary>
    Public Sub Reload(opt As ReloadOption)
        If moTop.Address IsNot Nothing Then Navigate(moTop, moTop.Address, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the address (posting sPost when it is given) into the top page or into a frame. Every
    ''' load raises its start and its end, as a frame's load does in Internet Explorer.
    ''' </summary>
    Friend Sub Navigate(oPage As Page, sUrl As String, sPost As String)
        ' An empty address (the designer sets one) means about:blank, as in Internet Explorer.
        If sUrl = "" Then sUrl = "about:blank"
        LoadStarted?.Invoke(Me, New LoadStartedEventArgs(sUrl, ""))
        oPage.Load(sUrl, sPost)
        LoadCommited?.Invoke(Me, New LoadCommitedEventArgs(oPage.Address))
        LoadFinished?.Invoke(Me, New LoadFinishedEventArgs(oPage.Address))
    End Sub

    ''' <summary>
    ''' Returns the page at sUrl and sets sUrl to the address it came from after redirects. The
    ''' cookies the server sets go with every later request.
    ''' </summary>
    Friend Function Fetch(ByRef sUrl As String, sPost As String) As String
        If sUrl = "about:blank" Then Return ""
        Dim oResponse As WebResponse
        Try
            Dim oRequest As HttpWebRequest = CType(WebRequest.Create(sUrl), HttpWebRequest)
            oRequest.CookieContainer = moCookies
            If sPost IsNot Nothing Then
                oRequest.Method = "POST"
                oRequest.ContentType = "application/x-www-form-urlencoded"
                Using oWriter As New IO.StreamWriter(oRequest.GetRequestStream())
                    oWriter.Write(sPost)
                End Using
            End If
            oResponse = oRequest.GetResponse()
        Catch ex As WebException
            ' An error status still shows the page that came with it; an address that does not
            ' answer shows an empty page.
            If ex.Response Is Nothing Then Return ""
            oResponse = ex.Response
        End Try
        Using oResponse
            sUrl = oResponse.ResponseUri.ToString()
            Using oReader As New IO.StreamReader(oResponse.GetResponseStream())
                Return oReader.ReadToEnd()
            End Using
        End Using
    End Function
End Class
