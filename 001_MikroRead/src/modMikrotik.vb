Imports MikroRead.modErrorHandling

Module modMikrotik
    ''' <summary>
    ''' Selects which canned RouterOS script MakeMikrotikScript builds and which router-side name
    ''' ReturnScriptName gives it; a member added here needs a case in both functions, otherwise
    ''' each returns an empty string for it.
    ''' </summary>
    Public Enum Script_enum
        Auto_Upgrade_Firmware_Script
        Script_Backup_And_FTP
        Script_Update_Address_List_Good_Places
        Backup_And_Email

    End Enum

    Private msModuleName As String = "modMikrotik"
    ''' <summary>
    ''' Connection held at module level, created when the module is first used with the API v2
    ''' protocol but not opened; ConnectToRouter or ConnectedToRouter has to open it first, because
    ''' the readers such as MikrotikToDataTable, MikrotikToStructure and the Read... functions check
    ''' IsOpened and return False on a closed connection.
    ''' </summary>
    Public moConnection As tik4net.ITikConnection = tik4net.ConnectionFactory.CreateConnection(tik4net.TikConnectionType.Api_v2)

    ''' <summary>
    ''' Maps a Script_enum member to the script name used on the router; the Good-Places name uses
    ''' hyphens where the enum uses underscores, and it is the same text the generated script writes
    ''' to the log. An unlisted member yields "".
    ''' </summary>
    Public Function ReturnScriptName(ByVal MyScript As Script_enum) As String
        Dim ReturnValue As String = ""
        Try
            Select Case MyScript
                Case Script_enum.Backup_And_Email
                    ReturnValue = "Script_Backup_And_EMail"
                Case Script_enum.Auto_Upgrade_Firmware_Script
                    ReturnValue = "Auto_Upgrade_Firmware_Script"
                Case Script_enum.Script_Backup_And_FTP
                    ReturnValue = "Script_Backup_And_FTP"
                Case Script_enum.Script_Update_Address_List_Good_Places
                    ReturnValue = "Script_Update_Address-List_Good-Places"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReturnScriptName", ex.Message, Erl)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds RouterOS script source as one string, each line ending in CRLF; the text is only
    ''' built here, not sent, so it can be stored on the router with InsertOrUpdateScriptEntry under
    ''' the name from ReturnScriptName. An exception is logged and whatever text was built so far is
    ''' returned.
    ''' </summary>
    Public Function MakeMikrotikScript(ByVal WhatScript As Script_enum) As String
        Dim MyScript$ = ""
        Try
            Select Case WhatScript
                Case Script_enum.Backup_And_Email

                    ' Email variant: saves a binary backup and a text export under one cleaned-up
                    ' name, mails the export with a short summary, waits, then deletes both files,
                    ' logging each stage to the router log.
                    MyScript &= "#Automated Backup And EMail." & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":log info message=""System backup starting"";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set local variables" & vbCrLf
                    ' Version, identity and model are read first because all three feed both the
                    ' file name and the mail body built further down.
                    MyScript &= ":local backupMyOsVersion ([/system resource get version])" & vbCrLf
                    MyScript &= ":local backupMyRouterName ([/system identity get name])" & vbCrLf
                    MyScript &= ":local backupMyRouterModel ([/system router get model])" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Get the default gateway IP address" & vbCrLf
                    ' The gateway of the active default route is looked up by id and then read;
                    ' its value goes into the file name and the mail subject.
                    MyScript &= ":local backupMyID [/ip route find dst-address=0.0.0.0/0 active=yes ]" & vbCrLf
                    MyScript &= ":local backupMyDefaultGateway [/ip route get $backupMyID gateway ]" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set $backupMyFormatedDate to format YYYY-MM-DD" & vbCrLf
                    ' The clock date arrives as mmm/dd/yyyy text: pick 0-3 takes the month
                    ' abbreviation, its index in months plus one gives 1 to 12, values below 10
                    ' get a leading zero, then pick 7-11 (year) and pick 4-6 (day) are joined with
                    ' the month as YYYY-MM-DD.
                    MyScript &= ":local months (""jan"",""feb"",""mar"",""apr"",""may"",""jun"",""jul"",""aug"",""sep"",""oct"",""nov"",""dec"");" & vbCrLf
                    MyScript &= ":local backupMyFormatedDate [/system clock get date]" & vbCrLf
                    MyScript &= ":local month [ :pick $backupMyFormatedDate 0 3 ];" & vbCrLf
                    MyScript &= ":local mm ([ :find $months $month -1 ] + 1);" & vbCrLf
                    MyScript &= ":if ($mm < 10) do={ :set mm (""0"" . $mm); }" & vbCrLf
                    MyScript &= ":set backupMyFormatedDate ([:pick $backupMyFormatedDate 7 11] . ""-"" . $mm . ""-"" . [:pick $backupMyFormatedDate 4 6])" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set file name for system backup = file name will be RouterName_Model_OS_DefaultGateway_Date.backup" & vbCrLf
                    ' The parts are joined with underscores, then the loop copies the text one
                    ' character at a time, turning spaces, hyphens and dots into underscores and
                    ' dropping parentheses; "My Router (A)" becomes "My_Router_A", and the date
                    ' ends up as YYYY_MM_DD.
                    MyScript &= ":local HoldMyBackupFileName ($backupMyRouterName.""_"".$backupMyRouterModel.""_"".$backupMyOsVersion.""_"".$backupMyDefaultGateway.""_"".$backupMyFormatedDate)" & vbCrLf
                    MyScript &= ":local MyBackupFileName" & vbCrLf
                    MyScript &= ":for i from=0 to=([:len $HoldMyBackupFileName] - 1) do={ " & vbCrLf
                    MyScript &= "  :local char [:pick $HoldMyBackupFileName $i]" & vbCrLf
                    MyScript &= "  :if ($char = "" "") do={" & vbCrLf
                    MyScript &= "    :set $char ""_""" & vbCrLf
                    MyScript &= "  }" & vbCrLf
                    MyScript &= "  :if ($char = ""-"") do={" & vbCrLf
                    MyScript &= "    :set $char ""_""" & vbCrLf
                    MyScript &= "  }" & vbCrLf
                    MyScript &= "  :if ($char = ""("") do={" & vbCrLf
                    MyScript &= "    :set $char """"" & vbCrLf
                    MyScript &= "  }" & vbCrLf
                    MyScript &= "  :if ($char = "")"") do={" & vbCrLf
                    MyScript &= "    :set $char """"" & vbCrLf
                    MyScript &= "  }" & vbCrLf
                    MyScript &= "  :if ($char = ""."") do={" & vbCrLf
                    MyScript &= "    :set $char ""_""" & vbCrLf
                    MyScript &= "  }" & vbCrLf
                    MyScript &= "  :set MyBackupFileName ($MyBackupFileName . $char)" & vbCrLf
                    MyScript &= "}" & vbCrLf
                    ' Prints the cleaned name to the console of whoever runs the script; every
                    ' file command below uses this same name.
                    MyScript &= ":put $MyBackupFileName" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Backup the data" & vbCrLf
                    ' Both commands get the bare name and the files carry .backup and .rsc
                    ' extensions, which is why the mail attaches $MyBackupFileName.rsc and the
                    ' cleanup removes both extensions.
                    MyScript &= "/system backup save name=$MyBackupFileName" & vbCrLf
                    MyScript &= "/export file=$MyBackupFileName" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":local body" & vbCrLf
                    ' The body is built inside the script with RouterOS \r\n escapes, giving one
                    ' line each for version, router name, model and gateway.
                    MyScript &= ":set $body ($body . ""OS version = $backupMyOsVersion"" . ""\r\n"")" & vbCrLf
                    MyScript &= ":set $body ($body . ""Router Name = $backupMyRouterName"" . ""\r\n"")" & vbCrLf
                    MyScript &= ":set $body ($body . ""Router Model = $backupMyRouterModel"" . ""\r\n"")" & vbCrLf
                    MyScript &= ":set $body ($body . ""Default Gateway = $backupMyDefaultGateway"" . ""\r\n"")" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Upload the backup" & vbCrLf
                    MyScript &= ":log info message=""EMailing system backup.""" & vbCrLf
                    ' Only the .rsc export is attached; the recipient is fixed inside the
                    ' generated text, so changing it means editing this line of the template.
                    MyScript &= "/tool e-mail send to=""admin@mail.example"" subject=""Mikrotik Backup of $backupMyRouterName @ $backupMyDefaultGateway"" body=""$body"" file=""$MyBackupFileName.rsc""" & vbCrLf
                    MyScript &= ":log info message=""EMailed system backup.""" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# delay time to finish the upload - increase it if your backup file is big" & vbCrLf
                    MyScript &= ":delay 10s;" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Delete files starting with Mikrotik_Backup- " & vbCrLf
                    ' Both the binary backup and the export are deleted, so neither stays in the
                    ' router's file store after the mail.
                    MyScript &= "/file remove ""$MyBackupFileName.backup""" & vbCrLf
                    MyScript &= "/file remove ""$MyBackupFileName.rsc""" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":log info message=""Backup Procedure Finished."";" & vbCrLf

                ' Upgrade variant: three commands that install package updates, upgrade the
                ' routerboard and reboot; the last line has no trailing line break.
                Case Script_enum.Auto_Upgrade_Firmware_Script

                    MyScript &= "#Automated Upgrade of Firmware and Routerboard." & vbCrLf
                    MyScript &= " system package update install" & vbCrLf
                    MyScript &= " execute script=""/system routerboard upgrade""" & vbCrLf
                    MyScript &= " execute script=""/system reboot"""

                ' FTP variant: same date logic as the email variant, but the name is used as
                ' joined (no character clean-up) with .rsc appended, only a text export is made,
                ' and the file is uploaded with /tool fetch in ftp mode.
                Case Script_enum.Script_Backup_And_FTP

                    MyScript &= "#Automated Backup To External Ftp." & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":log info message=""System backup starting"";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# ftp configuration" & vbCrLf
                    ' FTP host, user, password and remote folder are written into the generated
                    ' text as locals; the upload line later builds dst-path as folder/filename
                    ' from them.
                    MyScript &= ":local backupftphost ""10.0.254.70""" & vbCrLf
                    MyScript &= ":local backupftpuser ""Mikrotik_Backup""" & vbCrLf
                    MyScript &= ":local backupftppassword ""<FTP_PASSWORD>""" & vbCrLf
                    MyScript &= ":local backupftppath ""/Mikrotik_Backup""" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set local variables" & vbCrLf
                    MyScript &= ":local backupMyOsVersion ([/system resource get version])" & vbCrLf
                    MyScript &= ":local backupMyRouterName ([/system identity get name])" & vbCrLf
                    MyScript &= ":local backupMyRouterModel ([/system router get model])" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Get the default gateway IP address" & vbCrLf
                    MyScript &= ":local backupMyID [/ip route find dst-address=0.0.0.0/0 active=yes ]" & vbCrLf
                    MyScript &= ":local backupMyDefaultGateway [/ip route get $backupMyID gateway ]" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set $backupMyFormatedDate to format YYYY-MM-DD" & vbCrLf
                    MyScript &= ":local months (""jan"",""feb"",""mar"",""apr"",""may"",""jun"",""jul"",""aug"",""sep"",""oct"",""nov"",""dec"");" & vbCrLf
                    MyScript &= ":local backupMyFormatedDate [/system clock get date]" & vbCrLf
                    MyScript &= ":local month [ :pick $backupMyFormatedDate 0 3 ];" & vbCrLf
                    MyScript &= ":local mm ([ :find $months $month -1 ] + 1);" & vbCrLf
                    MyScript &= ":if ($mm < 10) do={ :set mm (""0"" . $mm); }" & vbCrLf
                    MyScript &= ":set backupMyFormatedDate ([:pick $backupMyFormatedDate 7 11] . ""-"" . $mm . ""-"" . [:pick $backupMyFormatedDate 4 6])" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Set file name for system backup = file name will be RouterName_Model_OS_DefaultGateway_Date.backup" & vbCrLf
                    ' Because no clean-up loop runs here, spaces, dots and hyphens in the router
                    ' name, model, version or date stay in the file name exactly as read.
                    MyScript &= ":local MyBackupFileName ($backupMyRouterName.""_"".$backupMyRouterModel.""_"".$backupMyOsVersion.""_"".$backupMyDefaultGateway.""_"".$backupMyFormatedDate."".rsc"")" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Backup the data" & vbCrLf
                    ' The binary backup line is emitted with a leading # so the router treats it
                    ' as a comment; only the export runs in this variant.
                    MyScript &= "#/system backup save name=$MyBackupFileName" & vbCrLf
                    MyScript &= "/export file=$MyBackupFileName" & vbCrLf
                    MyScript &= ":log info message=""System backup finished."";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Upload the backup" & vbCrLf
                    MyScript &= ":log info message=""Uploading system backup.""" & vbCrLf
                    ' Uploads the local export to the remote folder under the same name;
                    ' upload=yes sends the file instead of fetching one.
                    MyScript &= "/tool fetch address=""$backupftphost"" src-path=$MyBackupFileName user=""$backupftpuser"" mode=ftp password=""$backupftppassword"" dst-path=""$backupftppath/$MyBackupFileName"" upload=yes" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# delay time to finish the upload - increase it if your backup file is big" & vbCrLf
                    MyScript &= ":delay 5s;" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "# Delete files starting with Mikrotik_Backup- " & vbCrLf
                    ' Only the export was created in this variant, so one remove clears the local
                    ' copy after the upload delay.
                    MyScript &= "/file remove $MyBackupFileName" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":log info message=""Backup Procedure Finished."";" & vbCrLf

                ' Address-list sync: downloads Good-Places-List.txt by FTP; if it is longer than
                ' 500 characters it first removes Good-Places entries whose address no longer
                ' appears in the file, then adds each file line whose address is not yet in any
                ' address list.
                Case Script_enum.Script_Update_Address_List_Good_Places
                    MyScript &= ":log info message=""Script_Update_Address-List_Good-Places"";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= "#IP Address of router with existing address list(s)" & vbCrLf
                    MyScript &= ":local UGPftphost ""10.0.254.70""" & vbCrLf
                    MyScript &= ":local UGPftpuser ""Mikrotik_Backup""" & vbCrLf
                    MyScript &= ":local UGPftppassword ""<FTP_PASSWORD>""" & vbCrLf
                    MyScript &= ":local UGPftppath ""/Mikrotik_Backup""" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= ":local UGPimportFile Good-Places-List" & vbCrLf
                    MyScript &= vbCrLf
                    ' The file is fetched into the router's own file store under the same name,
                    ' which the next step reads back with /file get contents.
                    MyScript &= "/tool fetch address=""$UGPftphost"" src-path=""$UGPftppath/$UGPimportFile.txt"" dst-path=""$UGPimportFile.txt"" user=$UGPftpuser password=$UGPftppassword mode=ftp" & vbCrLf
                    MyScript &= ":log info message=""File Downloaded Good-Places-List"";" & vbCrLf
                    MyScript &= vbCrLf
                    ' The whole file is read into one string; every later step, both the pruning
                    ' search and the line parsing, works on this single value.
                    MyScript &= ":local UGPfileContent [/file get [/file find name=""$UGPimportFile.txt""] contents]" & vbCrLf
                    MyScript &= ":local UGPcontentLength [:len $UGPfileContent];" & vbCrLf
                    MyScript &= ":log info message=""File Imported Good-Places-List = $UGPcontentLength"";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    ' A content length of 500 characters or less skips the whole block, so a short
                    ' or failed download removes and adds nothing and the existing list is left as
                    ' it was.
                    MyScript &= ":if ($UGPcontentLength>500) do={" & vbCrLf
                    MyScript &= vbTab & ":log info message=""Downloaded List seems good."";" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbTab & "#Declare Local Variables" & vbCrLf
                    MyScript &= vbTab & ":local UGPcontentLength [:len $UGPfileContent];" & vbCrLf
                    MyScript &= vbTab & ":local UGPlineEnd 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPlineContent """"" & vbCrLf
                    MyScript &= vbTab & ":local UGPlastEnd 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPaddressList 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPaddressListEnd 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPipAddress """"" & vbCrLf
                    MyScript &= vbTab & ":local UGPipAddressStart 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPipAddressEnd 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPlineLength 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPlineComment """"" & vbCrLf
                    MyScript &= vbTab & ":local UGPlineCommentStart 0" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbTab & ":log info message=""Removing Old Unwanted Entries"";   " & vbCrLf
                    MyScript &= vbTab & ":local UGPIpPosition 0" & vbCrLf
                    MyScript &= vbTab & ":local UGPCurrentIP """"" & vbCrLf
                    ' Pruning pass: for every entry in the Good-Places list, :find searches the
                    ' whole file text for its address and a nil result (length 0) removes the
                    ' entry; the match is on substrings, so an address that appears inside a
                    ' longer one in the file is kept.
                    MyScript &= vbTab & ":foreach i in=[/ip firewall address-list find] do={" & vbCrLf
                    MyScript &= vbTab & "  [/ip firewall address-list get $i list]" & vbCrLf
                    MyScript &= vbTab & "  :if ([/ip firewall address-list get $i list] =""Good-Places"") do={" & vbCrLf
                    MyScript &= vbTab & vbTab & ":set UGPCurrentIP [/ip firewall address-list get $i address]" & vbCrLf
                    MyScript &= vbTab & vbTab & ":set UGPIpPosition [:find $UGPfileContent $UGPCurrentIP]" & vbCrLf
                    MyScript &= vbTab & vbTab & ":if ([:len $UGPIpPosition] = 0) do={" & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & "/ip firewall address-list remove $i" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & "}" & vbCrLf
                    MyScript &= vbTab & "  }" & vbCrLf
                    MyScript &= vbTab & "}" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbTab & ":log info message=""Importing New Entries"";   " & vbCrLf
                    ' Parse loop: each pass takes the text from UGPlastEnd up to the next line
                    ' feed, then moves UGPlastEnd one past it; when no line feed is left,
                    ' UGPlineEnd is set to the content length, which makes that pass the last.
                    MyScript &= vbTab & ":while ($UGPlineEnd < $UGPcontentLength) do={" & vbCrLf
                    MyScript &= vbCrLf
                    ' The VB code puts a real line feed character between the quotes, so the
                    ' router searches for a literal newline; a line ending in CR LF keeps the CR
                    ' at the end of its comment text.
                    MyScript &= vbTab & vbTab & ":set UGPlineEnd [:find $UGPfileContent """ & vbLf & """ $UGPlastEnd]" & vbCrLf
                    MyScript &= vbTab & vbTab & ":if ([:len $UGPlineEnd] = 0) do={" & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPlineEnd $UGPcontentLength" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & "}" & vbCrLf
                    MyScript &= vbTab & vbTab & ":set UGPlineContent [:pick $UGPfileContent $UGPlastEnd $UGPlineEnd]" & vbCrLf
                    MyScript &= vbTab & vbTab & ":set UGPlastEnd ($UGPlineEnd +1)" & vbCrLf
                    ' Empty lines, such as the one after a final line feed, are skipped and add
                    ' nothing.
                    MyScript &= vbTab & vbTab & ": if ($UGPlineContent !="""") do={" & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPlineLength [:len $UGPlineContent]" & vbTab & vbCrLf
                    ' Fields split at the first = and the first |: for ListName=ADDR|note, = is at
                    ' 8 so pick 0-8 gives ListName, | is at 13 so pick 9-13 gives ADDR, and pick
                    ' 14-18 (the line length) gives note.
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPaddressListEnd [:find $UGPlineContent ""="" -1]" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPaddressList [:pick $UGPlineContent 0 $UGPaddressListEnd]" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPipAddressEnd [:find $UGPlineContent ""|"" -1]" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPipAddressStart ($UGPaddressListEnd+1)" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPipAddress [:pick $UGPlineContent $UGPipAddressStart $UGPipAddressEnd]" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPlineCommentStart ($UGPipAddressEnd+1)" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & ":set UGPlineComment [:pick $UGPlineContent $UGPlineCommentStart $UGPlineLength]" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & vbTab & "/ip firewall address-list" & vbTab & vbCrLf
                    ' Adds only when no address-list entry in any list already has this address,
                    ' so a duplicate line in the file, or the same address kept under another
                    ' list, is not added a second time.
                    MyScript &= vbTab & vbTab & vbTab & ":if ([/ip firewall address-list find address=$UGPipAddress]="""") do={add list=$UGPaddressList address=$UGPipAddress comment=$UGPlineComment}" & vbTab & vbCrLf
                    MyScript &= vbTab & vbTab & "}" & vbCrLf
                    MyScript &= vbTab & "}" & vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    MyScript &= vbCrLf
                    ' Closes the :if on content length opened above, so the final log line runs
                    ' whether or not the list was processed.
                    MyScript &= "}" & vbCrLf
                    MyScript &= ":log info message=""Finished Importing List"";   " & vbCrLf

            End Select


        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MakeMikrotikScript", ex.Message, Erl)
        End Try
        Return MyScript
    End Function

#Region "Connect To Router"
    ''' <summary>
    ''' Opens the given connection and reports IsOpened; on an exception it returns False with the
    ''' message in ReturnResult, which stays as passed in when the open succeeds.
    ''' </summary>
    Public Function ConnectToRouter(ByRef MyConnection As tik4net.ITikConnection, ByVal sHost As String, ByVal sUser As String, ByVal sPassword As String,
                                    ByRef ReturnResult As String) As Boolean
        Dim bReturn As Boolean = False
        Try

            MyConnection.Open(sHost, sUser, sPassword)
            bReturn = MyConnection.IsOpened

        Catch ex As Exception
            ReturnResult = ex.Message
            WriteToErrorLog(msModuleName, "ConnectToRouter", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns True at once when the connection is already open; otherwise it calls ConnectToRouter
    ''' with a host, user and password fixed in this call, so reaching any other router needs
    ''' ConnectToRouter directly. sReturn receives the open failure message.
    ''' </summary>
    Public Function ConnectedToRouter(ByRef MyConnection As tik4net.ITikConnection, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            If MyConnection.IsOpened Then
                bReturn = True
            Else
                If ConnectToRouter(MyConnection, "10.0.254.1", "routeradmin", "<ROUTER_PASSWORD>", sReturn) Then bReturn = True
            End If
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "ConnectedToRouter", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "** MIKROTIK TO DataTable "
    ''' <summary>
    ''' Menus this module reads and writes. Numbering starts at 1, so a variable left at 0 matches
    ''' no case in ReturnPath, BasePath, RemovePath or AddColumsToDataTable and yields empty paths
    ''' or no columns. Interface_ and interfaces both address /interface but get different column
    ''' sets.
    ''' </summary>
    Public Enum Mikrotik_Module_enum
        Scripts = 1
        IpService
        Identity
        Cloud
        Routes
        IpPool
        Scheduler
        Email
        interfaces
        dhcp_client
        users
        IP_Firewall_Filter
        IP_Addresses
        IP_DhcpServer_Network
        IP_Firewall_Mangle
        Queue_Tree
        System_Clock
        PPP_Profile
        PPP_Secret
        Interface_L2tp_Server
        Interface_L2tp_Server_Server
        Interface_pptp_Server
        IP_Firewall_NAT
        Interface_
        Interface_L2tp_client
        Interface_pptp_client

    End Enum
    ''' <summary>
    ''' Maps a module to its API command path ending in print when DoPrint is True (the default) or
    ''' set otherwise; IP_Firewall_NAT with DoPrint False gives "/ip/firewall/nat/set". A module
    ''' without a case returns an empty string.
    ''' </summary>
    Private Function ReturnPath(ByVal Mikrotik_Module As Mikrotik_Module_enum, Optional DoPrint As Boolean = True) As String
        Dim sReturn$ = ""
        Try
            Select Case Mikrotik_Module
                Case Mikrotik_Module_enum.Interface_
                    sReturn = "/interface/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IP_Firewall_NAT
                    sReturn = "/ip/firewall/nat/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Interface_L2tp_Server
                    sReturn = "/interface/l2tp-server/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Interface_pptp_client
                    sReturn = "/interface/pptp-client/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Interface_pptp_Server
                    sReturn = "/interface/pptp-server/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Interface_L2tp_client
                    sReturn = "/interface/l2tp-client/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Interface_L2tp_Server_Server
                    sReturn = "/interface/l2tp-server/server/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.PPP_Secret
                    sReturn = "/ppp/secret/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.PPP_Profile
                    sReturn = "/ppp/profile/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.System_Clock
                    sReturn = "/system/clock/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Queue_Tree
                    sReturn = "/queue/tree/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IP_Firewall_Mangle
                    sReturn = "/ip/firewall/mangle/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IP_DhcpServer_Network
                    sReturn = "/ip/dhcp-server/network/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IP_Addresses
                    sReturn = "/ip/address/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IP_Firewall_Filter
                    sReturn = "/ip/firewall/filter/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Scripts
                    sReturn = "/system/script/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IpService
                    sReturn = "/ip/service/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Identity
                    sReturn = "/system/identity/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Cloud
                    sReturn = "/ip/cloud/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Routes
                    sReturn = "/ip/route/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.IpPool
                    sReturn = "/ip/pool/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Scheduler
                    sReturn = "/system/scheduler/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.Email
                    sReturn = "/tool/e-mail/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.interfaces
                    sReturn = "/interface/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.users
                    sReturn = "/user/" & IIf(DoPrint, "print", "set")
                Case Mikrotik_Module_enum.dhcp_client
                    sReturn = "/ip/dhcp-client/" & IIf(DoPrint, "print", "set")
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WhatToReadPrint", ex.Message, Erl)
        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' Same menus as ReturnPath but ending in a slash with no verb, so WriteToMikrotik can append
    ''' add or set; a module added to one list needs the same entry in the other.
    ''' </summary>
    Private Function BasePath(ByVal Mikrotik_Module As Mikrotik_Module_enum) As String
        Dim sReturn As String = ""
        Try
            Select Case Mikrotik_Module
                Case Mikrotik_Module_enum.Interface_
                    sReturn = "/interface/"
                Case Mikrotik_Module_enum.IP_Firewall_NAT
                    sReturn = "/ip/firewall/nat/"
                Case Mikrotik_Module_enum.Interface_pptp_client
                    sReturn = "/interface/pptp-client/"
                Case Mikrotik_Module_enum.Interface_L2tp_client
                    sReturn = "/interface/l2tp-client/"
                Case Mikrotik_Module_enum.Interface_pptp_Server
                    sReturn = "/interface/pptp-server/"
                Case Mikrotik_Module_enum.Interface_L2tp_Server
                    sReturn = "/interface/l2tp-server/"
                Case Mikrotik_Module_enum.Interface_L2tp_Server_Server
                    sReturn = "/interface/l2tp-server/server/"
                Case Mikrotik_Module_enum.PPP_Secret
                    sReturn = "/ppp/secret/"
                Case Mikrotik_Module_enum.PPP_Profile
                    sReturn = "/ppp/profile/"
                Case Mikrotik_Module_enum.System_Clock
                    sReturn = "/system/clock/"
                Case Mikrotik_Module_enum.Queue_Tree
                    sReturn = "/queue/tree/"
                Case Mikrotik_Module_enum.IP_Firewall_Mangle
                    sReturn = "/ip/firewall/mangle/"
                Case Mikrotik_Module_enum.IP_DhcpServer_Network
                    sReturn = "/ip/dhcp-server/network/"
                Case Mikrotik_Module_enum.IP_Addresses
                    sReturn = "/ip/address/"
                Case Mikrotik_Module_enum.IP_Firewall_Filter
                    sReturn = "/ip/firewall/filter/"
                Case Mikrotik_Module_enum.Scripts
                    sReturn = "/system/script/"
                Case Mikrotik_Module_enum.IpService
                    sReturn = "/ip/service/"
                Case Mikrotik_Module_enum.Identity
                    sReturn = "/system/identity/"
                Case Mikrotik_Module_enum.Cloud
                    sReturn = "/ip/cloud/"
                Case Mikrotik_Module_enum.Routes
                    sReturn = "/ip/route/"
                Case Mikrotik_Module_enum.IpPool
                    sReturn = "/ip/pool/"
                Case Mikrotik_Module_enum.Scheduler
                    sReturn = "/system/scheduler/"
                Case Mikrotik_Module_enum.Email
                    sReturn = "/tool/e-mail/"
                Case Mikrotik_Module_enum.interfaces
                    sReturn = "/interface/"
                Case Mikrotik_Module_enum.users
                    sReturn = "/user/"
                Case Mikrotik_Module_enum.dhcp_client
                    sReturn = "/ip/dhcp-client/"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WhatToReadPrint", ex.Message, Erl)
        End Try

        Return sReturn
    End Function


    ''' <summary>
    ''' Reads a whole menu into MyDataTable: runs print and, only if at least one sentence comes
    ''' back, clears the rows, rebuilds the columns with AddColumsToDataTable and adds one DataRow
    ''' per sentence. An empty reply or a closed connection leaves the table as it was and returns
    ''' False.
    ''' </summary>
    Public Function MikrotikToDataTable(ByRef MyConnection As tik4net.ITikConnection, ByRef MyDataTable As DataTable, ByVal Mikrotik_Module As Mikrotik_Module_enum) As Boolean
        Dim bReturn As Boolean = False
        Try
            If MyConnection.IsOpened Then
                '----------------------------------------------
                ' Make the command
                '----------------------------------------------
                Dim MyCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters(ReturnPath(Mikrotik_Module, True))
                Dim response = MyCommand.ExecuteList()
                '----------------------------------------------
                ' Start Work
                '----------------------------------------------
                If response.Count > 0 Then '****1

                    '----------------------------------------------
                    ' Clear the old data if any
                    '----------------------------------------------
                    MyDataTable.Rows.Clear()
                    '----------------------------------------------
                    ' Set the columns
                    '----------------------------------------------
                    AddColumsToDataTable(MyDataTable, Mikrotik_Module)

                    '----------------------------------------------
                    ' Add the values in th columns
                    '----------------------------------------------
                    For Each oneRow In response
                        Dim MyRow As DataRow = MyDataTable.NewRow
                        ' The columns drive the copy: each column name is looked up as a word in
                        ' the sentence, so words the router returns without a matching column are
                        ' not kept, and each column fills independently.
                        For i As Integer = 0 To MyDataTable.Columns.Count - 1
                            AddValueToColumn(MyDataTable, MyRow, i, oneRow)
                        Next
                        MyDataTable.Rows.Add(MyRow)
                    Next

                    bReturn = True
                End If '****1
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MikrotikToDataTable", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Same steps as AddKeyValueToArray below, appending one converted key and its value to the
    ''' array; its errors are logged under the AddKeyValueToArray label.
    ''' </summary>
    Public Function AddValueToStructure(ByRef sArray() As String, ByVal sKey As String, ByVal sValue As String) As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim iSize As Integer = sArray.Length
            If sArray.Length = 1 Then

            Else
                iSize += 1
            End If
            ReDim Preserve sArray(iSize)
            If sKey = "id" Then
                sArray(sArray.Length - 2) = ".id"
            Else
                sArray(sArray.Length - 2) = sKey.Replace("_æ", "").Replace("_", "-").ToLower
            End If


            sArray(sArray.Length - 1) = sValue
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddKeyValueToArray", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Reads a menu into a structure: the fields already set in MyStructure become name/value
    ''' parameters of the print command, then each returned sentence is handed in order to
    ''' oListToStructure. Returns True only when the connection is open and at least one sentence
    ''' arrives.
    ''' </summary>
    Public Function MikrotikToStructure(ByRef MyConnection As tik4net.ITikConnection, ByVal Mikrotik_Module As Mikrotik_Module_enum, ByRef MyStructure As Object) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim sFieldsWanted(0) As String

            ' Runs before the connection check, so the parameter list is built even when the
            ' connection is closed and no command is sent.
            StructureToStringArray(MyStructure, sFieldsWanted)


            If MyConnection.IsOpened Then
                '----------------------------------------------
                ' Make the command
                '----------------------------------------------
                Dim MyCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters(ReturnPath(Mikrotik_Module, True), sFieldsWanted)
                Dim response = MyCommand.ExecuteList()

                '----------------------------------------------
                ' Start Work
                '----------------------------------------------
                If response.Count > 0 Then '****1

                    '----------------------------------------------
                    ' Set the structure
                    '----------------------------------------------
                    For Each oneRow In response
                        oListToStructure(MyStructure, oneRow)
                    Next
                    bReturn = True
                End If '****1
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "MikrotikToDataTable", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Dispatches on the runtime type name of the boxed structure and copies response words into
    ''' its fields through late binding; only the four types listed have cases. Any other type
    ''' copies nothing yet still returns True, so True does not by itself mean fields were filled.
    ''' </summary>
    Public Function oListToStructure(ByRef MyStructure As Object, ByRef ListRow As tik4net.ITikReSentence) As Boolean
        Dim bReturn As Boolean = False
        Try
            Select Case MyStructure.GetType().Name
                Case "PPP_Secret_Structure"
                    AddValueIfGood(MyStructure.id, ".id", ListRow)
                    AddValueIfGood(MyStructure.local_address, "local-address", ListRow)
                    AddValueIfGood(MyStructure.name, "name", ListRow)
                    AddValueIfGood(MyStructure.password, "password", ListRow)
                    AddValueIfGood(MyStructure.profile, "profile", ListRow)
                    AddValueIfGood(MyStructure.remote_address, "remote-address", ListRow)
                    AddValueIfGood(MyStructure.routes, "routes", ListRow)
                    AddValueIfGood(MyStructure.service, "service", ListRow)

                Case "Interface_Structure"
                    AddValueIfGood(MyStructure.comment, "comment", ListRow)
                    AddValueIfGood(MyStructure.disabled, "disabled", ListRow)
                    AddValueIfGood(MyStructure.id, ".id", ListRow)
                    AddValueIfGood(MyStructure.name, "name", ListRow)
                    AddValueIfGood(MyStructure.type, "type", ListRow)

                Case "Interface_L2TP_Or_PPTP_Client"
                    AddValueIfGood(MyStructure.comment, "comment", ListRow)
                    AddValueIfGood(MyStructure.connect_to, "connect-to", ListRow)
                    AddValueIfGood(MyStructure.id, ".id", ListRow)
                    AddValueIfGood(MyStructure.name, "name", ListRow)
                    AddValueIfGood(MyStructure.password, "password", ListRow)
                    AddValueIfGood(MyStructure.profile, "profile", ListRow)
                    AddValueIfGood(MyStructure.user, "user", ListRow)


                Case "Interface_L2TP_Or_PPTP_Server"
                    AddValueIfGood(MyStructure.comment, "comment", ListRow)
                    AddValueIfGood(MyStructure.user, "user", ListRow)
                    AddValueIfGood(MyStructure.id, ".id", ListRow)
                    AddValueIfGood(MyStructure.name, "name", ListRow)


            End Select
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "oListToStructure", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Copies a response word into the target only when GetResponseField returns something; a
    ''' Nothing result, or any exception from the lookup, leaves the target unchanged and nothing is
    ''' logged.
    ''' </summary>
    Private Sub AddValueIfGood(ByRef ObjectReceiving As Object, ByVal sFieldName As String, ByRef ListRow As tik4net.ITikReSentence)
        Try
            If ListRow.GetResponseField(sFieldName) Is Nothing Then
            Else
                ObjectReceiving = ListRow.GetResponseField(sFieldName)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The cell is set to an empty string first so it holds "" rather than DBNull when the lookup
    ''' on the next line throws; the exception is swallowed, so one failing cell never stops the
    ''' row.
    ''' </summary>
    Private Sub AddValueToColumn(ByRef MyDataTable As DataTable, ByRef MyRow As DataRow, ByVal iCol As Integer, ByRef ListRow As tik4net.ITikReSentence)
        Try
            MyRow(MyDataTable.Columns(iCol).ColumnName) = ""
            MyRow(MyDataTable.Columns(iCol).ColumnName) = ListRow.GetResponseField(MyDataTable.Columns(iCol).ColumnName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds columns from the word keys of a single response sentence, in the order the sentence
    ''' lists them, instead of from a fixed list per module.
    ''' </summary>
    Private Function AddColumsToDataTable1(ByRef MyDataTable As DataTable, ByVal OneRow As tik4net.ITikReSentence) As Boolean
        Dim bReturn As Boolean = False
        Try
            '----------------------------------------------
            ' First set the columns header for the report
            '----------------------------------------------
            MyDataTable.Columns.Clear()
            For Each kvp In OneRow.Words
                MyDataTable.Columns.Add(kvp.Key)
            Next
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddColumsToDataTable", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Clears and recreates the columns for a module, naming each after its RouterOS API word
    ''' because AddValueToColumn looks values up by column name. Single-entry menus (Identity,
    ''' Cloud, Email, System_Clock, Interface_L2tp_Server_Server) get no .id column; a module
    ''' without a case ends up with no columns.
    ''' </summary>
    Private Function AddColumsToDataTable(ByRef MyDataTable As DataTable, ByVal Mikrotik_Module As Mikrotik_Module_enum) As Boolean
        Dim bReturn As Boolean = False
        Try
            MyDataTable.Columns.Clear()
            Select Case Mikrotik_Module
                Case Mikrotik_Module_enum.Interface_
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("type")
                    MyDataTable.Columns.Add("disabled")
                    MyDataTable.Columns.Add("comment")

                Case Mikrotik_Module_enum.IP_Firewall_NAT
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("chain")
                    MyDataTable.Columns.Add("action")
                    MyDataTable.Columns.Add("comment")
                    MyDataTable.Columns.Add("from-addresses")
                    MyDataTable.Columns.Add("to-addresses")
                    MyDataTable.Columns.Add("from-ports")
                    MyDataTable.Columns.Add("to-ports")
                    MyDataTable.Columns.Add("protocol")
                    MyDataTable.Columns.Add("src-address")
                    MyDataTable.Columns.Add("dst-address")
                    MyDataTable.Columns.Add("src-address-list")
                    MyDataTable.Columns.Add("dst-address-list")
                    MyDataTable.Columns.Add("in-interface-list")
                    MyDataTable.Columns.Add("out-interface-list")
                    MyDataTable.Columns.Add("dst-port")
                    MyDataTable.Columns.Add("src-port")
                    MyDataTable.Columns.Add("log")
                    MyDataTable.Columns.Add("log-prefix")

                Case Mikrotik_Module_enum.Interface_pptp_client
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("user")
                    MyDataTable.Columns.Add("comment")
                    MyDataTable.Columns.Add("connect-to")
                    MyDataTable.Columns.Add("password")
                    MyDataTable.Columns.Add("profile")

                Case Mikrotik_Module_enum.Interface_L2tp_client
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("user")
                    MyDataTable.Columns.Add("comment")
                    MyDataTable.Columns.Add("connect-to")
                    MyDataTable.Columns.Add("password")
                    MyDataTable.Columns.Add("profile")

                Case Mikrotik_Module_enum.Interface_L2tp_Server
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("user")
                    MyDataTable.Columns.Add("client-address")
                    MyDataTable.Columns.Add("comment")

                Case Mikrotik_Module_enum.Interface_L2tp_Server_Server
                    MyDataTable.Columns.Add("enabled")
                    MyDataTable.Columns.Add("max-mtu")
                    MyDataTable.Columns.Add("max-mru")
                    MyDataTable.Columns.Add("mrru")
                    MyDataTable.Columns.Add("authentication")
                    MyDataTable.Columns.Add("keepalive-timeout")
                    MyDataTable.Columns.Add("max-sessions")
                    MyDataTable.Columns.Add("default-profile")
                    MyDataTable.Columns.Add("use-ipsec")
                    MyDataTable.Columns.Add("ipsec-secret")
                    MyDataTable.Columns.Add("caller-id-type")
                    MyDataTable.Columns.Add("one-session-per-host")
                    MyDataTable.Columns.Add("allow-fast-path")

                Case Mikrotik_Module_enum.PPP_Secret
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("service")
                    MyDataTable.Columns.Add("password")
                    MyDataTable.Columns.Add("profile")
                    MyDataTable.Columns.Add("routes")
                    MyDataTable.Columns.Add("last-logged-out")

                Case Mikrotik_Module_enum.PPP_Profile
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("local-address")
                    MyDataTable.Columns.Add("remote-address")
                    MyDataTable.Columns.Add("bridge-learning")
                    MyDataTable.Columns.Add("use-mpls")
                    MyDataTable.Columns.Add("use-compression")
                    MyDataTable.Columns.Add("use-encryption")
                    MyDataTable.Columns.Add("only-one")
                    MyDataTable.Columns.Add("change-tcp-mss")
                    MyDataTable.Columns.Add("use-upnp")
                    MyDataTable.Columns.Add("address-list")
                    MyDataTable.Columns.Add("on-up")
                    MyDataTable.Columns.Add("on-down")

                Case Mikrotik_Module_enum.System_Clock
                    MyDataTable.Columns.Add("time")
                    MyDataTable.Columns.Add("date")
                    MyDataTable.Columns.Add("time-zone-autodetect")
                    MyDataTable.Columns.Add("time-zone-name")
                    MyDataTable.Columns.Add("gmt-offset")
                    MyDataTable.Columns.Add("dst-active")


                Case Mikrotik_Module_enum.Queue_Tree
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("parent")
                    MyDataTable.Columns.Add("packet-mark")
                    MyDataTable.Columns.Add("limit-at")
                    MyDataTable.Columns.Add("queue")
                    MyDataTable.Columns.Add("priority")
                    MyDataTable.Columns.Add("max-limit")
                    MyDataTable.Columns.Add("burst-limit")
                    MyDataTable.Columns.Add("burst-threshold")
                    MyDataTable.Columns.Add("burst-time")
                    MyDataTable.Columns.Add("bucket-size")
                    MyDataTable.Columns.Add("comment")

                Case Mikrotik_Module_enum.IP_Firewall_Mangle
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("chain")
                    MyDataTable.Columns.Add("action")
                    MyDataTable.Columns.Add("new-packet-mark")
                    MyDataTable.Columns.Add("passthrough")
                    MyDataTable.Columns.Add("protocol")
                    MyDataTable.Columns.Add("src-port")
                    MyDataTable.Columns.Add("comment")

                Case Mikrotik_Module_enum.IP_DhcpServer_Network
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("gateway")
                    MyDataTable.Columns.Add("dns-server")

                Case Mikrotik_Module_enum.IP_Addresses
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("network")
                    MyDataTable.Columns.Add("interface")
                    MyDataTable.Columns.Add("actual-interface")
                    MyDataTable.Columns.Add("comment")

                Case Mikrotik_Module_enum.IP_Firewall_Filter
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("disabled")
                    MyDataTable.Columns.Add("comment")
                    MyDataTable.Columns.Add("chain")
                    MyDataTable.Columns.Add("action")
                    MyDataTable.Columns.Add("protocol")
                    MyDataTable.Columns.Add("src-address-list")
                    MyDataTable.Columns.Add("src-address")
                    MyDataTable.Columns.Add("dst-address")
                    MyDataTable.Columns.Add("in-interface")
                    MyDataTable.Columns.Add("dst-port")
                    MyDataTable.Columns.Add("log")
                    MyDataTable.Columns.Add("log-prefix")
                    MyDataTable.Columns.Add("connection-state")
                    MyDataTable.Columns.Add("connection-nat-state")
                    MyDataTable.Columns.Add("in-interface-list")
                    MyDataTable.Columns.Add("out-interface-list")
                    MyDataTable.Columns.Add("ipsec-policy")

                Case Mikrotik_Module_enum.users
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("group")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("last-logged-in")

                Case Mikrotik_Module_enum.dhcp_client
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("disabled")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("interface")
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("gateway")
                    MyDataTable.Columns.Add("dhcp-server")
                    MyDataTable.Columns.Add("primary-dns")
                    MyDataTable.Columns.Add("primary-ntp")

                Case Mikrotik_Module_enum.IpService
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("disabled")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("port")
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("certificate")
                    MyDataTable.Columns.Add("tls-version")

                Case Mikrotik_Module_enum.Scripts
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("disabled")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("owner")
                    MyDataTable.Columns.Add("policy")
                    MyDataTable.Columns.Add("dont-require-permissions")
                    MyDataTable.Columns.Add("run-count")
                    MyDataTable.Columns.Add("source")

                Case Mikrotik_Module_enum.Identity
                    MyDataTable.Columns.Add("name")

                Case Mikrotik_Module_enum.Cloud
                    MyDataTable.Columns.Add("ddns-enabled")
                    MyDataTable.Columns.Add("ddns-update-interval")
                    MyDataTable.Columns.Add("update-time")
                    MyDataTable.Columns.Add("public-address")
                    MyDataTable.Columns.Add("dns-name")
                    MyDataTable.Columns.Add("status")

                Case Mikrotik_Module_enum.Routes
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("dst-address")
                    MyDataTable.Columns.Add("pref-src")
                    MyDataTable.Columns.Add("gateway")
                    MyDataTable.Columns.Add("distance")
                    MyDataTable.Columns.Add("vrf-interface")

                Case Mikrotik_Module_enum.IpPool
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("ranges")

                Case Mikrotik_Module_enum.Scheduler
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("start-date")
                    MyDataTable.Columns.Add("start-time")
                    MyDataTable.Columns.Add("interval")
                    MyDataTable.Columns.Add("on-event")
                    MyDataTable.Columns.Add("run-count")

                Case Mikrotik_Module_enum.Email
                    MyDataTable.Columns.Add("address")
                    MyDataTable.Columns.Add("port")
                    MyDataTable.Columns.Add("start-tls")
                    MyDataTable.Columns.Add("from")
                    MyDataTable.Columns.Add("user")
                    MyDataTable.Columns.Add("password")
                    MyDataTable.Columns.Add("last-status")
                    MyDataTable.Columns.Add("last-address")

                Case Mikrotik_Module_enum.interfaces
                    MyDataTable.Columns.Add(".id")
                    MyDataTable.Columns.Add("name")
                    MyDataTable.Columns.Add("type")
                    MyDataTable.Columns.Add("actual-mtu")
                    MyDataTable.Columns.Add("l2mtu")
                    MyDataTable.Columns.Add("max-l2mtu")
                    MyDataTable.Columns.Add("vrf-interface")

            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddColumsToDataTable", ex.Message, Erl)
        End Try
        Return bReturn
    End Function


#End Region

#Region " get ID"
    ''' <summary>
    ''' Finds one entry's .id: the field name and value are the two parameters of a print command,
    ''' and the id is read from the single reply sentence. Single throws when zero or several
    ''' sentences return; that is logged and "" returned, and an id of Nothing also becomes "".
    ''' </summary>
    Public Function GetID(ByRef MyConnection As tik4net.ITikConnection, ByVal WhatToRead As Mikrotik_Module_enum, ByVal sNameOfField As String, ByVal sValueOfField As String) As String
        Dim sReturn As String = ""
        Try
            Dim MyArray(1) As String
            MyArray(0) = sNameOfField
            MyArray(1) = sValueOfField
            Dim MyCommand As tik4net.ITikCommand =
                 MyConnection.CreateCommandAndParameters(ReturnPath(WhatToRead, True), MyArray)
            Dim response As IEnumerable(Of tik4net.ITikReSentence) = MyCommand.ExecuteList()
            sReturn = response.Single.GetId
            If sReturn Is Nothing Then sReturn = ""
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "GetID", ex.Message, Erl)
        End Try
        Return sReturn
    End Function

#End Region

#Region "UpdateIp_Service"
    ''' <summary>
    ''' Changes only address and disabled on the entry named by .id; the other fields of the
    ''' structure are not sent. A failure is logged under UpdateMikrotikEntry and its message
    ''' returned in sReturn.
    ''' </summary>
    Public Function UpdateIpServiceEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As Ip_Service_Structure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim MyCommand As tik4net.ITikCommand =
            MyConnection.CreateCommandAndParameters("/ip/service/set",
            "address", MyStructure.address,
            "disabled", MyStructure.disabled,
            ".id", MyStructure.id)
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "UpdateMikrotikEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function


#End Region

#Region "Scripts"
    ''' <summary>
    ''' Adds a script when id is Nothing and otherwise sets name, source and comment on that id;
    ''' unlike WriteToMikrotik, an empty-string id still takes the set path.
    ''' </summary>
    Public Function InsertOrUpdateScriptEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As Script_Structure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            If MyStructure.id Is Nothing Then
                MyCommand =
                MyConnection.CreateCommandAndParameters("/system/script/add",
                "name", MyStructure.name,
                "source", MyStructure.source,
                "comment", MyStructure.Comment)
            Else
                MyCommand =
                MyConnection.CreateCommandAndParameters("/system/script/set",
                "name", MyStructure.name,
                "source", MyStructure.source,
                "comment", MyStructure.Comment,
                ".id", MyStructure.id)
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "UpdateScriptEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Scheduler"

    ''' <summary>
    ''' Same add-or-set rule as InsertOrUpdateScriptEntry: a Nothing id adds, any other id, even an
    ''' empty one, sets that entry with all seven fields.
    ''' </summary>
    Public Function InsertOrUpdateSchedulerEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As Schedule_Structure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            If MyStructure.id Is Nothing Then
                MyCommand =
                MyConnection.CreateCommandAndParameters("/system/scheduler/add",
                "name", MyStructure.name,
                "start-date", MyStructure.start_date,
                "start-time", MyStructure.start_time,
                "interval", MyStructure.interval,
                "on-event", MyStructure.on_event,
                "disabled", MyStructure.disabled,
                "comment", MyStructure.comment)
            Else
                MyCommand =
                MyConnection.CreateCommandAndParameters("/system/scheduler/set",
                "name", MyStructure.name,
                "start-date", MyStructure.start_date,
                "start-time", MyStructure.start_time,
                "interval", MyStructure.interval,
                "on-event", MyStructure.on_event,
                "disabled", MyStructure.disabled,
                "comment", MyStructure.comment,
                ".id", MyStructure.id)
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "InsertOrUpdateSchedulerEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Identity"
    ''' <summary>
    ''' The identity menu holds a single value, so set needs only the new name and no .id.
    ''' </summary>
    Public Function SetIdentity(ByRef MyConnection As tik4net.ITikConnection, ByVal sName As String, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim MyCommand As tik4net.ITikCommand =
                MyConnection.CreateCommandAndParameters("/system/identity/set",
                "name", sName)
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "SetIdentity", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Enable Disable"
    ''' <summary>
    ''' Gets the menu's set command from ReturnPath with DoPrint False and writes disabled as the
    ''' inverse of bDoEnable, so True sends disabled=false. Failures are logged and return False
    ''' with no message passed back.
    ''' </summary>
    Public Function EnableDisableEntry(ByRef MyConnection As tik4net.ITikConnection, ByVal MyModule As Mikrotik_Module_enum, ByVal sID As String, ByVal bDoEnable As Boolean) As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim MyCommand As tik4net.ITikCommand =
                MyConnection.CreateCommandAndParameters(ReturnPath(MyModule, False),
                                                        ".id", sID, "disabled",
                                                        IIf(bDoEnable, "false", "true"))
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "EnableDisableEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "IP POOL"

    ''' <summary>
    ''' A Nothing id adds a pool with name, ranges and comment; any other id sets those three on
    ''' that entry.
    ''' </summary>
    Public Function InsertOrUpdateIpPoolEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As IpPool_Structure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            If MyStructure.id Is Nothing Then
                MyCommand =
                MyConnection.CreateCommandAndParameters("/ip/pool/add",
                "name", MyStructure.name,
                "ranges", MyStructure.ranges,
                "comment", MyStructure.comment)
            Else
                MyCommand =
                MyConnection.CreateCommandAndParameters("/ip/pool/set",
                "name", MyStructure.name,
                "ranges", MyStructure.ranges,
                "comment", MyStructure.comment,
                ".id", MyStructure.id)
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "InsertOrUpdateIpPoolEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
#End Region

#Region "User"

    ''' <summary>
    ''' Adding sends name, group, password and a fixed comment; setting sends group, password and
    ''' the same comment by id but not name, so a user cannot be renamed through this function.
    ''' </summary>
    Public Function InsertOrUpdateUserEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As User_Structure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            If MyStructure.id Is Nothing Then
                MyCommand =
               MyConnection.CreateCommandAndParameters("/user/add",
                "name", MyStructure.name,
                "group", MyStructure.group,
                "comment", "Double Bang",
               "password", MyStructure.password)
            Else
                MyCommand =
               MyConnection.CreateCommandAndParameters("/user/set",
               "group", MyStructure.group,
               "comment", "Double Bang",
               "password", MyStructure.password,
               ".id", MyStructure.id)
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "InsertOrUpdateUserEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Removes the user with the given .id; any failure returns False with the exception message in
    ''' sReturn.
    ''' </summary>
    Public Function RemoveUserEntry(ByRef MyConnection As tik4net.ITikConnection, ByVal sID As String, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            MyCommand =
                MyConnection.CreateCommandAndParameters("/user/remove",
                ".id", sID)
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "RemoveUserEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Array"
    ''' <summary>
    ''' Appends a key/value pair to a parameter array that starts as Dim x(0): length 1 becomes
    ''' indices 0-1, then 2 becomes 4, then 4 becomes 6, filling the last two slots. Keys take API
    ''' form: "id" becomes ".id", "_æ" is removed, underscores become hyphens and the text is
    ''' lower-cased, so src_address_list gives "src-address-list".
    ''' </summary>
    Public Function AddKeyValueToArray(ByRef sArray() As String, ByVal sKey As String, ByVal sValue As String) As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim iSize As Integer = sArray.Length
            ' The length-1 case skips the extra increment so the initial empty slot is reused;
            ' otherwise index 0 would stay blank and shift every later pair by one.
            If sArray.Length = 1 Then

            Else
                iSize += 1
            End If
            ReDim Preserve sArray(iSize)
            If sKey = "id" Then
                sArray(sArray.Length - 2) = ".id"
            Else
                sArray(sArray.Length - 2) = sKey.Replace("_æ", "").Replace("_", "-").ToLower
            End If


            sArray(sArray.Length - 1) = sValue
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "AddKeyValueToArray", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
#End Region

#Region "Structure"
    ''' <summary>
    ''' Uses reflection over the boxed structure's fields to build the name/value list that add,
    ''' set, print and remove commands receive. Fields holding Nothing are skipped and an id holding
    ''' "" is skipped so the command carries no .id. The FieldInfo objects are held as Object, so
    ''' GetValue and name are late-bound calls.
    ''' </summary>
    Public Function StructureToStringArray(ByRef MyStructure As Object, ByRef MyStringArray() As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyObject As Type = MyStructure.GetType

            Dim MyFields() As Object = MyObject.GetFields
            For i As Integer = 0 To MyFields.Length - 1
                If MyFields(i).GetValue(MyStructure) Is Nothing Then
                    Continue For
                End If
                If MyFields(i).GetValue(MyStructure).ToString = "" And MyFields(i).name.ToString = "id" Then
                    Continue For
                End If
                ' run_count is an Integer in Script_Structure and so never Nothing; without this
                ' skip every script written through this list would also send a run-count value.
                If MyFields(i).name.ToString = "run_count" Then
                    Continue For
                End If
                AddKeyValueToArray(MyStringArray, MyFields(i).name, MyFields(i).GetValue(MyStructure))

            Next
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "StructureToString", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Sends only the fields that are set. An id of Nothing or "" adds a rule, since the empty id
    ''' never reached the array; a non-empty id is already in the array as ".id", so set targets
    ''' that rule.
    ''' </summary>
    Public Function InsertOrUpdateIpFirewallFilterEntry(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As Ip_Firewall_Filter_Sctructure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try

            Dim MyCommand As tik4net.ITikCommand
            Dim sFieldsWanted(0) As String
            StructureToStringArray(MyStructure, sFieldsWanted)
            If MyStructure.id Is Nothing Then
                MyCommand = MyConnection.CreateCommandAndParameters("/ip/firewall/filter/add", sFieldsWanted)
            Else
                If MyStructure.id = "" Then
                    MyCommand = MyConnection.CreateCommandAndParameters("/ip/firewall/filter/add", sFieldsWanted)
                Else
                    MyCommand = MyConnection.CreateCommandAndParameters("/ip/firewall/filter/set", sFieldsWanted)
                End If
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "InsertOrUpdateIpFirewallFilterEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function



    ''' <summary>
    ''' Names every filter field explicitly and passes each one even when it is Nothing; here only a
    ''' Nothing id adds, while an empty id takes the set path with an empty .id.
    ''' </summary>
    Public Function InsertOrUpdateIpFirewallFilterEntryOld(ByRef MyConnection As tik4net.ITikConnection, ByRef MyStructure As Ip_Firewall_Filter_Sctructure, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            If MyStructure.id Is Nothing Then
                MyCommand =
                MyConnection.CreateCommandAndParameters("/ip/firewall/filter/add",
                "action", MyStructure.action,
                "chain", MyStructure.chain,
                "comment", MyStructure.comment,
                "connection-nat-state", MyStructure.connection_nat_state,
                "connection-state", MyStructure.connection_state,
                "disabled", MyStructure.disabled,
                "dst-address", MyStructure.dst_address,
                "dst-port", MyStructure.dst_port,
                "in-interface", MyStructure.in_interface,
                "in-interface-list", MyStructure.in_interface_list,
                "ipsec-policy", MyStructure.ipsec_policy,
                "log", MyStructure.log,
                "log-prefix", MyStructure.log_prefix,
                "out-interface-list", MyStructure.out_interface_list,
                "protocol", MyStructure.protocol,
                "src-address", MyStructure.src_address,
                "src-address-list", MyStructure.src_address_list)
            Else
                MyCommand =
                MyConnection.CreateCommandAndParameters("/ip/firewall/filter/set",
                "action", MyStructure.action,
                "chain", MyStructure.chain,
                "comment", MyStructure.comment,
                "connection-nat-state", MyStructure.connection_nat_state,
                "connection-state", MyStructure.connection_state,
                "disabled", MyStructure.disabled,
                "dst-address", MyStructure.dst_address,
                "dst-port", MyStructure.dst_port,
                "in-interface", MyStructure.in_interface,
                "in-interface-list", MyStructure.in_interface_list,
                "ipsec-policy", MyStructure.ipsec_policy,
                "log", MyStructure.log,
                "log-prefix", MyStructure.log_prefix,
                "out-interface-list", MyStructure.out_interface_list,
                "protocol", MyStructure.protocol,
                "src-address", MyStructure.src_address,
                "src-address-list", MyStructure.src_address_list,
                ".id", MyStructure.id)
            End If
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "InsertOrUpdateIpFirewallFilterEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Remove"

    ''' <summary>
    ''' Remove commands are mapped only for the modules listed; any other module gives an empty
    ''' path.
    ''' </summary>
    Private Function RemovePath(ByVal Mikrotik_Module As Mikrotik_Module_enum) As String
        Dim sReturn As String = ""
        Try
            Select Case Mikrotik_Module
                Case Mikrotik_Module_enum.IP_Addresses
                    sReturn = "/ip/address/remove"
                Case Mikrotik_Module_enum.IP_Firewall_Filter
                    sReturn = "/ip/firewall/filter/remove"
                Case Mikrotik_Module_enum.Scripts
                    sReturn = "/system/script/remove"
                Case Mikrotik_Module_enum.IpService
                    sReturn = "/ip/service/remove"
                Case Mikrotik_Module_enum.Identity
                    sReturn = "/system/identity/remove"
                Case Mikrotik_Module_enum.Cloud
                    sReturn = "/ip/cloud/remove"
                Case Mikrotik_Module_enum.Routes
                    sReturn = "/ip/route/remove"
                Case Mikrotik_Module_enum.IpPool
                    sReturn = "/ip/pool/remove"
                Case Mikrotik_Module_enum.Scheduler
                    sReturn = "/system/scheduler/remove"
                Case Mikrotik_Module_enum.Email
                    sReturn = "/tool/e-mail/remove"
                Case Mikrotik_Module_enum.interfaces
                    sReturn = "/interface/remove"
                Case Mikrotik_Module_enum.users
                    sReturn = "/user/remove"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "WhatToReadPrint", ex.Message, Erl)
        End Try

        Return sReturn
    End Function

    ''' <summary>
    ''' Every set field of the structure becomes a parameter of the remove command, so any fields
    ''' besides id are sent along with .id. Returns False without sending anything when the
    ''' structure cannot be turned into parameters.
    ''' </summary>
    Public Function RemoveMikrotikEntry(ByRef MyConnection As tik4net.ITikConnection, ByVal WhatModule As Mikrotik_Module_enum, ByVal MyStructure As Object, Optional ByRef sReturn As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            Dim sFieldsWanted(0) As String
            If StructureToStringArray(MyStructure, sFieldsWanted) Then
                MyCommand = MyConnection.CreateCommandAndParameters(RemovePath(WhatModule), sFieldsWanted)
                MyCommand.ExecuteNonQuery()
                bReturn = True
            End If
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "RemoveUserEntry", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
#End Region

#Region "Scripts"
    ''' <summary>
    ''' Runs the script with the given .id on the router; True means the command was sent without an
    ''' exception, and failures are only logged.
    ''' </summary>
    Public Function Run_My_Script(ByRef MyConnection As tik4net.ITikConnection, ByVal sScriptID As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            MyCommand =
                MyConnection.CreateCommandAndParameters("/system/script/run",
                ".id", sScriptID)
            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "Run_My_Script", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "GetID"
    ''' <summary>
    ''' Like GetID, but the print parameters come from every set field of the structure; the reply
    ''' must hold exactly one sentence, otherwise Single throws and "" is returned with the message
    ''' in sError.
    ''' </summary>
    Public Function GetIDFromSctructure(ByRef MyConnection As tik4net.ITikConnection, ByVal WhatToRead As Mikrotik_Module_enum, ByRef MyStructure As Object, Optional ByRef sError As String = "") As String
        Dim sReturn As String = ""
        Try
            Dim MyCommand As tik4net.ITikCommand
            Dim sFieldsWanted(0) As String
            If StructureToStringArray(MyStructure, sFieldsWanted) Then
                MyCommand =
                MyConnection.CreateCommandAndParameters(ReturnPath(WhatToRead, True), sFieldsWanted)
                Dim response As IEnumerable(Of tik4net.ITikReSentence) = MyCommand.ExecuteList()
                sReturn = response.Single.GetId
                If sReturn Is Nothing Then sReturn = ""

            End If
        Catch ex As Exception
            sError = ex.Message
            WriteToErrorLog(msModuleName, "GetIDFromSctructure", ex.Message, Erl)
        End Try
        Return sReturn
    End Function

#End Region

#Region "Write To Mikrotik"
    ''' <summary>
    ''' Generic add-or-set: builds the parameter list from the structure; with UseIDField True it
    ''' adds when id is Nothing or "" and sets otherwise, the non-empty id travelling as .id. With
    ''' UseIDField False it always sets, which single-entry menus need because their structures have
    ''' no id field and reading MyStructure.id late-bound would throw.
    ''' </summary>
    Public Function WriteToMikrotik(ByRef MyConnection As tik4net.ITikConnection,
                                    ByVal WhatModule As Mikrotik_Module_enum,
                                    ByRef MyStructure As Object,
                                    Optional ByRef sReturn As String = "",
                                    Optional UseIDField As Boolean = True) As Boolean

        Dim bReturn As Boolean = False
        Try
            Dim MyCommand As tik4net.ITikCommand
            Dim sFieldsWanted(0) As String

            StructureToStringArray(MyStructure, sFieldsWanted)

            If UseIDField Then
                If MyStructure.id Is Nothing Then
                    MyCommand = MyConnection.CreateCommandAndParameters(BasePath(WhatModule) & "add", sFieldsWanted)
                Else
                    If MyStructure.id = "" Then
                        MyCommand = MyConnection.CreateCommandAndParameters(BasePath(WhatModule) & "add", sFieldsWanted)
                    Else
                        MyCommand = MyConnection.CreateCommandAndParameters(BasePath(WhatModule) & "set", sFieldsWanted)
                    End If
                End If
            Else
                MyCommand = MyConnection.CreateCommandAndParameters(BasePath(WhatModule) & "set", sFieldsWanted)
            End If

            MyCommand.ExecuteNonQuery()
            bReturn = True
        Catch ex As Exception

            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "WriteToMikrotik", ex.Message, Erl)
        End Try
        Return bReturn
    End Function


#End Region

#Region "ReFormatIpAddress"
    ''' <summary>
    ''' InStrRev gives the 1-based position of the last dot, which as a Substring length keeps
    ''' everything up to and including that dot. For w.x.y.z this yields w.x.y.0 (Zero), w.x.y.
    ''' (Sub_e), w.x.y.0/24 (Zero24) or w.x.y.1/24 (Ip24); input with no dot gives 0, leaving only
    ''' the suffix, such as "0/24".
    ''' </summary>
    Public Function ReFormatIpAddress(ByVal sIP As String, ByVal FormatAs As ReFormat_e) As String
        Dim sReturn As String = ""
        Try
            Dim iLen As Integer = InStrRev(sIP, ".")
            Select Case FormatAs
                Case ReFormat_e.Ip24
                    sReturn = sIP.Substring(0, iLen) & "1/24"
                Case ReFormat_e.Sub_e
                    sReturn = sIP.Substring(0, iLen)
                Case ReFormat_e.Zero
                    sReturn = sIP.Substring(0, iLen) & "0"
                Case ReFormat_e.Zero24
                    sReturn = sIP.Substring(0, iLen) & "0/24"
            End Select
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReformatIpAddress", ex.Message, Erl)
        End Try
        Return sReturn
    End Function

    Public Enum ReFormat_e
        Zero
        Sub_e
        Zero24
        Ip24
    End Enum

#End Region

#Region "AllowRemoteRequest"

    ''' <summary>
    ''' Returns True only when some row of the DNS print has allow-remote-requests exactly "true"
    ''' (case-sensitive); a closed connection, an empty reply or any error gives False.
    ''' </summary>
    Public Function AllowRemoteRequest(ByRef MyConnection As tik4net.ITikConnection) As Boolean
        Dim bReturn As Boolean = False
        Try
            If MyConnection.IsOpened Then
                Dim oCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters("/ip/dns/print", "")
                Dim oResponse As List(Of tik4net.ITikReSentence) = oCommand.ExecuteList()

                If oResponse.Count > 0 Then '****1
                    For Each oRow As tik4net.ITikReSentence In oResponse
                        For Each kvp As KeyValuePair(Of String, String) In oRow.Words
                            If kvp.Key = "allow-remote-requests" Then
                                If kvp.Value = "true" Then bReturn = True
                            End If
                        Next
                    Next
                End If '****1
            End If
        Catch ex As Exception
            bReturn = False
            WriteToErrorLog(msModuleName, "AllowRemoteRequest", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Read Router Info"

    ''' <summary>
    ''' The three outputs are blanked first so values from an earlier call never survive a failed
    ''' read. Model, serial-number and current-firmware come from the routerboard print, and if
    ''' several rows arrive the last one wins; True means at least one row arrived, even if none of
    ''' the three words was present.
    ''' </summary>
    Public Function ReadRouterInfoNow(ByRef MyConnection As tik4net.ITikConnection, ByRef sModel As String, ByRef sSerial As String, ByRef sFirmware As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            sModel = ""
            sSerial = ""
            sFirmware = ""
            If MyConnection.IsOpened Then
                Dim oCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters("/system/routerboard/print", "")
                Dim oResponse As List(Of tik4net.ITikReSentence) = oCommand.ExecuteList()

                If oResponse.Count > 0 Then '****1
                    For Each oRow As tik4net.ITikReSentence In oResponse
                        For Each kvp As KeyValuePair(Of String, String) In oRow.Words
                            If kvp.Key = "model" Then sModel = kvp.Value
                            If kvp.Key = "serial-number" Then sSerial = kvp.Value
                            If kvp.Key = "current-firmware" Then sFirmware = kvp.Value

                        Next
                    Next
                    bReturn = True
                End If '****1
            End If
        Catch ex As Exception
            WriteToErrorLog(msModuleName, "ReadRouterInfoNow", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Read Cloud Now"
    ''' <summary>
    ''' Builds a readable summary of the cloud settings, one line per word found. True only when
    ''' ddns-enabled is "true"; ExternalIP is written only when public-address appears, so otherwise
    ''' it keeps whatever the caller passed. An error replaces sReturn with the exception message.
    ''' </summary>
    Public Function ReadCouldNow(ByRef MyConnection As tik4net.ITikConnection, ByRef sReturn As String, ByRef ExternalIP As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            sReturn = ""
            If MyConnection.IsOpened Then
                Dim oCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters("/ip/cloud/print", "")
                Dim oResponse As List(Of tik4net.ITikReSentence) = oCommand.ExecuteList()

                If oResponse.Count > 0 Then '****1
                    For Each oRow As tik4net.ITikReSentence In oResponse
                        For Each kvp As KeyValuePair(Of String, String) In oRow.Words
                            If kvp.Key = "ddns-enabled" Then
                                If kvp.Value = "true" Then
                                    bReturn = True
                                    sReturn &= "Cloud Is Enabled" & vbCrLf
                                End If
                            End If
                            If kvp.Key = "public-address" Then
                                sReturn &= "Public Address Is: " & kvp.Value & vbCrLf
                                ExternalIP = kvp.Value
                            End If
                            If kvp.Key = "dns-name" Then
                                sReturn &= "DNS Name Is: " & kvp.Value & vbCrLf
                            End If
                        Next
                    Next
                End If '****1
            End If
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "ReadCouldNow", ex.Message, Erl)
        End Try
        Return bReturn
    End Function

#End Region

#Region "Ip Service"
    ''' <summary>
    ''' One summary line per service, shaped as name: ENABLED / Port: p / Address: a. name, disabled
    ''' and port are read without a guard, so a row lacking one ends the loop and sReturn becomes
    ''' the error message, while address goes through ReturnIpServiceAddress, which drops that
    ''' segment instead.
    ''' </summary>
    Public Function ReadIpServiceNow(ByRef MyConnection As tik4net.ITikConnection, ByRef sReturn As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            sReturn = ""
            If MyConnection.IsOpened Then
                Dim oCommand As tik4net.ITikCommand = MyConnection.CreateCommandAndParameters("/ip/service/print", "")
                Dim oResponse As List(Of tik4net.ITikReSentence) = oCommand.ExecuteList()

                If oResponse.Count > 0 Then '****1
                    For Each oRow As tik4net.ITikReSentence In oResponse
                        sReturn &= oRow.Words.Item("name").ToLower & ": " & IIf(oRow.Words.Item("disabled").ToUpper = "TRUE", "Disabled", "ENABLED") & " / " & "Port: " & oRow.Words.Item("port") & ReturnIpServiceAddress(oRow) & vbCrLf

                    Next
                    bReturn = True
                End If '****1
            End If
        Catch ex As Exception
            sReturn = ex.Message
            WriteToErrorLog(msModuleName, "ReadCouldNow", ex.Message, Erl)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Returns " / Address: " followed by the value, or an empty string when the lookup of the
    ''' address word throws.
    ''' </summary>
    Private Function ReturnIpServiceAddress(ByRef ListRow As tik4net.ITikReSentence) As String
        Dim bReturn As String = ""
        Try
            bReturn = " / Address: " & ListRow.Words.Item("address")
        Catch ex As Exception

        End Try
        Return bReturn
    End Function

#End Region

End Module
