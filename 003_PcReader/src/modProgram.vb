''' <summary>
''' The program's globals and the small helpers the forms and modules share.
''' </summary>
Module modProgram
    Private msModuleName As String = "modProgram"

    ''' <summary>
    ''' The station's name as the CRM shows it; new printer records take it as their site name.
    ''' </summary>
    Public gsFriendlyName As String = ""
    ''' <summary>
    ''' A map link to where the external IP is, set by ExtractFromFirstChoice and saved with the
    ''' station.
    ''' </summary>
    Public gsLocation As String = ""
    ''' <summary>
    ''' The process name of the service that starts this program, upper case as IAmTheService
    ''' compares it.
    ''' </summary>
    Public gsServiceName As String = "PCREADERSERVICE"
    ''' <summary>
    ''' The address DownloadAndRunUpdate fetches a new version from.
    ''' </summary>
    Public gsNewVersionToDownload As String = ""

    ''' <summary>
    ''' A new record id as the CRM keeps them: a lower-case GUID with dashes, 36 characters.
    ''' </summary>
    Public Function GenerateSugarID() As String
        Return Guid.NewGuid.ToString
    End Function

    ''' <summary>
    ''' Writes the text as the whole file, replacing any earlier content. False when it cannot.
    ''' </summary>
    Public Function WriteTextToFile(sText As String, sFilePath As String) As Boolean
        WriteTextToFile = False
        Try
            IO.File.WriteAllText(sFilePath, sText)
            WriteTextToFile = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WriteTextToFile", ex.Message, Erl)
        End Try
    End Function

    ''' <summary>
    ''' Orders the rows by the text of one column, ignoring case.
    ''' </summary>
    Public Sub SortMyListViewByColumn(MyList As ListView, iColumn As Integer, bDescending As Boolean)
        Try
            Dim myItems As ListViewItem() = MyList.Items.Cast(Of ListViewItem).OrderBy(Function(i) i.SubItems(iColumn).Text, StringComparer.CurrentCultureIgnoreCase).ToArray
            If bDescending Then Array.Reverse(myItems)
            MyList.Items.Clear()
            MyList.Items.AddRange(myItems)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "SortMyListViewByColumn", ex.Message, Erl)
        End Try
    End Sub
End Module
