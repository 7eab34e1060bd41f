''' <summary>
''' The tests share PcReader's folder (this test folder, where the build copies PcReader.exe and its
''' stand-ins), its Settings.ini, its XML files and Mono's registry, so they run one at a time.
''' </summary>
<CollectionDefinition("PcReader folder")>
Public Class PcReaderFolder
End Class

Friend Module PcReaderRun
    Friend ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly IniFile As String = Path.Combine(Folder, "Settings.ini")

    ''' <summary>
    ''' Runs a program of this folder or of stubs/ under Mono with MONO_IOMAP=all, as start.sh does,
    ''' from the program's folder unless another working folder is given.
    ''' </summary>
    Friend Function StartMono(sExe As String, sArguments As String, Optional sWorkingFolder As String = Nothing) As Process
        Dim p As New ProcessStartInfo("mono", """" & sExe & """ " & sArguments)
        p.UseShellExecute = False
        p.WorkingDirectory = If(sWorkingFolder, Path.GetDirectoryName(sExe))
        p.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(p)
    End Function

    ''' <summary>
    ''' PcReader.exe with the argument, after the INI lines given as "section", "key=value" pairs;
    ''' the INI and XML files of earlier runs are removed first. It runs from the temporary folder, as
    ''' a scheduler starts it elsewhere than in its own folder.
    ''' </summary>
    Friend Sub RunPcReader(sArgument As String, ParamArray sIni() As String)
        For Each sFile As String In {"Settings.ini", "Printers.xml", "HardDrives.xml", "Processes.xml", "Services.xml"}
            File.Delete(Path.Combine(Folder, sFile))
        Next
        For i As Integer = 0 To sIni.Length - 1 Step 2
            Dim iEquals As Integer = sIni(i + 1).IndexOf("=")
            modIni.WriteIni(IniFile, sIni(i), sIni(i + 1).Substring(0, iEquals), sIni(i + 1).Substring(iEquals + 1))
        Next
        Using p As Process = StartMono(Path.Combine(Folder, "PcReader.exe"), sArgument, Path.GetTempPath)
            Assert.True(p.WaitForExit(120000), "PcReader " & sArgument & " did not close")
        End Using
    End Sub

    Friend Function Ini(sSection As String, sKey As String) As String
        Return modIni.ReadIni(IniFile, sSection, sKey, "(missing)")
    End Function

    ''' <summary>
    ''' The rows PcReader wrote to the XML file, each as its column values.
    ''' </summary>
    Friend Function XmlRows(sFile As String) As List(Of String())
        Using ds As New DataSet
            ds.ReadXml(Path.Combine(Folder, sFile))
            If ds.Tables.Count = 0 Then Return New List(Of String())
            Return ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r.ItemArray.Select(Function(o) o.ToString).ToArray).ToList
        End Using
    End Function

    ''' <summary>
    ''' A file of the repository's stubs/ folder, built with the same configuration as the tests.
    ''' </summary>
    Friend Function StubProgram(sProject As String) As String
        Dim myBin As New DirectoryInfo(Folder.TrimEnd(Path.DirectorySeparatorChar))
        Dim myRoot As DirectoryInfo = myBin
        Do Until Directory.Exists(Path.Combine(myRoot.FullName, "stubs"))
            myRoot = myRoot.Parent
        Loop
        Return Path.Combine(myRoot.FullName, "stubs", sProject, "bin", myBin.Parent.Name, myBin.Name, sProject & ".exe")
    End Function
End Module
