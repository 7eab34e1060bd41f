''' <summary>
''' Keeps printer records in step with the `tblprinters` and `tblprintersupplies` tables through
''' modREST, and lists the printers installed on the local Windows machine. LoadMyPrinter finds a
''' printer by serial number and calls SaveMyPrinter to create a row when none exists. SaveMyPrinter
''' then writes the supplies through SaveMyPrinterSupplies, which uses MyPrinterSupplyID to choose
''' between insert and update. GetPrinters runs a WMI enumeration on a worker thread, and
''' GetMyPrinterIP resolves each port to an address from TCP/IP port objects or from WSD registry
''' entries. The group and site names below must be set before any save, since every printer write
''' sends them.
''' </summary>
Public Module modGetPrinters
    ''' <summary>
    ''' Passed to WriteToErrorLog so log entries name this module.
    ''' </summary>
    Dim msModuleName As String = "modGetPrinters"
    Public gbPrinterStatusAndToner As Boolean = False
    Public glGroupID As Long = 0
    ''' <summary>
    ''' Sent as CanaMonGroupName and CanaMonSiteName on every printer save, so it overrides the
    ''' matching Printer_struc fields.
    ''' </summary>
    Public gsGroupName As String = ""
    Public glSiteID As Long = 0
    Public gsSiteName As String = ""
    Public glStationID As Long = 0


#Region "Database - Printers"

    ''' <summary>
    ''' One supply level row, linked to its printer through tblPrinters_ID and matched on
    ''' Descriptor.
    ''' </summary>
    Public Structure PrinterSupply_struc
        Public ID As Long
        Public tblPrinters_ID As Long
        Public Descriptor As String
        Public Percentage As Integer
    End Structure
    ''' <summary>
    ''' The lookup key is SerialNumber, and ID 0 marks a printer that has no database row yet.
    ''' </summary>
    Public Structure Printer_struc
        Public ID As Long
        Public tblGroups_ID As Long
        Public SiteName As String
        Public IpAddress As String
        Public Model As String
        Public SerialNumber As String
        Public Firmware As String
        ''' <summary>
        ''' SaveMyPrinter ignores this field and sends the current local time instead.
        ''' </summary>
        Public DownloadDate As Date
        Public LastMessage As String
        ''' <summary>
        ''' SaveMyPrinter does not write the Toner_* and Kit fields; it writes supply levels only
        ''' through Supplies.
        ''' </summary>
        Public Toner_Cyan As Integer
        Public Toner_Magenta As Integer
        Public Toner_Yellow As Integer
        Public Toner_Black As Integer
        Public Kit As Integer
        ''' <summary>
        ''' Entries whose Descriptor is Nothing are skipped on save, so the array may hold unfilled
        ''' slots.
        ''' </summary>
        Public Supplies() As PrinterSupply_struc
        Public SuppliesPage As String
        Public UserName As String
        Public Password As String
        Public BrandName As String
        Public CanaMonGroupName As String
        Public CanaMonSiteName As String
    End Structure

    ''' <summary>
    ''' Fills ID, group and SiteName from the row that matches SerialNumber, or inserts a new row
    ''' when none matches. Returns True when a row was found or the insert succeeded, and False
    ''' after any logged exception.
    ''' </summary>
    Public Function LoadMyPrinter(ByRef MyPrinter As Printer_struc) As Boolean
        LoadMyPrinter = False
        Dim tDT As New DataTable
        Try
            Dim sSql As String = ""
            sSql = sSql & " Select * "
            sSql = sSql & " from `lexmarkbackups`.`tblprinters` "
            ' Backslashes are doubled and single quotes are doubled so the serial number stays
            ' inside the SQL string literal.
            sSql = sSql & " where `SerialNumber` = '" & Replace(Replace(MyPrinter.SerialNumber, "\", "\\"), "'", "''") & "' "
            sSql = sSql & "  "
            tDT = modREST.RESTBigGet(sSql)
            If tDT.Rows.Count > 0 Then
                ' Each row overwrites the same fields, so with duplicate serial numbers the last
                ' row returned wins; the string values rely on implicit conversion to Long.
                For I = 0 To tDT.Rows.Count - 1
                    MyPrinter.ID = tDT.Rows(I)("ID").ToString
                    MyPrinter.tblGroups_ID = tDT.Rows(I)("tblGroups_ID").ToString
                    MyPrinter.SiteName = tDT.Rows(I)("SiteName").ToString
                Next
                LoadMyPrinter = True
            Else
                ' ID 0 makes SaveMyPrinter insert rather than update, and the new row gets group 9
                ' with this machine's friendly name as its site.
                MyPrinter.ID = 0
                MyPrinter.tblGroups_ID = 9
                MyPrinter.SiteName = modProgram.gsFriendlyName
                MyPrinter.Firmware = ""
                MyPrinter.LastMessage = ""
                MyPrinter.CanaMonGroupName = modGetPrinters.gsGroupName
                MyPrinter.CanaMonSiteName = modGetPrinters.gsSiteName
                ' SaveMyPrinter writes the new ID back through ByRef, so the caller's structure
                ' holds it afterwards.
                If SaveMyPrinter(MyPrinter) Then LoadMyPrinter = True
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "LoadMyPrinter", ex.Message, Erl())
        Finally
            ' Runs on both the success path and the error path, so the table is always released.
            tDT.Dispose()
            tDT = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds one NameValueCollection of column values. When ID is 0 it inserts and stores the
    ''' returned ID in MyPrinter, and a positive ID means success. Otherwise it updates the row
    ''' keyed on ID, and success means the result, passed through MakeZeroIfNull, equals 1.
    ''' </summary>
    Public Function SaveMyPrinter(ByRef MyPrinter As Printer_struc) As Boolean
        SaveMyPrinter = False
        Try
5:          Dim tSaveNV As New Specialized.NameValueCollection
6:          tSaveNV.Add("tblGroups_ID", MyPrinter.tblGroups_ID)
7:          tSaveNV.Add("SiteName", MyPrinter.SiteName)
8:          tSaveNV.Add("IpAddress", MyPrinter.IpAddress)
9:          tSaveNV.Add("Model", MyPrinter.Model)
10:         tSaveNV.Add("SerialNumber", MyPrinter.SerialNumber)
11:         tSaveNV.Add("LastMessage", MyPrinter.LastMessage)
12:         tSaveNV.Add("DownloadDate", Format(Now(), "yyyy-MM-dd HH:mm:ss"))
13:         tSaveNV.Add("SuppliesPage", MyPrinter.SuppliesPage)
14:         tSaveNV.Add("UserName", MyPrinter.UserName)
15:         tSaveNV.Add("Password", MyPrinter.Password)
16:         tSaveNV.Add("BrandName", MyPrinter.BrandName)
17:         tSaveNV.Add("CanaMonGroupName", modGetPrinters.gsGroupName)
18:         tSaveNV.Add("CanaMonSiteName", modGetPrinters.gsSiteName)
19:         tSaveNV.Add("FromCanaMon", 1)
20:         If MyPrinter.ID = 0 Then
28:             MyPrinter.ID = modREST.RESTInsert("`lexmarkbackups`.`tblprinters`", tSaveNV)
29:             If MyPrinter.ID > 0 Then
30:                 SaveMyPrinter = True
                End If
            Else
41:             SaveMyPrinter = (modValidate.MakeZeroIfNull(modREST.RESTUpdate("`lexmarkbackups`.`tblprinters`", MyPrinter.ID, tSaveNV, "ID"), "") = 1)
            End If
            ' Supplies are written only after the printer row succeeds, because each supply needs
            ' MyPrinter.ID as its tblPrinters_ID.
            If SaveMyPrinter Then
                If MyPrinter.Supplies.Length > 0 Then
52:                 If SaveMyPrinterSupplies(MyPrinter) Then
                    Else
                        ' A supply failure turns the whole save into a failure, even though the
                        ' printer row is already written.
                        SaveMyPrinter = False
                    End If
                End If
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "SaveMyPrinter", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' For each filled supply, looks up any existing row for this printer and descriptor, then
    ''' updates it or inserts a new one. Returns False when no supply is written or when an
    ''' exception is logged.
    ''' </summary>
    Public Function SaveMyPrinterSupplies(ByRef MyPrinter As Printer_struc) As Boolean
        SaveMyPrinterSupplies = False
        Try
            For Each MyPrinterSupply In MyPrinter.Supplies
                ' Skips unfilled array slots; the Replace calls in MyPrinterSupplyID would
                ' otherwise receive Nothing.
                If MyPrinterSupply.Descriptor Is Nothing Then
                    Continue For
                End If
                Dim lSupplyID As Long = MyPrinterSupplyID(MyPrinterSupply, MyPrinter.ID)
                Dim tSaveNV As New Specialized.NameValueCollection
                tSaveNV.Add("tblPrinters_ID", MyPrinter.ID)
                tSaveNV.Add("Descriptor", MyPrinterSupply.Descriptor)
                tSaveNV.Add("Percentage", MyPrinterSupply.Percentage)
                ' 0 from MyPrinterSupplyID means no matching row, so a new one is inserted.
                If lSupplyID = 0 Then
                    MyPrinterSupply.ID = modREST.RESTInsert("`lexmarkbackups`.`tblprintersupplies`", tSaveNV)
                    If MyPrinterSupply.ID > 0 Then SaveMyPrinterSupplies = True
                Else
                    SaveMyPrinterSupplies = (modValidate.MakeZeroIfNull(modREST.RESTUpdate("`lexmarkbackups`.`tblprintersupplies`", lSupplyID, tSaveNV, "ID"), "") = 1)
                End If
            Next
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "SaveMyPrinterSupplies", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Returns the ID of the supply row matching Descriptor and PrinterID, or 0 when there is none
    ''' or the query fails.
    ''' </summary>
    Public Function MyPrinterSupplyID(ByRef MyPrinterSupply As PrinterSupply_struc, PrinterID As Long) As Long
        MyPrinterSupplyID = 0
        Dim tDT As New DataTable
        Try
            Dim sSql As String = ""
            sSql = sSql & " Select ID "
            sSql = sSql & " from `lexmarkbackups`.`tblprintersupplies` "
            ' Uses the same escaping as LoadMyPrinter; PrinterID is numeric, so it is appended
            ' without quotes.
            sSql = sSql & " where Descriptor = '" & Replace(Replace(MyPrinterSupply.Descriptor, "\", "\\"), "'", "''") & "' AND tblPrinters_ID = " & PrinterID & " "
            sSql = sSql & "  "
            tDT = modREST.RESTBigGet(sSql)
            If tDT.Rows.Count > 0 Then
                ' When rows are duplicated, the last ID returned is kept.
                For I = 0 To tDT.Rows.Count - 1
                    MyPrinterSupplyID = modValidate.MakeZeroIfNull(tDT.Rows(I)("id").ToString, "")
                Next
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "LoadMyPrinter", ex.Message, Erl())
        Finally
            tDT.Dispose()
            tDT = Nothing
        End Try
    End Function
#End Region

#Region "Get Local Printers"
    ''' <summary>
    ''' Result slot that GetPrintersSug fills on the worker thread; every call shares this single
    ''' field.
    ''' </summary>
    Private sReturnedPrinters As String = "N/A"
    Public Function GetPrinters() As String
        GetPrinters = "N/A"
        Try
            ' Cleared before the thread starts, so a failed enumeration returns "" rather than an
            ' earlier result.
            sReturnedPrinters = ""
            Dim MyThread As New System.Threading.Thread(AddressOf GetPrintersSug)
            MyThread.Start()
            ' Pumps window messages until the worker ends, so the caller blocks but the UI still
            ' repaints.
            While MyThread.IsAlive
                My.Application.DoEvents()
            End While
            GetPrinters = sReturnedPrinters
            MyThread = Nothing
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "GetExternalIp", ex.Message, Erl())
        End Try
    End Function


    Public Sub GetPrintersSug()
        Try
            Dim Search As New System.Management.ManagementObjectSearcher("Select * from Win32_Printer")
            Dim Collection As System.Management.ManagementObjectCollection = Search.Get()
            Dim Result As String = ""
            For Each printer As System.Management.ManagementObject In Collection
                Debug.Print(printer("Name"))
                Result = Result & printer("Name")
                If printer("Default") Then Result = Result & " (Default)"
                Result = Result & "♥" & GetMyPrinterIP(printer("PortName")) & "♦"
            Next
            sReturnedPrinters = Result
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "GetPrinters", ex.Message, Erl())
        End Try
    End Sub
