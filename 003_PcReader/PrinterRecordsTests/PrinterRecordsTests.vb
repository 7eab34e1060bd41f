' modGetPrinters as a caller uses it: printer and supply rows kept in the CRM database through
' modREST and the CRM web service stand-in, checked in MariaDB directly; and modREST's own requests
' and conversions.
Public Class PrinterRecordsTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly db As StandInFixture

    Public Sub New(fixture As StandInFixture)
        db = fixture
    End Sub

    Private Shared Function NewPrinter() As modGetPrinters.Printer_struc
        Dim printer As New modGetPrinters.Printer_struc
        printer.SerialNumber = "TEST-" & Guid.NewGuid().ToString("N").Substring(0, 12)
        printer.IpAddress = "192.168.1.50"
        printer.Model = "Lexmark MS610"
        printer.SuppliesPage = "/cgi-bin/dynamic/printer/PrinterStatus.html"
        printer.UserName = "admin"
        printer.Password = "secret"
        printer.BrandName = "Lexmark"
        printer.Supplies = {Supply("Black Cartridge", 80), Supply("Imaging Unit", 55)}
        Return printer
    End Function

    Private Shared Function Supply(descriptor As String, percentage As Integer) As modGetPrinters.PrinterSupply_struc
        Dim result As New modGetPrinters.PrinterSupply_struc
        result.Descriptor = descriptor
        result.Percentage = percentage
        Return result
    End Function

    Private Function PrinterRows(serial As String) As List(Of Object())
        Return db.Query("SELECT ID, tblGroups_ID, SiteName, Model, IpAddress, FromCanaMon FROM lexmarkbackups.tblprinters WHERE SerialNumber = @p0", serial)
    End Function

    Private Function SupplyRows(printerID As Long) As List(Of Object())
        Return db.Query("SELECT Descriptor, Percentage FROM lexmarkbackups.tblprintersupplies WHERE tblPrinters_ID = @p0 ORDER BY Descriptor", printerID)
    End Function

    <Fact>
    Public Sub LoadMyPrinter_UnknownSerial_InsertsPrinterAndSupplies()
        Dim printer = NewPrinter()

        Assert.True(modGetPrinters.LoadMyPrinter(printer))

        Assert.True(printer.ID > 0)
        Dim rows = PrinterRows(printer.SerialNumber)
        Assert.Single(rows)
        Assert.Equal(printer.ID, CLng(rows(0)(0)))
        Assert.Equal(9, CInt(rows(0)(1)))
        Assert.Equal(printer.SiteName, rows(0)(2).ToString())
        Assert.Equal("Lexmark MS610", rows(0)(3).ToString())
        Assert.Equal("192.168.1.50", rows(0)(4).ToString())
        Assert.Equal(1, CInt(rows(0)(5)))
        Dim supplies = SupplyRows(printer.ID)
        Assert.Equal(2, supplies.Count)
        Assert.Equal({"Black Cartridge", "80"}, {supplies(0)(0).ToString(), supplies(0)(1).ToString()})
        Assert.Equal({"Imaging Unit", "55"}, {supplies(1)(0).ToString(), supplies(1)(1).ToString()})
    End Sub

    <Fact>
    Public Sub LoadMyPrinter_KnownSerial_LoadsIdGroupAndSite()
        Dim serial = NewPrinter().SerialNumber
        db.Query("INSERT INTO lexmarkbackups.tblprinters (SerialNumber, tblGroups_ID, SiteName, Model) VALUES (@p0, 4, 'Front Office', 'Lexmark CX725')", serial)
        Dim id = CLng(PrinterRows(serial)(0)(0))
        Dim printer As New modGetPrinters.Printer_struc
        printer.SerialNumber = serial

        Assert.True(modGetPrinters.LoadMyPrinter(printer))

        Assert.Equal(id, printer.ID)
        Assert.Equal(4L, printer.tblGroups_ID)
        Assert.Equal("Front Office", printer.SiteName)
        Assert.Single(PrinterRows(serial))
        Assert.Empty(SupplyRows(id))
    End Sub

    <Fact>
    Public Sub SaveMyPrinter_AfterLoad_UpdatesPrinterAndSupplyInsteadOfInserting()
        Dim printer = NewPrinter()
        Assert.True(modGetPrinters.LoadMyPrinter(printer))
        Dim id = printer.ID

        Dim again As New modGetPrinters.Printer_struc
        again.SerialNumber = printer.SerialNumber
        Assert.True(modGetPrinters.LoadMyPrinter(again))
        Assert.Equal(id, again.ID)
        again.IpAddress = "192.168.1.77"
        again.Model = "Lexmark MS621"
        again.LastMessage = "Toner low"
        again.SuppliesPage = printer.SuppliesPage
        again.UserName = printer.UserName
        again.Password = printer.Password
        again.BrandName = printer.BrandName
        again.Supplies = {Supply("Black Cartridge", 80), Supply("Imaging Unit", 20)}

        Assert.True(modGetPrinters.SaveMyPrinter(again))

        Assert.Equal(id, again.ID)
        Dim rows = PrinterRows(printer.SerialNumber)
        Assert.Single(rows)
        Assert.Equal("Lexmark MS621", rows(0)(3).ToString())
        Assert.Equal("192.168.1.77", rows(0)(4).ToString())
        Dim supplies = SupplyRows(id)
        Assert.Equal(2, supplies.Count)
        Assert.Equal("80", supplies(0)(1).ToString())
        Assert.Equal("20", supplies(1)(1).ToString())
    End Sub

    <Fact>
    Public Sub RESTUpdateFromStatement_RunsItAsWritten_UploadMyFile_HandsBackTheAnswer()
        Dim printer = NewPrinter()
        Assert.True(modGetPrinters.LoadMyPrinter(printer))
        Assert.Equal("1", modREST.RESTUpdateFromStatement("UPDATE lexmarkbackups.tblprinters SET Model = 'Lexmark MS621' WHERE ID = " & printer.ID))
        Assert.Equal("Lexmark MS621", PrinterRows(printer.SerialNumber)(0)(3).ToString())

        Dim response As String = ""
        Dim upload As String = IO.Path.GetTempFileName()
        Try
            modREST.UploadMyFile(upload, modREST.gsWebServicePath & "check.php", response)
        Finally
            IO.File.Delete(upload)
        End Try
        Assert.Equal("2", response)
    End Sub

    <Fact>
    Public Sub DataTableToText_KeepsEveryColumn_RESTGetToDataTable_ReadsTheGivenAddress()
        Dim table As New Data.DataTable
        table.Columns.Add("ID")
        table.Columns.Add("Model")
        table.Rows.Add("1", "Lexmark MS610")
        table.Rows.Add("2", "Lexmark CX725")
        Assert.Equal("1^%^%Lexmark MS610^^%^2^%^%Lexmark CX725", modREST.DataTableToText(table))

        Dim json As String = IO.Path.GetTempFileName()
        Try
            ' A failed request leaves the protocol of the later ones to the system.
            Assert.Equal(0, modREST.RESTGetToDataTable(New Uri(json & ".missing").AbsoluteUri).Rows.Count)
            IO.File.WriteAllText(json, "[{""id"":""1"",""site"":""Front Office, 2nd [East]""},{""id"":""2"",""site"":""Store""}]")
            Dim read As Data.DataTable = modREST.RESTGetToDataTable(New Uri(json).AbsoluteUri)
            Assert.Equal(Net.SecurityProtocolType.SystemDefault, Net.ServicePointManager.SecurityProtocol)
            Assert.Equal({"1", "Front Office, 2nd [East]", "2", "Store"}, read.Rows.Cast(Of Data.DataRow).SelectMany(Function(r) r.ItemArray).Select(Function(o) o.ToString()).ToArray())
        Finally
            IO.File.Delete(json)
        End Try
    End Sub
End Class
