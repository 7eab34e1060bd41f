' Stands in for System.Management.Automation (PowerShell) off Windows. It runs one statement form,
' $name = ((Get-WmiObject -query 'WQL').Property), answered through the WMI stand-in
' (System.Management); the result is kept as the session variable $name.
Imports System.Text.RegularExpressions
Imports System.Management.Automation.Runspaces

Public Class PowerShell
    Private ReadOnly mScripts As New List(Of String)
    Public ReadOnly Property Runspace As New Runspace

    Public Shared Function Create() As PowerShell
        Return New PowerShell
    End Function

    Public Function AddScript(script As String) As PowerShell
        mScripts.Add(script)
        Return Me
    End Function

    Public Sub Invoke()
        For Each sStatement As String In String.Join(vbLf, mScripts).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' PowerShell takes the curly quotes as single quotes.
            Dim m As Match = Regex.Match(sStatement, "^\s*\$(\w+)\s*=\s*\(\(Get-WmiObject\s+-query\s+['‘’](.*)['‘’]\)\.(\w+)\)\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New NotSupportedException("The PowerShell stand-in does not run: " & sStatement)
            ' Member access on the rows gives $null for none, the value for one, an array for more.
            Dim values As New List(Of Object)
            For Each row As System.Management.ManagementObject In New System.Management.ManagementObjectSearcher(m.Groups(2).Value).Get()
                values.Add(row(m.Groups(3).Value))
            Next
            Runspace.SessionStateProxy.Variables(m.Groups(1).Value) = If(values.Count = 0, Nothing, If(values.Count = 1, values(0), values.ToArray))
        Next
    End Sub
End Class

Namespace Runspaces
    Public Class Runspace
        Public ReadOnly Property SessionStateProxy As New SessionStateProxy
    End Class

    Public Class SessionStateProxy
        Friend ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetVariable(name As String) As Object
            Return If(Variables.ContainsKey(name), Variables(name), Nothing)
        End Function
    End Class
End Namespace