#End Region

#Region "Printer IP"
    ''' <summary>
    ''' When CountCharacter reports exactly three periods, the port is treated as a TCP/IP port
    ''' name; every other name goes through the WSD registry lookup.
    ''' </summary>
    Function GetMyPrinterIP(sPort As String) As String
        GetMyPrinterIP = ""
        Try
            If CountCharacter(sPort, "."c) = 3 Then
                GetMyPrinterIP = IpAddressFromPortName(sPort)
            Else
                GetMyPrinterIP = IpFromWsdPort(sPort)
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "GetMyPrinterIP", ex.Message, Erl())
        End Try
    End Function

    Function IpAddressFromPortName(sPort As String) As String
        IpAddressFromPortName = ""
        Try
            ' In the WQL string, backslashes and quotes are escaped with a backslash, unlike the
            ' doubled quotes used in the SQL above.
            Dim Search As New System.Management.ManagementObjectSearcher("Select * from Win32_TCPIPPrinterPort Where Name = '" & Replace(Replace(sPort, "\", "\\"), "'", "\'") & "'")
            Dim Collection As System.Management.ManagementObjectCollection = Search.Get()
            ' Keeps the HostAddress of the last matching port, or "" when no port matches.
            For Each printer As System.Management.ManagementObject In Collection
                IpAddressFromPortName = printer("HostAddress")
            Next
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "IpAddressFromPortName", ex.Message, Erl())
        End Try
    End Function


    Function IpFromWsdPort(sPort As String) As String
        IpFromWsdPort = ""
        Try
            ' Registry.GetValue gives Nothing for a missing key and "" for a missing value; VB
            ' compares both as equal to "", so either case goes straight to the fallback.
            Dim ContainerID As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Enum\SWD\PRINTENUM\" & sPort, "ContainerID", "")
            If ContainerID <> "" Then
                ' The braces are stripped so the GUID fits the urn:uuid: key name.
                ContainerID = ContainerID.Replace("{", "").Replace("}", "")
                IpFromWsdPort = ExtractIpFromLocationInformation("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Enum\SWD\DAFWSDProvider\urn:uuid:" & ContainerID)
            End If
            ' A second registry layout is tried when the first yields nothing.
            If IpFromWsdPort = "" Then IpFromWsdPort = GetIpFromWsdPortWin7(sPort)
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "GetIpFromWsdPort", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Reads a registry value, trying the key path first with and then without "urn:". For
    ''' LocationInformation it returns the host part of the stored URL; for any other value name it
    ''' returns the raw text.
    ''' </summary>
    Private Function ExtractIpFromLocationInformation(sKeyPath As String, Optional WhatToExtract As String = "LocationInformation") As String
        ExtractIpFromLocationInformation = ""
        Try
            Dim LocationInformation As String = My.Computer.Registry.GetValue(sKeyPath, WhatToExtract, "")
            If LocationInformation = "" Then LocationInformation = My.Computer.Registry.GetValue(sKeyPath.Replace("urn:", ""), WhatToExtract, "")
            If WhatToExtract = "LocationInformation" Then
                If LocationInformation <> "" Then
                    Dim iPosSlash1 As Integer = InStr(LocationInformation, "/") + 1
                    Dim sNext As String = Mid(LocationInformation, iPosSlash1 + 1)
                    Dim DelimiterChar As String = "/"
                    ' A port after the host means the host ends at ":"; otherwise it ends at the
                    ' next "/".
                    If sNext.Contains(":") Then DelimiterChar = ":" Else DelimiterChar = "/"
                    Dim iPosSlash2 As Integer = InStr(iPosSlash1 + 1, LocationInformation, DelimiterChar) - 1
                    ExtractIpFromLocationInformation = LocationInformation.Substring(iPosSlash1, iPosSlash2 - iPosSlash1)
                End If
            Else
                ExtractIpFromLocationInformation = LocationInformation
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "ExtractIpFromLocationInformation", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Reads LocationInformation from the printer bus enumerator key for this port and returns the
    ''' text between the "//" and the last colon.
    ''' </summary>
    Private Function GetIpFromWsdPortWin7(sPort As String) As String
        GetIpFromWsdPortWin7 = ""
        Try
            Dim LocationInformation As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\ControlSet001\Enum\PrinterBusEnumerator\UMB\2&2bdec6d5&0&" & sPort, "LocationInformation", "")
            If LocationInformation <> "" Then
                Dim iPosSlash1 As Integer = InStr(LocationInformation, "/") + 1
                Dim iPosSlash2 As Integer = InStrRev(LocationInformation, ":") - 1
                GetIpFromWsdPortWin7 = LocationInformation.Substring(iPosSlash1, iPosSlash2 - iPosSlash1)
            End If
        Catch ex As Exception
            modErrorHandling.WriteToErrorLog(msModuleName, "GetIpFromWsdPort", ex.Message, Erl())
        End Try
    End Function

#End Region


End Module
