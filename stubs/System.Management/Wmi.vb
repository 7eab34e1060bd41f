' Stands in for System.Management (WMI) off Windows. The searcher answers the WQL the programs send,
' "SELECT <properties> FROM <class> [WHERE <property> = '<value>']" or a bare class name: the rows of
' Win32_Process and Win32_OperatingSystem come from this machine's /proc, all other classes from
' wmi.txt in the program's folder (copied there at build from stubs/System.Management).
Imports System.IO
Imports System.Text.RegularExpressions

Public Class SelectQuery
    Public ReadOnly Property QueryString As String

    Public Sub New(queryOrClassName As String)
        ' A bare class name asks for every row of that class, as in WMI.
        If queryOrClassName.TrimStart.StartsWith("select ", StringComparison.OrdinalIgnoreCase) Then
            QueryString = queryOrClassName
        Else
            QueryString = "SELECT * FROM " & queryOrClassName
        End If
    End Sub
End Class

Public Class ManagementObjectSearcher
    Private ReadOnly mQuery As SelectQuery

    Public Sub New(query As SelectQuery)
        mQuery = query
    End Sub

    Public Sub New(queryString As String)
        Me.New(New SelectQuery(queryString))
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim m As Match = Regex.Match(mQuery.QueryString,
            "^\s*select\s+.+?\s+from\s+(\w+)(?:\s+where\s+(\w+)\s*=\s*'((?:\\.|[^'\\])*)')?\s*$",
            RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Throw New NotSupportedException("The WMI stand-in does not answer: " & mQuery.QueryString)
        ' In a WQL string literal a backslash escapes the next character.
        Dim sWanted As String = Regex.Replace(m.Groups(3).Value, "\\(.)", "$1")
        Dim found As New List(Of ManagementObject)
        For Each row As Dictionary(Of String, Object) In WmiData.Rows(m.Groups(1).Value)
            If Not m.Groups(2).Success OrElse
               (row.ContainsKey(m.Groups(2).Value) AndAlso String.Equals(CStr(row(m.Groups(2).Value)), sWanted, StringComparison.OrdinalIgnoreCase)) Then
                found.Add(New ManagementObject(row))
            End If
        Next
        Return New ManagementObjectCollection(found)
    End Function
End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly mObjects As List(Of ManagementObject)

    Friend Sub New(objects As List(Of ManagementObject))
        mObjects = objects
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mObjects.GetEnumerator
    End Function
End Class

Public Class ManagementObject
    Public ReadOnly Property Properties As PropertyDataCollection

    Friend Sub New(values As Dictionary(Of String, Object))
        Properties = New PropertyDataCollection(values)
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Properties(propertyName).Value
        End Get
    End Property
End Class

Public Class PropertyDataCollection
    Private ReadOnly mValues As Dictionary(Of String, Object)

    Friend Sub New(values As Dictionary(Of String, Object))
        mValues = values
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As PropertyData
        Get
            ' WMI refuses a property the class does not have.
            If Not mValues.ContainsKey(propertyName) Then Throw New ArgumentException("Not found: " & propertyName)
            Return New PropertyData(propertyName, mValues(propertyName))
        End Get
    End Property
End Class

Public Class PropertyData
    Public ReadOnly Property Name As String
    Public ReadOnly Property Value As Object

    Friend Sub New(sName As String, oValue As Object)
        Name = sName
        Value = oValue
    End Sub
End Class

Public NotInheritable Class ManagementDateTimeConverter
    ''' <summary>
    ''' A DMTF date, "yyyyMMddHHmmss.ffffff" and the offset from UTC in minutes ("+060"), as local
    ''' time.
    ''' </summary>
    Public Shared Function ToDateTime(dmtfDate As String) As DateTime
        Dim dWhen As DateTime = DateTime.ParseExact(dmtfDate.Substring(0, 21), "yyyyMMddHHmmss.ffffff", Globalization.CultureInfo.InvariantCulture)
        Return New DateTimeOffset(dWhen, TimeSpan.FromMinutes(CInt(dmtfDate.Substring(21)))).LocalDateTime
    End Function
End Class

''' <summary>
''' The rows of one WMI class, each a property table that ignores case like WQL.
''' </summary>
Friend Module WmiData
    Function Rows(sClass As String) As List(Of Dictionary(Of String, Object))
        If sClass.Equals("Win32_Process", StringComparison.OrdinalIgnoreCase) Then Return ProcessRows()
        If sClass.Equals("Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then Return OperatingSystemRows()
        Return FileRows(sClass)
    End Function

    ''' <summary>
    ''' wmi.txt: a "[Class]" line starts a row of that class, "Property=Value" lines fill it.
    ''' </summary>
    Private Function FileRows(sClass As String) As List(Of Dictionary(Of String, Object))
        Dim found As New List(Of Dictionary(Of String, Object))
        Dim row As Dictionary(Of String, Object) = Nothing
        For Each sLine As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wmi.txt"))
            sLine = sLine.Trim
            If sLine.StartsWith("[") Then
                row = Nothing
                If sLine.Trim("["c, "]"c).Equals(sClass, StringComparison.OrdinalIgnoreCase) Then
                    row = NewRow()
                    found.Add(row)
                End If
            ElseIf row IsNot Nothing AndAlso sLine.Contains("=") Then
                row(sLine.Substring(0, sLine.IndexOf("="))) = sLine.Substring(sLine.IndexOf("=") + 1)
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' One row per process in /proc: its id, name and parent's id.
    ''' </summary>
    Private Function ProcessRows() As List(Of Dictionary(Of String, Object))
        Dim found As New List(Of Dictionary(Of String, Object))
        For Each sDir As String In Directory.GetDirectories("/proc")
            Dim iPid As UInteger
            If Not UInteger.TryParse(Path.GetFileName(sDir), iPid) Then Continue For
            Try
                ' "pid (name) state ppid ...": the name may hold spaces and brackets itself.
                Dim sStat As String = File.ReadAllText(Path.Combine(sDir, "stat"))
                Dim iOpen As Integer = sStat.IndexOf("("c)
                Dim iClose As Integer = sStat.LastIndexOf(")"c)
                Dim row As Dictionary(Of String, Object) = NewRow()
                row("ProcessId") = iPid
                row("Name") = sStat.Substring(iOpen + 1, iClose - iOpen - 1)
                row("ParentProcessId") = UInteger.Parse(sStat.Substring(iClose + 2).Split(" "c)(1))
                found.Add(row)
            Catch ex As IOException
                ' The process ended while being read.
            End Try
        Next
        Return found
    End Function

    ''' <summary>
    ''' The primary operating system, booted the /proc/uptime seconds ago.
    ''' </summary>
    Private Function OperatingSystemRows() As List(Of Dictionary(Of String, Object))
        Dim dSeconds As Double = Double.Parse(File.ReadAllText("/proc/uptime").Split(" "c)(0), Globalization.CultureInfo.InvariantCulture)
        Dim row As Dictionary(Of String, Object) = NewRow()
        row("Primary") = True
        row("LastBootUpTime") = DateTime.UtcNow.AddSeconds(-dSeconds).ToString("yyyyMMddHHmmss.ffffff", Globalization.CultureInfo.InvariantCulture) & "+000"
        Return New List(Of Dictionary(Of String, Object)) From {row}
    End Function

    Private Function NewRow() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Function
End Module
