' Drives a WinForms WebBrowser and fetches pages over HTTP. Waits are busy loops that call
' Application.DoEvents, so the browser keeps loading and UI events keep running while the caller
' blocks; timeouts compare whole seconds from DateDiff against a start time. Element lookups
' either ask a document for an id, where a missing element surfaces as a caught exception, or walk
' Document.All and child trees comparing names, ids or text. LoadSiteContents bypasses the
' browser, downloads with WebClient and changes process-wide ServicePointManager settings on every
' call.
Imports System.Net
Imports System.Net.Security
Imports System.Text

Module modWeb
    Private msModuleName As String = "modWeb"

    ''' <summary>
    ''' Spins rather than sleeping and pumps messages, so other handlers, including browser events,
    ''' can run and re-enter code during the wait. Any failure is silently ignored.
    ''' </summary>
    Public Sub Wait(WaitInSeconds As Integer)
        Try
            Dim _watch As New Stopwatch()
            _watch.Start()
            Do While _watch.ElapsedMilliseconds < WaitInSeconds * 1000
                Application.DoEvents()
            Loop
            _watch.Stop()
        Catch ex As Exception

        End Try
    End Sub

    Public Function WaitForPageToComplete(ByRef MyBrowser As WebBrowser, sUrlToWaitFor As String, WholeString As Boolean, Optional iSecondsToWait As Integer = 10) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim dStart As DateTime = Now
            Application.DoEvents()
            ' The page address is read from MyBrowser.Tag, so the caller must keep Tag set to the
            ' current URL. With WholeString the match is exact; otherwise it is a case-insensitive
            ' substring, so "login" matches a Tag ending in "/Login.aspx". DateDiff counts whole
            ' seconds, so the default of 10 gives up after roughly 10 to 11 seconds.
            If WholeString Then
                Do While MyBrowser.Tag <> sUrlToWaitFor
                    Application.DoEvents()
                    If DateDiff(DateInterval.Second, dStart, Now) > iSecondsToWait Then Return False
                Loop
            Else
                ' A Tag of Nothing makes ToString throw, and the Catch then leaves the result
                ' False.
                Do Until MyBrowser.Tag.ToString.ToUpper.Contains(sUrlToWaitFor.ToUpper)
                    Application.DoEvents()

                    If DateDiff(DateInterval.Second, dStart, Now) > iSecondsToWait Then Return False
                Loop
            End If
            bRes = True
            ' After a match, two more seconds are pumped before True is returned, so every
            ' successful call takes at least two seconds.
            Wait(2)
            Application.DoEvents()
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Each pass sleeps one second before checking, so even a control already present takes a
    ''' second to report. bOverrideClicked lives for the whole call, so the override link is clicked
    ''' at most once per wait.
    ''' </summary>
    Public Function WaitToSeeControlOnPage(ByRef MyBrowser As WebBrowser, sNameOfControl As String, Optional iTimeoutInSeconds As Integer = 15, Optional CheckForOverrideLink As Boolean = False) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim dStart As DateTime = Now
            Application.DoEvents()
            Dim bOverrideClicked As Boolean = False
            Do While bRes = False
                Wait(1)
                ' The timeout is checked before the control, so a control that appears during the
                ' final second is not reported.
                If DateDiff(DateInterval.Second, dStart, Now) > iTimeoutInSeconds Then
                    bRes = False
                    Exit Do
                End If
                If MyControlExists(MyBrowser, sNameOfControl) Then
                    bRes = True
                    Exit Do
                End If
                If CheckForOverrideLink Then OverrideLink(MyBrowser, bOverrideClicked)
                Application.DoEvents()
            Loop
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WaitToSeeControlOnPage", ex.Message, Erl())
        End Try
        Return bRes
    End Function

    Public Sub OverrideLink(ByRef MyBrowser As WebBrowser, ByRef bRan As Boolean)
        Try
            If bRan = True Then Exit Sub
            ' The link is clicked only if it is present. bRan turns True only after the click and
            ' the following 10-second wait, so a click that throws leaves it False and a later
            ' pass tries again.
            If MyControlExists(MyBrowser, "overridelink") Then
                MyBrowser.Document.GetElementById("overridelink").InvokeMember("click")
                Wait(10)
                bRan = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function MyControlExists(ByRef MyWebBrowser As WebBrowser, sControlName As String) As Boolean
        Try

            ' GetElementById returns Nothing for an absent id, so reading .Id throws and the Catch
            ' turns that into False; a browser with no document also ends up False.
            Dim sTemp = MyWebBrowser.Document.GetElementById(sControlName).Id
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every element whose exact, case-sensitive text or name matches is clicked once, not only the
    ''' first; Document.All already holds the nested elements.
    ''' </summary>
    Public Function ClickMyLink(MyWebBrowser As WebBrowser, TextOnLink As String) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim ElementsOnPage As HtmlElementCollection = MyWebBrowser.Document.All
            For Each element As HtmlElement In ElementsOnPage
                If element.InnerText = TextOnLink Or element.Name = TextOnLink Then
                    element.InvokeMember("click")
                    bRes = True
                End If
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Clicks matching direct children and recurses into non-matching ones, but the recursive
    ''' results are dropped, so True means only that a direct child matched.
    ''' </summary>
    Private Function FinMySubItemToClick(ElementsOnPage As HtmlElement, TextOnLink As String) As Boolean
        Dim bRes As Boolean = False
        Try
            For Each element As HtmlElement In ElementsOnPage.Children
                If element.InnerText = TextOnLink Or element.Name = TextOnLink Then
                    element.InvokeMember("click")
                    bRes = True
                Else
                    FinMySubItemToClick(element, TextOnLink)
                End If

            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Document.All already lists every element, and non-matching elements are also searched
    ''' recursively, so a nested match can be assigned the same value more than once. Names compare
    ''' case-insensitively, and any exception returns False even if some values were already set.
    ''' </summary>
    Public Function SetTextOnItemByName(MyWebBrowser As WebBrowser, NameOfItem As String, sValueToSet As String) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim ElementsOnPage As HtmlElementCollection = MyWebBrowser.Document.All
            For Each element As HtmlElement In ElementsOnPage
                If element.Name.ToUpper = NameOfItem.ToUpper Then
                    element.SetAttribute("Value", sValueToSet)
                    bRes = True
                Else
                    FinMySubItemToSetText(element, NameOfItem, sValueToSet)
                End If
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Same walk as SetTextOnItemByName, but it matches the id attribute case-insensitively.
    ''' </summary>
    Public Function SetTextOnItemByID(MyWebBrowser As WebBrowser, IDOfItem As String, sValueToSet As String) As Boolean
        Dim bRes As Boolean = False
        Try
            Dim ElementsOnPage As HtmlElementCollection = MyWebBrowser.Document.All
            For Each element As HtmlElement In ElementsOnPage
                If element.Id.ToUpper = IDOfItem.ToUpper Then
                    element.SetAttribute("Value", sValueToSet)
                    bRes = True
                Else
                    FinMySubItemToSetTextByID(element, IDOfItem, sValueToSet)
                End If
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Recursive helper in which only matches among the direct children set bRes; deeper matches
    ''' are assigned but not reported.
    ''' </summary>
    Private Function FinMySubItemToSetText(ElementsOnPage As HtmlElement, NameOfItem As String, sValueToSet As String) As Boolean
        Dim bRes As Boolean = False
        Try
            For Each element As HtmlElement In ElementsOnPage.Children
                If element.Name.ToUpper = NameOfItem.ToUpper Then
                    element.SetAttribute("Value", sValueToSet)
                    bRes = True
                Else
                    FinMySubItemToSetText(element, NameOfItem, sValueToSet)
                End If

            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Id counterpart of FinMySubItemToSetText that likewise reports only direct-child matches.
    ''' </summary>
    Private Function FinMySubItemToSetTextByID(ElementsOnPage As HtmlElement, IDOfItem As String, sValueToSet As String) As Boolean
        Dim bRes As Boolean = False
        Try
            For Each element As HtmlElement In ElementsOnPage.Children
                If element.Id.ToUpper = IDOfItem.ToUpper Then
                    element.SetAttribute("Value", sValueToSet)
                    bRes = True
                Else
                    FinMySubItemToSetTextByID(element, IDOfItem, sValueToSet)
                End If

            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
            bRes = False
        End Try
        Return bRes
    End Function
    Public Function WaitToSeeControlOnPageWithFrames(ByRef MyDocument As HtmlDocument, sNameOrIDOfControl As String, Optional iTimeoutInSeconds As Integer = 30) As Boolean
        Dim bFoundConrol As Boolean = False
        Dim dStart As DateTime = Now
        Dim ElementsOnPage As HtmlElementCollection
        Try

            ' Polls once per second until the control is found or more than iTimeoutInSeconds
            ' whole seconds have passed; any exception is logged and the result is False.
            Do While True = True
                If DateDiff(DateInterval.Second, dStart, Now) > iTimeoutInSeconds Then
                    bFoundConrol = False
                    Exit Do
                End If

                ' The frame count is read again on each pass, so frames that appear later are
                ' searched. Only frame documents are searched, never the top-level document, so a
                ' page without frames always runs to the timeout. Each frame is tried by id, then
                ' by exact name over its elements, then case-insensitively through FinMySubItem,
                ' and Exit Do leaves all nested loops at the first hit.
                Dim iNoFrames As Integer = MyDocument.Window.Frames.Count

                If iNoFrames > 0 Then
                    For i = 0 To iNoFrames - 1
                        Dim MyFrame = MyDocument.Window.Frames.Item(i).Document
                        If MyControlByIDExists(MyFrame, sNameOrIDOfControl) Then
                            bFoundConrol = True
                            Exit Do
                        Else
                            ElementsOnPage = MyFrame.All()
                            For Each element As HtmlElement In ElementsOnPage
                                If element.Name = sNameOrIDOfControl Then
                                    bFoundConrol = True
                                    Exit Do
                                Else
                                    If FinMySubItem(element, sNameOrIDOfControl) Then
                                        bFoundConrol = True
                                        Exit Do
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                Wait(1)
            Loop

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WaitToSeeControlOnPageWithFrames", ex.Message, Erl())
        End Try
        Application.DoEvents()
        Return bFoundConrol
    End Function

    ''' <summary>
    ''' Document-level twin of MyControlExists: a missing id makes .Id throw, and the Catch returns
    ''' False.
    ''' </summary>
    Private Function MyControlByIDExists(ByRef MyDocument As HtmlDocument, sControlName As String) As Boolean
        Try

            Dim sTemp = MyDocument.GetElementById(sControlName).Id
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Depth-first, case-insensitive name search below the given element that stops at the first
    ''' match.
    ''' </summary>
    Private Function FinMySubItem(ElementsOnPage As HtmlElement, NameOfItem As String) As Boolean
        Dim bRes As Boolean = False
        Try
            For Each element As HtmlElement In ElementsOnPage.Children
                If element.Name.ToUpper = NameOfItem.ToUpper Then
                    bRes = True
                    Exit For
                Else
                    If FinMySubItem(element, NameOfItem) Then
                        bRes = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
        Return bRes
    End Function
    Public Sub ClearIeCache()
        Try
            ' Process.Start does not wait, so the three rundll32 runs may still be working,
            ' possibly at the same time, when this method returns.
            Process.Start("rundll32.exe", "InetCpl.cpl,ClearMyTracksByProcess 2")

            Process.Start("rundll32.exe", "InetCpl.cpl,ClearMyTracksByProcess 1")

            Process.Start("rundll32.exe", "InetCpl.cpl,ClearMyTracksByProcess 16")
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ClearIeCache", ex.Message, Erl())
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Untyped parameters let this bind to ServerCertificateValidationCallback through relaxed
    ''' delegate conversion; a certificate is accepted only when the policy reports no errors.
    ''' </summary>
    Private Function ValidateRemoteCertificate(sender, certificate, chain, sslPolicyErrors, Optional Object1 = Nothing, Optional Object2 = Nothing, Optional Object3 = Nothing, Optional Object4 = Nothing, Optional Object5 = Nothing, Optional Object6 = Nothing) As Boolean
        Return CType(sslPolicyErrors, System.Net.Security.SslPolicyErrors) = System.Net.Security.SslPolicyErrors.None
    End Function
    Function LoadSiteContents(url As String) As String
        Dim sResult As String = ""
        Try
            Using client As WebClient = New WebClient
                ' These ServicePointManager settings are process-wide and are reapplied on each
                ' call, so they affect every later request in the process.
                ServicePointManager.Expect100Continue = True
                ServicePointManager.SecurityProtocol = SecurityProtocolType.SystemDefault
                ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Dim data As Byte() = client.DownloadData(url)
                ' The bytes are decoded as UTF-8 whatever charset the server declares; on any
                ' failure the error is logged and an empty string is returned.
                Dim utf8 As UTF8Encoding = New UTF8Encoding
                sResult = utf8.GetString(data)
            End Using
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "LoadSiteContents", ex.Message, Erl())
        End Try
        Return sResult
    End Function

End Module
