Imports System.Collections.Specialized
Imports System.IO

''' <summary>
''' Reads and writes workstation records in the gr_stations table, and links each station to an
''' account through the gr_stations_accounts_c table, all through the RESTBigGet, RESTInsert and
''' RESTUpdate helpers. ReadStation fills a Station_struc and then calls ReadAssociatedAccount with
''' the ID it found. InsertNewStation or UpdateStation send the structure back.
''' InsertOrUpdateAssociatedAccount keeps the account link in step, creating the link row only when
''' GetStationToAccountRelationID finds none. The module also compares the first tblVersion row with
''' the running assembly version, and it downloads an installer and starts it only after
''' WinVerifyTrust accepts its signature.
''' </summary>
Module modSugar
    ''' <summary>
    ''' Passed as the first argument to every WriteToErrorLog call here, so each log entry names
    ''' this module.
    ''' </summary>
    Private msModuleName As String = "modSugar"

    ''' <summary>
    ''' Holds one gr_stations row plus the account link fields. Most members are String because they
    ''' are filled from DataRow values through ToString. The Integer members rely on implicit
    ''' conversion when read and when written.
    ''' </summary>
    Public Structure Station_struc
        Public ID As String
        Public sName As String
        Public date_entered As String
        Public date_modified As String
        Public modified_user_id As String
        Public created_by As String
        Public description As String
        Public deleted As Integer
        Public assigned_user_id As String
        Public operating_system As String
        Public os_version As String
        Public system_type As String
        Public up_time_in_seconds As String
        Public external_ip As String
        Public internal_ip As String
        Public isp_name As String
        Public isp_city As String
        Public internet_speed As String
        Public computer_name As String
        Public computer_model As String
        Public manufacturer As String
        Public cpu_name As String
        Public cpu_identifier As String
        Public cpu_speed As String
        Public windows_key As String
        Public office_version As String
        Public office_key As String
        Public anydesk_id As String
        Public anydesk_name As String
        Public anydesk_version As String
        Public station_local_id As String
        Public up_time As String
        Public total_memory As String
        Public free_memory As String
        Public hard_drives As String
        Public services_monitor As String
        Public config_service_monitor As Integer
        Public config_services_to_monitor As String
        Public config_services_interval As Integer
        Public config_hd_find_drives_auto As Integer
        Public config_hard_drives As String
        Public config_hd_auto_clear As String
        Public config_friendly_name As String
        Public config_anydesk_auto_update As Integer
        Public config_report_to_server_every As String
        Public printers As String
        Public process_monitor As String
        Public config_process_monitor As String
        Public config_raldanex_read As Integer
        Public config_raldanex_url As String
        Public config_raldanex_user As String
        Public config_raldanex_password As String
        Public config_raldanex_version As Integer
        Public raldanex_last_read As String
        Public raldanex_result As String
        Public send_to_station As Integer
        Public always_on As Integer
        Public active_sessions As String

        ''' <summary>
        ''' These four fields are not gr_stations columns. The three Assoiciat* fields come from the
        ''' link-table join in ReadAssociatedAccount, and account_id_c is read from the station row
        ''' itself.
        ''' </summary>
        Public AssoiciationID As String
        Public AssoiciatedAccountID As String
        Public AssoiciatedAccountName As String
        Public account_id_c As String
    End Structure

    ''' <summary>
    ''' Returns True only when at least one row matches. Station_struc is a value type, so ByRef is
    ''' what lets the filled fields reach the caller's copy. The caller must set ID, or
    ''' station_local_id when GetByLocalID is True, before calling.
    ''' </summary>
    Public Function ReadStation(ByRef MyStructure As Station_struc, Optional GetByLocalID As Boolean = False) As Boolean
        ReadStation = False
        Dim dt As New DataTable
        Try
            Dim sSql As String = ""

            sSql += " Select * "
            sSql += " from `sugarcrm`.`gr_stations` "
            ' Only the key field that is chosen is used in the WHERE clause. SqlEscape turns a
            ' Nothing key into '', which then matches only rows with an empty key.
            If GetByLocalID Then
                sSql += " where station_local_id = '" & SqlEscape(MyStructure.station_local_id) & "' "
            Else
                sSql += " where id = '" & SqlEscape(MyStructure.ID) & "' "
            End If

            dt = RESTBigGet(sSql)
            If dt.Rows.Count > 0 Then
                ' Every matching row is copied in turn, so when several rows match, the fields
                ' keep the values of the last one.
                For i As Integer = 0 To dt.Rows.Count - 1
                    MyStructure.active_sessions = dt.Rows(i)("active_sessions").ToString
                    ' Assigning a String to an Integer field uses implicit conversion: "1" becomes
                    ' 1, but an empty column gives "" and throws. The Catch below then returns
                    ' False with the fields set above this point already changed.
                    MyStructure.always_on = dt.Rows(i)("always_on").ToString
                    MyStructure.account_id_c = dt.Rows(i)("account_id_c").ToString
                    MyStructure.anydesk_id = dt.Rows(i)("anydesk_id").ToString
                    MyStructure.anydesk_name = dt.Rows(i)("anydesk_name").ToString
                    MyStructure.anydesk_version = dt.Rows(i)("anydesk_version").ToString
                    MyStructure.assigned_user_id = dt.Rows(i)("assigned_user_id").ToString
                    MyStructure.computer_model = dt.Rows(i)("computer_model").ToString
                    MyStructure.computer_name = dt.Rows(i)("computer_name").ToString
                    MyStructure.config_anydesk_auto_update = dt.Rows(i)("config_anydesk_auto_update").ToString
                    MyStructure.config_friendly_name = dt.Rows(i)("config_friendly_name").ToString
                    MyStructure.config_hard_drives = dt.Rows(i)("config_hard_drives").ToString
                    MyStructure.config_hd_auto_clear = dt.Rows(i)("config_hd_auto_clear").ToString
                    MyStructure.config_hd_find_drives_auto = dt.Rows(i)("config_hd_find_drives_auto").ToString
                    MyStructure.config_raldanex_read = dt.Rows(i)("config_raldanex_read").ToString
                    MyStructure.config_raldanex_url = dt.Rows(i)("config_raldanex_url").ToString
                    MyStructure.config_raldanex_user = dt.Rows(i)("config_raldanex_user").ToString
                    MyStructure.config_raldanex_password = dt.Rows(i)("config_raldanex_password").ToString
                    MyStructure.config_raldanex_version = dt.Rows(i)("config_raldanex_version").ToString
                    MyStructure.config_services_to_monitor = dt.Rows(i)("config_services_to_monitor").ToString
                    MyStructure.process_monitor = dt.Rows(i)("process_monitor").ToString
                    MyStructure.config_process_monitor = dt.Rows(i)("config_process_monitor").ToString
                    MyStructure.config_report_to_server_every = dt.Rows(i)("config_report_to_server_every").ToString
                    MyStructure.cpu_identifier = dt.Rows(i)("cpu_identifier").ToString
                    MyStructure.cpu_name = dt.Rows(i)("cpu_name").ToString
                    MyStructure.cpu_speed = dt.Rows(i)("cpu_speed").ToString
                    MyStructure.created_by = dt.Rows(i)("created_by").ToString
                    MyStructure.description = dt.Rows(i)("description").ToString
                    MyStructure.date_entered = dt.Rows(i)("date_entered").ToString
                    MyStructure.date_modified = dt.Rows(i)("date_modified").ToString
                    MyStructure.deleted = dt.Rows(i)("deleted").ToString
                    MyStructure.description = dt.Rows(i)("description").ToString
                    MyStructure.external_ip = dt.Rows(i)("external_ip").ToString
                    MyStructure.free_memory = dt.Rows(i)("free_memory").ToString
                    MyStructure.hard_drives = dt.Rows(i)("hard_drives").ToString
                    ' ID is overwritten from the row. A lookup by station_local_id therefore also
                    ' gives the caller the server ID that UpdateStation and ReadAssociatedAccount
                    ' key on.
                    MyStructure.ID = dt.Rows(i)("id").ToString
                    MyStructure.internal_ip = dt.Rows(i)("internal_ip").ToString
                    MyStructure.isp_city = dt.Rows(i)("isp_city").ToString
                    MyStructure.isp_name = dt.Rows(i)("isp_name").ToString
                    MyStructure.station_local_id = dt.Rows(i)("station_local_id").ToString
                    MyStructure.manufacturer = dt.Rows(i)("manufacturer").ToString
                    MyStructure.modified_user_id = dt.Rows(i)("modified_user_id").ToString
                    MyStructure.office_key = dt.Rows(i)("office_key").ToString
                    MyStructure.office_version = dt.Rows(i)("office_version").ToString
                    MyStructure.operating_system = dt.Rows(i)("operating_system").ToString
                    MyStructure.os_version = dt.Rows(i)("os_version").ToString
                    MyStructure.sName = dt.Rows(i)("Name").ToString
                    MyStructure.station_local_id = dt.Rows(i)("station_local_id").ToString
                    MyStructure.system_type = dt.Rows(i)("system_type").ToString
                    MyStructure.total_memory = dt.Rows(i)("total_memory").ToString
                    MyStructure.up_time = dt.Rows(i)("up_time").ToString
                    MyStructure.up_time_in_seconds = dt.Rows(i)("up_time_in_seconds").ToString
                    MyStructure.windows_key = dt.Rows(i)("windows_key").ToString
                    ' Unlike the other Integer fields, this value goes through MakeZeroIfNull and
                    ' an explicit CInt.
                    MyStructure.send_to_station = CInt(MakeZeroIfNull(dt.Rows(i)("send_to_station").ToString, ""))
                Next
                ' Runs after the loop so the ID set from the row is the key. Its return value is
                ' ignored, so a station with no account link still makes ReadStation return True.
                ReadAssociatedAccount(MyStructure)
                ReadStation = True
            End If
        Catch ex As Exception
            ' Any failure, including a conversion error above, is logged here and leaves the
            ' result False.
            WriteToErrorLog(msModuleName, "ReadStation", ex.Message, Erl())
        Finally
            ' Runs on every path, so the DataTable from RESTBigGet is disposed even when reading
            ' throws.
            dt.Dispose()
            dt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Joins accounts to the link table and keeps only links with deleted = 0 for MyStructure.ID.
    ''' It returns True when at least one link is found, and the last row wins. When no row is
    ''' found, the three fields keep whatever values they already had.
    ''' </summary>
    Public Function ReadAssociatedAccount(ByRef MyStructure As Station_struc) As Boolean
        ReadAssociatedAccount = False
        Dim dt As New DataTable
        Try
            Dim sSql As String = ""

            sSql += " SELECT `accounts`.`name` AS `AccountName`, `gr_stations_accounts_c`.`gr_stations_accountsaccounts_ida` AS `AccountID`, `gr_stations_accounts_c`.`id` AS `AssociationID` "
            sSql += " FROM `sugarcrm`.`accounts` "
            sSql += " INNER JOIN `sugarcrm`.`gr_stations_accounts_c` ON (`accounts`.`id` = `gr_stations_accounts_c`.`gr_stations_accountsaccounts_ida`) "
            sSql += " WHERE (`gr_stations_accounts_c`.`gr_stations_accountsgr_stations_idb` = '" & SqlEscape(MyStructure.ID) & "' AND `gr_stations_accounts_c`.`deleted` =0); "

            dt = RESTBigGet(sSql)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    MyStructure.AssoiciationID = dt.Rows(i)("AssociationID").ToString
                    MyStructure.AssoiciatedAccountID = dt.Rows(i)("AccountID").ToString
                    MyStructure.AssoiciatedAccountName = dt.Rows(i)("AccountName").ToString
                Next
                ReadAssociatedAccount = True
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadStation", ex.Message, Erl())
        Finally
            dt.Dispose()
            dt = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the account name for the given id. It returns "" when no row matches or when the
    ''' query throws. The ByRef id is only read.
    ''' </summary>
    Public Function GetAccountNameFromID(ByRef id As String) As String
        Dim dt As New DataTable
        Dim sName As String = ""
        Try
            Dim sSql As String = ""

            sSql += " SELECT `accounts`.`name` AS `AccountName` "
            sSql += " FROM `sugarcrm`.`accounts` "
            sSql += " WHERE (`id` = '" & SqlEscape(id) & "'); "

            dt = RESTBigGet(sSql)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    sName = dt.Rows(i)("AccountName").ToString
                Next
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetAccountNameFromID", ex.Message, Erl())
        Finally
            dt.Dispose()
            dt = Nothing
        End Try

        Return sName
    End Function
    ''' <summary>
    ''' Writes the link-row id into ReturnID and returns True when a link row exists for StationID.
    ''' Unlike ReadAssociatedAccount, this query has no deleted filter. With several rows, the last
    ''' id is kept.
    ''' </summary>
    Public Function GetStationToAccountRelationID(ByVal StationID As String, ByRef ReturnID As String) As Boolean
        GetStationToAccountRelationID = False
        Dim dt As New DataTable
        Try
            ' When RESTCheck reports False, no query runs, the result stays False and ReturnID
            ' keeps the value passed in.
            If RESTCheck() Then
                Dim sSql As String = ""

                sSql += " SELECT `id`   "
                sSql += " FROM `sugarcrm`.`gr_stations_accounts_c` "
                sSql += " WHERE (`gr_stations_accountsgr_stations_idb` = '" & SqlEscape(StationID) & "' ); "

                dt = RESTBigGet(sSql)
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        ReturnID = dt.Rows(i)("id").ToString
                        GetStationToAccountRelationID = True
                    Next
                End If

            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetRelationID", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Ensures one link row joins MyStructure.ID to AssoiciatedAccountID. It reuses the known link
    ''' id, then one found by lookup, and otherwise creates a new id and inserts. It returns True on
    ''' a successful write, or when there is no account to link.
    ''' </summary>
    Public Function InsertOrUpdateAssociatedAccount(ByRef MyStructure As Station_struc) As Boolean
        InsertOrUpdateAssociatedAccount = False
        Try
            ' In VB, Nothing = "" is True, so a structure that never had an account set also takes
            ' this early success exit without touching the database.
            If MyStructure.AssoiciatedAccountID = "" Then
                InsertOrUpdateAssociatedAccount = True
                Exit Try
            End If
            Dim bNewRecord As Boolean = False
            If MyStructure.AssoiciationID Is Nothing Or MyStructure.AssoiciationID = "" Then
                ' The field is passed ByRef, so a found link id is written straight into
                ' MyStructure. When the lookup finds nothing or RESTCheck fails, the field stays
                ' empty and the test below creates a new id.
                GetStationToAccountRelationID(MyStructure.ID, MyStructure.AssoiciationID)
                If MyStructure.AssoiciationID = "" Then
                    ' A new id is generated only here. bNewRecord then sends the values to
                    ' RESTInsert instead of RESTUpdate.
                    MyStructure.AssoiciationID = GenerateSugarID()
                    bNewRecord = True
                End If
            End If

            Dim AssociationValues As New NameValueCollection
            ' The timestamp is taken in UTC and formatted as text, for example 2024-01-05
            ' 14:03:09.
            AssociationValues.Add("date_modified", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))
            AssociationValues.Add("gr_stations_accountsgr_stations_idb", MyStructure.ID)
            AssociationValues.Add("gr_stations_accountsaccounts_ida", MyStructure.AssoiciatedAccountID)

            ' Only an insert supplies id and deleted. An update changes just the date, the station
            ' id and the account id of the existing row.
            If bNewRecord Then
                AssociationValues.Add("id", MyStructure.AssoiciationID)
                AssociationValues.Add("deleted", 0)
                ' This code counts a 0 from RESTInsert as success, while a 1 from RESTUpdate
                ' counts as success for updates.
                InsertOrUpdateAssociatedAccount = (MakeZeroIfNull(RESTInsert("`sugarcrm`.`gr_stations_accounts_c`", AssociationValues), "") = 0)
            Else
                InsertOrUpdateAssociatedAccount = (MakeZeroIfNull(RESTUpdate("`sugarcrm`.`gr_stations_accounts_c`", MyStructure.AssoiciationID, AssociationValues, "ID"), "") = 1)
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InsertOrUpdateAssociatedAccount", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Always generates a fresh ID, which replaces any ID already in the structure. The ByRef
    ''' caller gets the new ID even when the insert fails. It returns True when RESTInsert yields 0.
    ''' </summary>
    Public Function InsertNewStation(ByRef MyStructure As Station_struc) As Boolean
        InsertNewStation = False
        Try
            MyStructure.ID = GenerateSugarID()
            Dim StationVAlues As New NameValueCollection
            StationVAlues.Add("id", MyStructure.ID)
            StationVAlues.Add("name", MyStructure.sName)
            StationVAlues.Add("date_modified", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))
            ' New rows start with deleted 0, and modified_user_id and created_by are both set to
            ' 1.
            StationVAlues.Add("deleted", 0)
            StationVAlues.Add("modified_user_id", 1)
            StationVAlues.Add("date_entered", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))
            StationVAlues.Add("created_by", 1)
            StationVAlues.Add("active_sessions", MyStructure.active_sessions)
            StationVAlues.Add("always_on", MyStructure.always_on)
            StationVAlues.Add("anydesk_id", MyStructure.anydesk_id)
            StationVAlues.Add("anydesk_name", MyStructure.anydesk_name)
            StationVAlues.Add("computer_model", MyStructure.computer_model)
            StationVAlues.Add("computer_name", MyStructure.computer_name)
            ' Integer members such as this one are converted to their decimal text by
            ' NameValueCollection.Add(String, String), so 1 is sent as "1".
            StationVAlues.Add("config_anydesk_auto_update", MyStructure.config_anydesk_auto_update)
            StationVAlues.Add("config_hard_drives", MyStructure.config_hard_drives)
            StationVAlues.Add("config_hd_auto_clear", MyStructure.config_hd_auto_clear)
            StationVAlues.Add("config_hd_find_drives_auto", MyStructure.config_hd_find_drives_auto)
            StationVAlues.Add("config_process_monitor", MyStructure.config_process_monitor)
            StationVAlues.Add("process_monitor", MyStructure.process_monitor)
            StationVAlues.Add("printers", MyStructure.printers)
            StationVAlues.Add("config_services_to_monitor", MyStructure.config_services_to_monitor)
            StationVAlues.Add("config_services_interval", MyStructure.config_services_interval)
            StationVAlues.Add("services_monitor", MyStructure.services_monitor)

            StationVAlues.Add("config_raldanex_read", MyStructure.config_raldanex_read)
            StationVAlues.Add("config_raldanex_url", MyStructure.config_raldanex_url)
            StationVAlues.Add("config_raldanex_user", MyStructure.config_raldanex_user)
            StationVAlues.Add("config_raldanex_password", MyStructure.config_raldanex_password)
            StationVAlues.Add("config_raldanex_version", MyStructure.config_raldanex_version)

            StationVAlues.Add("config_report_to_server_every", MyStructure.config_report_to_server_every)
            StationVAlues.Add("cpu_identifier", MyStructure.cpu_identifier)
            StationVAlues.Add("cpu_name", MyStructure.cpu_name)
            StationVAlues.Add("cpu_speed", MyStructure.cpu_speed)
            StationVAlues.Add("description", MyStructure.description)
            StationVAlues.Add("external_ip", MyStructure.external_ip)
            StationVAlues.Add("free_memory", MyStructure.free_memory)
            StationVAlues.Add("hard_drives", MyStructure.hard_drives)

            ' The raldanex result and last-read values come only from the caller. ReadStation
            ' never fills them, so a structure that has only been read sends them empty.
            StationVAlues.Add("raldanex_result", MyStructure.raldanex_result)
            StationVAlues.Add("raldanex_last_read", MyStructure.raldanex_last_read)


            StationVAlues.Add("internal_ip", MyStructure.internal_ip)
            StationVAlues.Add("isp_city", MyStructure.isp_city)
            StationVAlues.Add("isp_name", MyStructure.isp_name)
            StationVAlues.Add("internet_speed", MyStructure.internet_speed)

            StationVAlues.Add("station_local_id", MyStructure.station_local_id)

            StationVAlues.Add("manufacturer", MyStructure.manufacturer)
            StationVAlues.Add("office_key", MyStructure.office_key)
            StationVAlues.Add("office_version", MyStructure.office_version)
            StationVAlues.Add("operating_system", MyStructure.operating_system)
            StationVAlues.Add("os_version", MyStructure.os_version)
            StationVAlues.Add("system_type", MyStructure.system_type)
            StationVAlues.Add("total_memory", MyStructure.total_memory)
            StationVAlues.Add("up_time", MyStructure.up_time)
            StationVAlues.Add("up_time_in_seconds", MyStructure.up_time_in_seconds)
            StationVAlues.Add("windows_key", MyStructure.windows_key)
            ' Records the assembly version of the running program. monitor_this_station is sent
            ' only on insert, so updates leave the stored value unchanged.
            StationVAlues.Add("running_version", My.Application.Info.Version.ToString)
            StationVAlues.Add("monitor_this_station", 1)

            ' The location comes from the global gsLocation, not from the structure.
            StationVAlues.Add("location", gsLocation)
            StationVAlues.Add("last_checked_in", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))

            InsertNewStation = (MakeZeroIfNull(RESTInsert("`sugarcrm`.`gr_stations`", StationVAlues), "") = 0)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InsertNewStation", ex.Message, Erl())
        End Try
    End Function


    ''' <summary>
    ''' Sends the same columns as InsertNewStation except id, date_entered, created_by and
    ''' monitor_this_station, keyed on MyStructure.ID, which must already be set, for example by
    ''' ReadStation. It returns True when RESTUpdate yields 1.
    ''' </summary>
    Public Function UpdateStation(ByRef MyStructure As Station_struc) As Boolean
        UpdateStation = False
        Try
            Dim StationVAlues As New NameValueCollection
            StationVAlues.Add("name", MyStructure.sName)
            StationVAlues.Add("date_modified", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))
            ' Each update writes deleted back to 0 and modified_user_id to 1, so an update also
            ' brings back a row marked deleted.
            StationVAlues.Add("deleted", 0)
            StationVAlues.Add("modified_user_id", 1)
            StationVAlues.Add("active_sessions", MyStructure.active_sessions)
            StationVAlues.Add("always_on", MyStructure.always_on)
            StationVAlues.Add("anydesk_id", MyStructure.anydesk_id)
            StationVAlues.Add("anydesk_name", MyStructure.anydesk_name)
            StationVAlues.Add("computer_model", MyStructure.computer_model)
            StationVAlues.Add("computer_name", MyStructure.computer_name)
            StationVAlues.Add("config_anydesk_auto_update", MyStructure.config_anydesk_auto_update)
            StationVAlues.Add("config_process_monitor", MyStructure.config_process_monitor)
            StationVAlues.Add("process_monitor", MyStructure.process_monitor)
            StationVAlues.Add("printers", MyStructure.printers)

            StationVAlues.Add("config_services_to_monitor", MyStructure.config_services_to_monitor)
            StationVAlues.Add("config_services_interval", MyStructure.config_services_interval)
            StationVAlues.Add("services_monitor", MyStructure.services_monitor)

            StationVAlues.Add("config_raldanex_read", MyStructure.config_raldanex_read)
            StationVAlues.Add("config_raldanex_url", MyStructure.config_raldanex_url)
            StationVAlues.Add("config_raldanex_user", MyStructure.config_raldanex_user)
            StationVAlues.Add("config_raldanex_password", MyStructure.config_raldanex_password)
            StationVAlues.Add("config_raldanex_version", MyStructure.config_raldanex_version)


            StationVAlues.Add("config_hard_drives", MyStructure.config_hard_drives)
            StationVAlues.Add("config_hd_auto_clear", MyStructure.config_hd_auto_clear)
            StationVAlues.Add("config_hd_find_drives_auto", MyStructure.config_hd_find_drives_auto)

            StationVAlues.Add("config_report_to_server_every", MyStructure.config_report_to_server_every)
            StationVAlues.Add("cpu_identifier", MyStructure.cpu_identifier)
            StationVAlues.Add("cpu_name", MyStructure.cpu_name)
            StationVAlues.Add("cpu_speed", MyStructure.cpu_speed)
            StationVAlues.Add("description", MyStructure.description)
            StationVAlues.Add("external_ip", MyStructure.external_ip)
            StationVAlues.Add("free_memory", MyStructure.free_memory)
            StationVAlues.Add("hard_drives", MyStructure.hard_drives)

            StationVAlues.Add("raldanex_result", MyStructure.raldanex_result)
            StationVAlues.Add("raldanex_last_read", MyStructure.raldanex_last_read)


            StationVAlues.Add("internal_ip", MyStructure.internal_ip)
            StationVAlues.Add("isp_city", MyStructure.isp_city)
            StationVAlues.Add("isp_name", MyStructure.isp_name)
            StationVAlues.Add("internet_speed", MyStructure.internet_speed)

            StationVAlues.Add("station_local_id", MyStructure.station_local_id)

            StationVAlues.Add("manufacturer", MyStructure.manufacturer)
            StationVAlues.Add("office_key", MyStructure.office_key)
            StationVAlues.Add("office_version", MyStructure.office_version)
            StationVAlues.Add("operating_system", MyStructure.operating_system)
            StationVAlues.Add("os_version", MyStructure.os_version)
            StationVAlues.Add("system_type", MyStructure.system_type)
            StationVAlues.Add("total_memory", MyStructure.total_memory)
            StationVAlues.Add("up_time", MyStructure.up_time)
            StationVAlues.Add("up_time_in_seconds", MyStructure.up_time_in_seconds)
            StationVAlues.Add("windows_key", MyStructure.windows_key)
            StationVAlues.Add("running_version", My.Application.Info.Version.ToString)

            StationVAlues.Add("location", gsLocation)
            StationVAlues.Add("last_checked_in", Format(DateTime.UtcNow, "yyyy-MM-dd HH:mm:ss"))

            ' The row is chosen by matching MyStructure.ID against the column named "ID".
            UpdateStation = (MakeZeroIfNull(RESTUpdate("`sugarcrm`.`gr_stations`", MyStructure.ID, StationVAlues, "ID"), "") = 1)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InsertNewStation", ex.Message, Erl())
        End Try
    End Function

    ''' <summary>
    ''' Writes one column of one station row, converting oValue with ToString. An oValue of Nothing
    ''' throws, is logged, and gives False. Success means RESTUpdate yields 1.
    ''' </summary>
    Public Function UpdateStationField(ByVal sID As String, sFieldName As String, oValue As Object) As Boolean
        UpdateStationField = False
        Try
            Dim StationVAlues As New NameValueCollection

            StationVAlues.Add(sFieldName, oValue.ToString)

            UpdateStationField = (MakeZeroIfNull(RESTUpdate("`sugarcrm`.`gr_stations`", sID, StationVAlues, "ID"), "") = 1)
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "InsertNewStation", ex.Message, Erl())
        End Try
    End Function

    Public Function ThereIsNewVersion_old1() As Boolean
        ThereIsNewVersion_old1 = False


        'So there is new version when latestmajor>currentversion
        'Or latestminor > currentminor 
        'or 
        'Latest major = current major
        'Latest minor = current minor
        'Latest build> currentbuild
        'or
        'Latest major = current major
        'Latest minor = current minor
        'Latest build = currentbuild
        'Latest revision> currentrevision


        Dim dt As New DataTable
        Try
            dt = RESTBigGet("Select * FROM tblVersion")
            If dt.Rows.Count > 0 Then
                Dim myLatestMajor As Integer
                Dim myLatestMinor As Integer
                Dim myLatestBuild As Integer
                Dim myLatestRevision As Integer

                ' Exit For stops after the first row, so any later rows in tblVersion are ignored.
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Each column passes through MakeZeroIfNull before CInt.
                    myLatestMajor = CInt(MakeZeroIfNull(dt.Rows(i)("LatestMajor"), ""))
                    myLatestMinor = CInt(MakeZeroIfNull(dt.Rows(i)("LatestMinor"), ""))
                    myLatestBuild = CInt(MakeZeroIfNull(dt.Rows(i)("LatestBuild"), ""))
                    myLatestRevision = CInt(MakeZeroIfNull(dt.Rows(i)("LatestRevision"), ""))
                    Exit For
                Next
                If myLatestMajor > My.Application.Info.Version.Major Then
                    Return True
                ElseIf myLatestMajor < My.Application.Info.Version.Major Then
                    Exit Function
                Else
                    If myLatestMinor > My.Application.Info.Version.Minor Then
                        Return True
                    ElseIf myLatestMinor < My.Application.Info.Version.Minor Then
                        Exit Function
                    Else
                        If myLatestBuild > My.Application.Info.Version.Build Then
                            Return True
                        ElseIf myLatestBuild < My.Application.Info.Version.Build Then
                            Exit Function
                        Else
                            If myLatestRevision > My.Application.Info.Version.Revision Then
                                Return True
                            ElseIf myLatestRevision < My.Application.Info.Version.Revision Then
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ThereIsNewVersion", ex.Message, Erl())
        Finally
            dt.Dispose()
            dt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deletes any earlier download, fetches gsNewVersionToDownload to a fixed path under
    ''' C:\Zaldatia\Temp and waits one second. It starts the file only if the file exists and
    ''' FileHasTrustedSignature accepts it. End then stops this program at once. When the check
    ''' fails, the file stays on disk and the Sub simply returns.
    ''' </summary>
    Public Sub DownloadAndRunUpdate()
        ' The numeric labels on the statements below are what Erl() in the Catch reports, so a
        ' logged error shows which step failed.
        Try

            'create temp folder underneath main C:\zaldatia folder in case installer is killed, it can be removed easy, and will not bother fileserver permanently
10:         Dim MyDownloader As New System.Net.WebClient
20:         System.IO.Directory.CreateDirectory("C:\Zaldatia\Temp")
30:         Dim sDestinationFile As String = "C:\Zaldatia\Temp\SugarMonUpdate.exe"
40:         If File.Exists(sDestinationFile) Then
50:             File.Delete(sDestinationFile)
60:
            End If
70:         MyDownloader.DownloadFile(gsNewVersionToDownload, sDestinationFile)
80:         Wait(1)
90:         Dim myInfo As New System.IO.FileInfo(sDestinationFile)
100:        If myInfo.Exists AndAlso FileHasTrustedSignature(myInfo.FullName) Then
110:            System.Diagnostics.Process.Start(myInfo.FullName)
120:            End
            End If
        Catch ex As Exception
            ' Download, delete and start errors are all logged here. The Finally block is empty.
            WriteToErrorLog(msModuleName, "DownloadAndRunUpdate", ex.Message, Erl())
        Finally
        End Try
    End Sub

    ' Windows' Authenticode check (wintrust.dll): WinVerifyTrust with WINTRUST_ACTION_GENERIC_VERIFY_V2,
    ' no user interface, the file given by its path.
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Private Structure WINTRUST_FILE_INFO
        ''' <summary>
        ''' cbStruct must hold the marshaled size, which FileHasTrustedSignature sets. hFile and
        ''' pgKnownSubject stay zero, so the file is identified only by the path.
        ''' </summary>
        Dim cbStruct As Integer
        Dim pcwszFilePath As String
        Dim hFile As IntPtr
        Dim pgKnownSubject As IntPtr
    End Structure

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Private Structure WINTRUST_DATA
        ''' <summary>
        ''' Only cbStruct, dwUIChoice, dwUnionChoice and pFile are set by FileHasTrustedSignature.
        ''' Every other field keeps its zero default.
        ''' </summary>
        Dim cbStruct As Integer
        Dim pPolicyCallbackData As IntPtr
        Dim pSIPClientData As IntPtr
        Dim dwUIChoice As Integer
        Dim fdwRevocationChecks As Integer
        Dim dwUnionChoice As Integer
        Dim pFile As IntPtr
        Dim dwStateAction As Integer
        Dim hWVTStateData As IntPtr
        Dim pwszURLReference As IntPtr
        Dim dwProvFlags As Integer
        Dim dwUIContext As Integer
    End Structure

    ''' <summary>
    ''' The LPStruct attribute passes the Guid as a pointer, and ByRef passes a pointer to the
    ''' WINTRUST_DATA block. The Unicode declaration matches the CharSet of WINTRUST_FILE_INFO.
    ''' </summary>
    Private Declare Unicode Function WinVerifyTrust Lib "wintrust.dll" (hwnd As IntPtr, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStruct)> pgActionID As Guid, ByRef pWVTData As WINTRUST_DATA) As Integer

    ''' <summary>
    ''' True only when Windows finds the file signed, unaltered since, by a publisher it trusts.
    ''' Where wintrust.dll is missing the call throws, and the file is not run.
    ''' </summary>
    Private Function FileHasTrustedSignature(sFile As String) As Boolean
        ' Builds the file info, records its size, copies it into unmanaged memory, points
        ' WINTRUST_DATA at that copy and calls WinVerifyTrust. The Finally block frees the copy
        ' whatever the outcome.
        Dim myFile As New WINTRUST_FILE_INFO With {.pcwszFilePath = sFile}
        myFile.cbStruct = Runtime.InteropServices.Marshal.SizeOf(myFile)
        Dim pFile As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(myFile.cbStruct)
        Try
            ' This copies the path string into unmanaged memory as well. That is why
            ' DestroyStructure runs before FreeHGlobal in the Finally block.
            Runtime.InteropServices.Marshal.StructureToPtr(myFile, pFile, False)
            ' WTD_UI_NONE = 2, WTD_CHOICE_FILE = 1; 0 is ERROR_SUCCESS.
            Dim myData As New WINTRUST_DATA With {.dwUIChoice = 2, .dwUnionChoice = 1, .pFile = pFile}
            myData.cbStruct = Runtime.InteropServices.Marshal.SizeOf(myData)
            ' Any nonzero result from WinVerifyTrust, whatever its reason, makes this return
            ' False.
            Return WinVerifyTrust(IntPtr.Zero, New Guid("00AAC56B-CD44-11D0-8CC2-00C04FC295EE"), myData) = 0
        Finally
            ' Releases the unmanaged path string made by StructureToPtr before the block itself is
            ' freed.
            Runtime.InteropServices.Marshal.DestroyStructure(pFile, GetType(WINTRUST_FILE_INFO))
            Runtime.InteropServices.Marshal.FreeHGlobal(pFile)
        End Try
    End Function

    ''' <summary>
    ''' Busy-waits while calling Application.DoEvents, so the message loop keeps running. Wait(1)
    ''' loops until 1000 ms have passed, and zero or a negative value returns at once. Above 2147483
    ''' seconds the multiplication overflows, and the swallowed exception makes the method return
    ''' immediately.
    ''' </summary>
    Public Sub Wait(ByVal WaitInSeconds As Integer)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            While sw.ElapsedMilliseconds < WaitInSeconds * 1000
                Application.DoEvents()
            End While
            sw.Stop()
        Catch ex As Exception
            ' nothing here
        End Try
    End Sub

    ''' <summary>
    ''' Every query here places the result inside single quotes. Nothing becomes "", and each
    ''' backslash and single quote is doubled, so O'Brien\x becomes O''Brien\\x.
    ''' </summary>
    Private Function SqlEscape(ByVal sValue As String) As String
        If sValue Is Nothing Then Return ""
        Return sValue.Replace("\", "\\").Replace("'", "''")
    End Function

End Module
