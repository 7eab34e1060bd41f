' Windows helpers for a program that may run under a service. When the module is first used, it
' checks whether the parent process is the service and records the result in the ini file. Other
' functions report uptime, turn service states into text, size or empty folders, run commands,
' capture process output and make desktop shortcuts. DirectorySize,
' DeleteAllFilesInFolderAndSubFolders and RunThisCoomandInAnotherThread each pass their arguments
' to a worker thread through module-level fields, then pump UI messages until that thread ends, so
' the caller blocks without freezing the window. Because those fields are shared, such calls must
' not overlap, and the folder walkers save what they need before each nested call. Failures are
' written to the error log rather than raised.
Option Strict Off
Option Explicit On

Imports System.ServiceProcess
Imports Microsoft.Win32
Imports System.Management
Imports System.IO
Imports System.Threading

Module modWindows
    Private msModuleName As String = "modWindows"

    Public gsParentName As String = ""
    ''' <summary>
    ''' Evaluated when the module is first used, after gsParentName above has been set, which this
    ''' call then fills with the parent process name by reference. A WMI query runs and the ini file
    ''' is written at that moment.
    ''' </summary>
    Public gbRunningAsService As Boolean = IAmTheService(gsParentName)

    Private msPath As String
    Private mbRecursive As Boolean
    Private msCommandToRun As String
    ''' <summary>
    ''' Running byte total for the current DirectorySize call; every call resets it to zero,
    ''' including the nested calls made for subfolders.
    ''' </summary>
    Private mSize As Long = 0

    Private msMyFolderToClear As String = ""
    ''' <summary>
    ''' Cleared by DeleteAllFilesInFolderAndSubFolders before each run, set by DoTheDelete after a
    ''' full folder pass, and returned to the caller.
    ''' </summary>
    Private mbTheDeleteWorked As Boolean = False
    Public gbContinueDeleteAllFilesOnError As Boolean = False

    Public Function SecondsSinceLastBoot() As Long
      SecondsSinceLastBoot = 0
      Try
        Dim query As SelectQuery = New SelectQuery("SELECT LastBootUpTime FROM Win32_OperatingSystem WHERE Primary='true'")

        Dim search As ManagementObjectSearcher = New ManagementObjectSearcher(query)

        For Each info As ManagementObject In search.Get()

          Dim MyDate = ManagementDateTimeConverter.ToDateTime(info.Properties("LastBootUpTime").Value.ToString)
          ' Example: a boot time two hours before Now gives 7200. If the query returns no rows or
          ' throws, the result stays 0.
          Dim iTime = DateDiff(DateInterval.Second, MyDate, Now)
          SecondsSinceLastBoot = iTime
        Next
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "SecondsSinceLastBoot", ex.Message, Erl)
      End Try
    End Function

    ' Returns True when the parent process is the service
    Public Function IAmTheService(ByRef ReturnParentName As String) As Boolean
      IAmTheService = False
      Try
        ' Will be used to store and analyze results later
        Dim currentProcess As Process = Process.GetCurrentProcess()
        Dim currentId = currentProcess.Id

        ' Execute a WMI query on the system
        Dim query As SelectQuery = New SelectQuery("Win32_Process")
        Dim search As ManagementObjectSearcher = New ManagementObjectSearcher(query)

        For Each info As ManagementObject In search.Get()
          ' Option Strict Off lets the unsigned WMI values compare with, and pass as, Integer.
          If info("ProcessId") = currentId Then
            ' The parent name is upper-cased before the comparison, so only an upper-case
            ' gsServiceName can match. ReturnParentName is filled even when the names differ.
            If ProcessNameByID(info("ParentProcessId"), ReturnParentName).ToUpper = gsServiceName Then
              IAmTheService = True
            End If
            ' Only one process has the current ID, so the scan stops here; if none matches, the
            ' result stays False.
            Exit For
          End If
        Next

        ' Written whether the result is True or False, but skipped if the query threw.
        WriteIni(gsIniFileName, "Other", "RunningAsService", IAmTheService)

      Catch ex As Exception
        WriteToErrorLog(msModuleName, "IAmTheService", ex.Message, Erl)
      End Try
    End Function

    Public Function ProcessNameByID(ByVal pID As Integer, ByRef ParentName As String) As String
      ProcessNameByID = ""
      Try
        ' Throws when no process has that ID, for example when the parent has already exited. The
        ' result is then an empty string and ParentName keeps its old value.
        Dim p As Process = Process.GetProcessById(pID)
        ProcessNameByID = p.ProcessName
        ParentName = ProcessNameByID
        p.Dispose()
        p = Nothing
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "ProcessNameByID", ex.Message, Erl)
      End Try
    End Function

    Public Function ReturnServiceStatus(iState As ServiceControllerStatus) As String
      ReturnServiceStatus = ""
      Try
        Select Case iState
          Case ServiceControllerStatus.ContinuePending
            ReturnServiceStatus = "Continue Pending"
          Case ServiceControllerStatus.Paused
            ReturnServiceStatus = "Paused"
          Case ServiceControllerStatus.PausePending
            ReturnServiceStatus = "Pause Pending"
          Case ServiceControllerStatus.Running
            ReturnServiceStatus = "Running"
          Case ServiceControllerStatus.StartPending
            ReturnServiceStatus = "Start Pending"
          Case ServiceControllerStatus.Stopped
            ReturnServiceStatus = "Stopped"
          Case ServiceControllerStatus.StopPending
            ReturnServiceStatus = "Stop Pending"
          Case Else
            ' Any state not listed above maps to Error.
            ReturnServiceStatus = "Error"
        End Select
      Catch ex As Exception
        Debug.Print(ex.Message)
        WriteToErrorLog(msModuleName, "ReturnServiceStatus", ex.Message, Erl)
      End Try
    End Function

    Public Function DirectorySize(sPath As String, bRecursive As Boolean) As Long
      Try
        msPath = sPath
        mbRecursive = bRecursive
        mSize = 0
        ' The worker reads msPath and mbRecursive; once it finishes, mSize holds the total.
        Dim myThread As Threading.Thread = New Threading.Thread(AddressOf GetTheSizeOfMyFolder)
        myThread.Start()
        While myThread.IsAlive
          My.Application.DoEvents()
        End While
        Return mSize

      Catch ex As Exception
        WriteToErrorLog(msModuleName, "DirectorySize", ex.Message, Erl)
        Return 0
      End Try
    End Function

    Private Sub GetTheSizeOfMyFolder()
      Dim myFolder As System.IO.DirectoryInfo
      myFolder = New System.IO.DirectoryInfo(msPath)
      ' Any error ends the walk without a log entry, and whatever was counted so far becomes the
      ' result.
      Try
        Dim myFile As System.IO.FileInfo
        For Each myFile In myFolder.GetFiles()
          mSize += myFile.Length
        Next myFile

        If mbRecursive = True Then
          Dim mySubFolder As System.IO.DirectoryInfo
          For Each mySubFolder In myFolder.GetDirectories()
            ' A nested DirectorySize call resets mSize and overwrites msPath, so the running total
            ' is saved first and added back. Example: 100 bytes of files here plus a 50-byte
            ' subfolder gives saved 100, nested result 50, mSize 150. myFolder was built earlier,
            ' so the overwritten msPath does not affect this loop.
            Dim lSizeSoFar As Long = mSize
            Dim lSubFolderSize As Long = DirectorySize(mySubFolder.FullName, True)
            mSize = lSizeSoFar + lSubFolderSize
          Next mySubFolder
        End If

      Catch fne As System.IO.FileNotFoundException
      Catch ex As Exception
      End Try

    End Sub

    Public Function DeleteAllFilesInFolderAndSubFolders(Folder As String) As Boolean
      Try
        msMyFolderToClear = Folder
        mbTheDeleteWorked = False
        Dim myThread As Thread = New Thread(AddressOf DoTheDelete)
        myThread.Start()
        While myThread.IsAlive
          My.Application.DoEvents()
        End While

      Catch ex As Exception
        WriteToErrorLog(msModuleName, "DeleteAllFilesInFolderAndSubFolders", ex.Message, Erl)
      End Try

      Return mbTheDeleteWorked
    End Function

    Private Sub DoTheDelete()
      Try
        ' A folder that does not exist leaves the result False.
        If Directory.Exists(msMyFolderToClear) Then
          'Delete all files from the Directory
          For Each Folder As String In Directory.GetFiles(msMyFolderToClear)
            File.Delete(Folder)
          Next
          'Delete all child Directories
          For Each Folder As String In Directory.GetDirectories(msMyFolderToClear)
            ' The nested call overwrites msMyFolderToClear and the result flag, but this loop
            ' walks an array fetched once, so it carries on normally. The nested call empties the
            ' child first, so Directory.Delete, which only removes empty folders, can then delete
            ' it.
            DeleteAllFilesInFolderAndSubFolders(Folder)
            Directory.Delete(Folder)
          Next
          ' Reached only when every file and child folder here was removed without an exception.
          mbTheDeleteWorked = True
        End If
      Catch ex As Exception
        If gbContinueDeleteAllFilesOnError Then
        End If
        WriteToErrorLog(msModuleName, "DoTheDelete", ex.Message, Erl)
      End Try
    End Sub

    'Clean the Temp folder and others too
    Public Function DeleteContentOfFolderUsingDOS(sFolder As String) As Boolean
      DeleteContentOfFolderUsingDOS = False
      Try
        If Directory.Exists(sFolder) Then
          ' /F includes read-only files, /S recurses into subfolders and /Q skips confirmation.
          ' Only files are removed and the folder tree stays. The path is quoted so spaces
          ' survive.
          Dim CommandLine As String = "del /F /S /Q """ & sFolder & "\*.*"""
          RunThisCoomandInAnotherThread(CommandLine)
          ' True means the command was run on an existing folder, not that every file was deleted.
          DeleteContentOfFolderUsingDOS = True
        End If
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "DeleteContentOfFolderUsingDOS", ex.Message, Erl)
      End Try
    End Function

    Public Sub RunThisCoomandInAnotherThread(sCommandToRun As String, Optional AsBatchFile As Boolean = True)
      Try
        If AsBatchFile Then
          ' The command text becomes the content of ClearTemp.bat next to the executable, and that
          ' batch file is what runs; each call rewrites it.
          msCommandToRun = My.Application.Info.DirectoryPath & "\ClearTemp.bat"
          WriteTextToFile(sCommandToRun, msCommandToRun)
        Else
          msCommandToRun = sCommandToRun
        End If

        Dim myThread As Thread = New Thread(AddressOf RunMyCommandNow)
        myThread.Start()
        While myThread.IsAlive
          My.Application.DoEvents()
        End While
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "RunThisCoomandInAnotherThread", ex.Message, Erl)
      Finally
        'Do nothing
      End Try
    End Sub

    Private Sub RunMyCommandNow()
      Try
        ' Wait is True with a 60000 ms timeout, so the worker, and the caller pumping messages,
        ' waits at most one minute; a command still running after that is left running.
        Shell(msCommandToRun, AppWinStyle.NormalFocus, True, 60000)
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "RunMyCommandNow", ex.Message & vbCrLf & "Command: " & msCommandToRun, Erl)
      End Try
    End Sub

    Public Function RunMyProcessAndReturnText(sProcToRun As String, sArgument As String,
                                              ByRef sTextReturned As String,
                                              Optional TimeOutInSeconds As Long = 5,
                                              Optional bUseShell As Boolean = False) As Boolean
      RunMyProcessAndReturnText = False
      Try
        ' Converts seconds to milliseconds: the default 5 becomes 5000.
        TimeOutInSeconds *= 1000
        Dim p As New System.Diagnostics.ProcessStartInfo
        p.FileName = sProcToRun
        ' Redirecting output requires UseShellExecute False, so passing True makes Process.Start
        ' throw and the function return False.
        p.UseShellExecute = bUseShell
        p.Arguments = sArgument
        p.RedirectStandardOutput = True
        p.RedirectStandardError = False
        p.WindowStyle = ProcessWindowStyle.Normal
        p.CreateNoWindow = True
        Dim x = Process.Start(p)
        ' ReadToEnd blocks until the process closes its output, so the timeout only limits the
        ' wait after that. True is returned even if the process has not yet exited.
        sTextReturned = x.StandardOutput.ReadToEnd
        x.WaitForExit(CInt(TimeOutInSeconds))
        x = Nothing
        Return True

      Catch ex As Exception
        WriteToErrorLog(msModuleName, "RunMyProcessAndReturnText" & vbCrLf &
                        "FileName: " & sProcToRun & vbCrLf &
                        "Arguments: " & sArgument, ex.Message, Erl)
        Return False
      Finally
        'Do nothing
      End Try
    End Function

    Public Function CreateDesktopShortcut(sFullPathOfEXE As String, sNameOfSortcut As String) As Boolean
      CreateDesktopShortcut = False

      Try
        ' These late-bound calls on a COM object compile only because Option Strict is Off.
        Dim wshShell As Object = CreateObject("WScript.Shell")
        Dim myPath = wshShell.SpecialFolders("Desktop")
        Dim oShellLink As Object = wshShell.CreateShortcut(myPath & "\" & sNameOfSortcut & ".lnk")

        oShellLink.TargetPath = wshShell.ExpandEnvironmentStrings(sFullPathOfEXE)
        ' The existence check uses the path as passed, without environment expansion; if the file
        ' is not found, nothing is saved and False is returned.
        Dim f As New FileInfo(sFullPathOfEXE)
        If f.Exists = True Then
          oShellLink.WorkingDirectory = wshShell.ExpandEnvironmentStrings(f.Directory.ToString)
          oShellLink.WindowStyle = 4
          oShellLink.Save()
          CreateDesktopShortcut = True
        Else
          Exit Function
        End If
      Catch ex As Exception
        WriteToErrorLog(msModuleName, "CreateDesktopShortcut", ex.Message, Erl)
        CreateDesktopShortcut = False
      End Try

    End Function

End Module
