' Stands in for the DOM of the browser engine (WebBrowser.vb): pages parsed with HtmlAgilityPack and
' the members of IDocument, IWindow, IElement and INode that WinForms' HtmlDocument, HtmlWindow and
' HtmlElement call for the program (ids, names, tags, attributes, children, text, frames), reached
' through Forwarder.vb. Text between tags is not a node here: children are elements.

''' <summary>
''' A loaded page, the top one or a frame's: both its document and its window.
''' </summary>
Friend Class Page
    Friend ReadOnly Engine As Engine
    Friend Address As String
    Friend Invoked As Element
    Private moDocument As New HtmlDocument
    Private ReadOnly moFrames As New List(Of Object)

    Shared Sub New()
        ' HtmlAgilityPack otherwise closes a form at once and leaves its inputs outside it.
        HtmlNode.ElementsFlags.Remove("form")
    End Sub

    Public Sub New(oEngine As Engine)
        Engine = oEngine
    End Sub

    ''' <summary>
    ''' Fetches and parses the page, then loads each frame and iframe from its src.
    ''' </summary>
    Friend Sub Load(sUrl As String, sPost As String)
        moDocument = New HtmlDocument
        moDocument.LoadHtml(Engine.Fetch(sUrl, sPost))
        Address = sUrl
        moFrames.Clear()
        For Each oFrame As HtmlNode In moDocument.DocumentNode.Descendants.Where(Function(n) n.Name = "frame" OrElse n.Name = "iframe")
            Dim oPage As New Page(Engine)
            oPage.Load(Resolve(oFrame.GetAttributeValue("src", "")), Nothing)
            moFrames.Add(Expose(oPage))
        Next
    End Sub

    Friend Function Resolve(sAddress As String) As String
        Return New Uri(New Uri(Address), sAddress).ToString()
    End Function

    Friend Function ElementsOf(oNodes As IEnumerable(Of HtmlNode)) As Object
        Return Expose(oNodes.Where(Function(n) n.NodeType = HtmlNodeType.Element).Select(Function(n) Expose(New Element(n, Me))).ToList())
    End Function

    Public ReadOnly Property Url As String
        Get
            Return Address
        End Get
    End Property

    Public Function GetElementById(id As String) As Object
        Dim oNode As HtmlNode = moDocument.GetElementbyId(id)
        Return If(oNode Is Nothing, Nothing, Expose(New Element(oNode, Me)))
    End Function

    Public Function GetElementsByTagName(id As String) As Object
        Return ElementsOf(moDocument.DocumentNode.Descendants(id.ToLower))
    End Function

    ''' <summary>
    ''' HtmlDocument.All reads the All of this element.
    ''' </summary>
    Public ReadOnly Property DocumentElement As Object
        Get
            Return Expose(New Element(If(moDocument.DocumentNode.Element("html"), moDocument.DocumentNode), Me))
        End Get
    End Property

    ''' <summary>
    ''' HtmlElement.InvokeMember("click") arrives here as "eval ('click()');" (see Element.Owner).
    ''' </summary>
    Public Function InvokeScript(script As String) As String
        If Invoked IsNot Nothing AndAlso script.Contains("click()") Then Invoked.Click()
        Return ""
    End Function

    Public ReadOnly Property Window As Object
        Get
            Return Expose(Me)
        End Get
    End Property

    Public ReadOnly Property Document As Object
        Get
            Return Expose(Me)
        End Get
    End Property

    Public ReadOnly Property Frames As Object
        Get
            Return Expose(moFrames)
        End Get
    End Property
End Class

Friend Class Element
    Private ReadOnly moNode As HtmlNode
    Private ReadOnly moPage As Page

    Public Sub New(oNode As HtmlNode, oPage As Page)
        moNode = oNode
        moPage = oPage
    End Sub

    ''' <summary>
    ''' HtmlElement.InvokeMember asks the element for its document and then runs "eval ('name()');"
    ''' there, so the page keeps the element that asked last.
    ''' </summary>
    Public ReadOnly Property Owner As Object
        Get
            moPage.Invoked = Me
            Return Expose(moPage)
        End Get
    End Property

    ''' <summary>
    ''' A link is followed; a submit button or input submits its form with the named inputs and the
    ''' value attributes as they are set now. The page that holds them loads the answer.
    ''' </summary>
    Friend Sub Click()
        Dim sType As String = GetAttribute("type").ToLower
        If moNode.Name = "a" Then
            moPage.Engine.Navigate(moPage, moPage.Resolve(GetAttribute("href")), Nothing)
        ElseIf (moNode.Name = "button" AndAlso sType <> "button" AndAlso sType <> "reset") OrElse (moNode.Name = "input" AndAlso (sType = "submit" OrElse sType = "image")) Then
            Dim oForm As HtmlNode = moNode.Ancestors("form").FirstOrDefault
            If oForm Is Nothing Then Return
            Dim myFields As New List(Of String)
            For Each oField As HtmlNode In oForm.Descendants.Where(Function(n) n.Name = "input" OrElse n Is moNode)
                Dim sName As String = oField.GetAttributeValue("name", "")
                Dim bButton As Boolean = {"submit", "image", "button", "reset"}.Contains(oField.GetAttributeValue("type", "").ToLower)
                If sName <> "" AndAlso (oField Is moNode OrElse Not bButton) Then
                    myFields.Add(Uri.EscapeDataString(sName) & "=" & Uri.EscapeDataString(oField.GetAttributeValue("value", "")))
                End If
            Next
            Dim sAction As String = moPage.Resolve(oForm.GetAttributeValue("action", ""))
            If oForm.GetAttributeValue("method", "get").ToLower = "post" Then
                moPage.Engine.Navigate(moPage, sAction, String.Join("&", myFields))
            Else
                moPage.Engine.Navigate(moPage, sAction.Split("?"c)(0) & "?" & String.Join("&", myFields), Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A missing attribute reads as "", as in Internet Explorer, so HtmlElement.Name and Id are never
    ''' Nothing.
    ''' </summary>
    Public Function GetAttribute(name As String) As String
        Return moNode.GetAttributeValue(name.ToLower, "")
    End Function

    Public Sub SetAttribute(name As String, value As String)
        moNode.SetAttributeValue(name.ToLower, value)
    End Sub

    Public Function GetElementsByTagName(id As String) As Object
        Return moPage.ElementsOf(moNode.Descendants(id.ToLower))
    End Function

    Public ReadOnly Property All As Object
        Get
            Return moPage.ElementsOf(moNode.Descendants)
        End Get
    End Property

    Public ReadOnly Property Children As Object
        Get
            Return moPage.ElementsOf(moNode.ChildNodes)
        End Get
    End Property

    Public ReadOnly Property FirstChild As Object
        Get
            Dim oNode As HtmlNode = moNode.ChildNodes.FirstOrDefault(Function(n) n.NodeType = HtmlNodeType.Element)
            Return If(oNode Is Nothing, Nothing, Expose(New Element(oNode, moPage)))
        End Get
    End Property

    Public ReadOnly Property InnerText As String
        Get
            Return HtmlEntity.DeEntitize(moNode.InnerText).Trim
        End Get
    End Property

    Public ReadOnly Property OuterText As String
        Get
            Return InnerText
        End Get
    End Property
End Class
