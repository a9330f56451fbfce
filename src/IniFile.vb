''' <summary>
''' Stores and restores the program's settings as key/value pairs in INI files under strPath, using
''' the ANSI Win32 profile-string functions wrapped by GetIni and PutIni. ini_write and ini_read map
''' program-wide variables to keys in the sections Config, ADIF, ADIF_LoTW, ADIF_eQSL and
''' ADIF_ClubLog of FT8toThw.ini, plus two keys in JT65toThw.ini. Every value travels as a string,
''' and any key that is missing comes back as an empty string. ini_read_jtdx and ini_read_wsjtx take
''' the operator callsign from the JTDX and WSJT-X ini files. A second pair of routines keeps a
''' small, separate set of keys in Thw_KSet_reWrite.ini.
''' </summary>
Module IniFile
    ''' <summary>
    ''' Bound to the ANSI "A" entry point, so strings are converted through the system code page on
    ''' the way in and out. Characters outside that code page cannot round-trip.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" _
(ByVal lpAppName As String, ByVal lpKeyName As String, _
                  ByVal lpString As String, ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Copies the value, or lpDefault when the key is absent, into the caller's preallocated
    ''' lpReturnedString buffer and adds a terminating null. Values too long for nSize are cut
    ''' short.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" _
(ByVal lpAppName As String, ByVal lpKeyName As String, _
                  ByVal lpDefault As String, ByVal lpReturnedString As String, _
                  ByVal nSize As Integer, ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Reads one key and returns it as a trimmed .NET string. The buffer is 255 spaces, so at most
    ''' 254 characters of a value survive. A missing key yields Defaults, and every caller here
    ''' passes "". Example: stored "ABC" fills the buffer as "ABC", a null, then spaces; InStr finds
    ''' the null at 4, and Left keeps 3 characters, "ABC". An empty result puts the null at position
    ''' 1 and gives "".
    ''' </summary>
    Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        Dim buff As String
        buff = Space(255)
        GetPrivateProfileString(ApName, KeyName, Defaults, buff, Len(buff), Filename)
        ' The API's return count is ignored, so the first null marks the end of the value. The
        ' padding spaces after it are discarded.
        GetIni = Left$(buff, InStr(buff, Chr(0)) - 1)
    End Function

    ''' <summary>
    ''' Writes one key, and the API creates the file and section when they do not exist yet. The
    ''' return value is discarded, so a failed write is not reported to the caller.
    ''' </summary>
    Public Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, _
                                        ByVal Filename As String)
        WritePrivateProfileString(ApName, KeyName, Param, Filename)
    End Sub

    ''' <summary>
    ''' Saves every persisted setting in one pass. Each PutIni opens and updates the file by itself,
    ''' so the order of the calls does not affect the result. Keys are only added or overwritten;
    ''' nothing is ever removed.
    ''' </summary>
    Public Sub ini_write()

        ' The current program version is stored under "ver". ini_read loads this key into get_ver,
        ' not into ver.
        PutIni("Config", "ver", ver, strPath & "FT8toThw.ini")

        PutIni("Config", "hamlog_hdb_dir", hamlog_hdb_dir, strPath & "FT8toThw.ini")
        PutIni("Config", "HamlogHdb_auto_append_flag", HamlogHdb_auto_append_flag, strPath & "FT8toThw.ini")
        PutIni("Config", "HamlogHdb_auto_save_flag", HamlogHdb_auto_save_flag, strPath & "FT8toThw.ini")
        PutIni("Config", "jtdx_log_adif", jtdx_log_adif, strPath & "FT8toThw.ini")
        PutIni("Config", "wsjtx_log_adif", wsjtx_log_adif, strPath & "FT8toThw.ini")
        PutIni("Config", "time_utc_jst", time_utc_jst, strPath & "FT8toThw.ini")
        PutIni("Config", "QSL_str", QSL_str, strPath & "FT8toThw.ini")
        PutIni("Config", "set_mode", set_mode, strPath & "FT8toThw.ini")
        PutIni("Config", "log_type", log_type, strPath & "FT8toThw.ini")

        PutIni("Config", "rmks1_koumoku_jun", rmks1_koumoku_jun, strPath & "FT8toThw.ini")
        PutIni("Config", "rmks2_koumoku_jun", rmks2_koumoku_jun, strPath & "FT8toThw.ini")
        PutIni("Config", "transfer_to_external_log", transfer_to_external_log, strPath & "FT8toThw.ini")
        PutIni("Config", "send_freq_to_thw", send_freq_to_thw, strPath & "FT8toThw.ini")
        PutIni("Config", "send_freq_type", send_freq_type, strPath & "FT8toThw.ini")

        PutIni("Config", "IPAddress", IPAddress, strPath & "FT8toThw.ini")
        PutIni("Config", "use_soft", use_soft, strPath & "FT8toThw.ini")
        PutIni("Config", "login_id", login_id, strPath & "FT8toThw.ini")
        ' Stored as given, in plain text in the INI file.
        PutIni("Config", "login_password", login_password, strPath & "FT8toThw.ini")
        PutIni("Config", "qth_nickname", qth_nickname, strPath & "FT8toThw.ini")
        PutIni("Config", "auto_sent_to_eqsl", auto_sent_to_eqsl, strPath & "FT8toThw.ini")
        PutIni("Config", "exe_path_jtdx", exe_path_jtdx, strPath & "FT8toThw.ini")
        PutIni("Config", "exe_path_wsjtx", exe_path_wsjtx, strPath & "FT8toThw.ini")
        PutIni("Config", "auto_start_exe", auto_start_exe, strPath & "FT8toThw.ini")

        PutIni("Config", "send_to_thw_name_from_JTAlert", send_to_thw_name_from_JTAlert, strPath & "FT8toThw.ini")
        PutIni("Config", "qth_rmk_from_JTAlert", qth_rmk_from_JTAlert, strPath & "FT8toThw.ini")
        PutIni("Config", "pre_qth_from_JTAlert", pre_qth_from_JTAlert, strPath & "FT8toThw.ini")
        PutIni("Config", "QRZcom_ID", QRZcom_ID, strPath & "FT8toThw.ini")


        PutIni("ADIF", "eqsl_jtalert_send", eqsl_jtalert_send, strPath & "FT8toThw.ini")
        PutIni("ADIF", "clublog_jtalert_send", clublog_jtalert_send, strPath & "FT8toThw.ini")
        PutIni("ADIF", "eqsl_ft8tothw_send", eqsl_ft8tothw_send, strPath & "FT8toThw.ini")
        PutIni("ADIF", "hdb_now_last_number", hdb_now_last_number, strPath & "FT8toThw.ini")
        PutIni("ADIF", "hdb_new_last_number", hdb_new_last_number, strPath & "FT8toThw.ini")

        PutIni("ADIF_LoTW", "LoTW_mode_ssb", LoTW_mode_ssb, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_mode_cw", LoTW_mode_cw, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_mode_fm", LoTW_mode_fm, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_mode_rtty", LoTW_mode_rtty, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_mode_psk", LoTW_mode_psk, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_mode_digi", LoTW_mode_digi, strPath & "FT8toThw.ini")
        PutIni("ADIF_LoTW", "LoTW_adif_out_ja_dx", LoTW_adif_out_ja_dx, strPath & "FT8toThw.ini")

        PutIni("ADIF_eQSL", "eQSL_mode_ssb", eQSL_mode_ssb, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_mode_cw", eQSL_mode_cw, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_mode_fm", eQSL_mode_fm, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_mode_rtty", eQSL_mode_rtty, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_mode_psk", eQSL_mode_psk, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_mode_digi", eQSL_mode_digi, strPath & "FT8toThw.ini")
        PutIni("ADIF_eQSL", "eQSL_adif_out_ja_dx", eQSL_adif_out_ja_dx, strPath & "FT8toThw.ini")

        PutIni("ADIF_ClubLog", "ClubLog_mode_ssb", ClubLog_mode_ssb, strPath & "FT8toThw.ini")
        PutIni("ADIF_ClubLog", "ClubLog_mode_cw", ClubLog_mode_cw, strPath & "FT8toThw.ini")
        PutIni("ADIF_ClubLog", "ClubLog_mode_fm", ClubLog_mode_fm, strPath & "FT8toThw.ini")
        PutIni("ADIF_ClubLog", "ClubLog_mode_rtty", ClubLog_mode_rtty, strPath & "FT8toThw.ini")
        PutIni("ADIF_ClubLog", "ClubLog_mode_psk", ClubLog_mode_psk, strPath & "FT8toThw.ini")
        PutIni("ADIF_ClubLog", "ClubLog_mode_digi", ClubLog_mode_digi, strPath & "FT8toThw.ini")

        PutIni("ADIF_ClubLog", "ClubLog_adif_out_ja_dx", ClubLog_adif_out_ja_dx, strPath & "FT8toThw.ini")

        ' This key sits in Config even though it is written after the ADIF sections, and a
        ' section's position in the file does not depend on call order.
        PutIni("Config", "wsjtx_use_udp_n1mm_to_log", wsjtx_use_udp_n1mm_to_log, strPath & "FT8toThw.ini")

        ' These two keys go to JT65toThw.ini, not FT8toThw.ini, and ini_read loads them from the
        ' same file.
        PutIni("Config", "error_log", error_log, strPath & "JT65toThw.ini")
        PutIni("Config", "ja_dx_flag_zero", ja_dx_flag_zero, strPath & "JT65toThw.ini")
    End Sub

    ''' <summary>
    ''' Loads the settings saved by ini_write back into the same variables. Because the default is
    ''' "", a first run or a missing file leaves every setting empty, so users of these variables
    ''' must handle "".
    ''' </summary>
    Public Sub ini_read()
        ' The stored version lands in get_ver, so the running program's ver is left unchanged.
        get_ver = GetIni("Config", "ver", "", strPath & "FT8toThw.ini")
        ' This key is read here but not written by ini_write, so it keeps whatever value some
        ' other writer left in the file.
        Save_LastNr_zenkai = GetIni("Config", "Save_LastNr_zenkai", "", strPath & "FT8toThw.ini")
        hamlog_hdb_dir = GetIni("Config", "hamlog_hdb_dir", "", strPath & "FT8toThw.ini")
        HamlogHdb_auto_append_flag = GetIni("Config", "HamlogHdb_auto_append_flag", "", strPath & "FT8toThw.ini")
        HamlogHdb_auto_save_flag = GetIni("Config", "HamlogHdb_auto_save_flag", "", strPath & "FT8toThw.ini")
        jtdx_log_adif = GetIni("Config", "jtdx_log_adif", "", strPath & "FT8toThw.ini")
        wsjtx_log_adif = GetIni("Config", "wsjtx_log_adif", "", strPath & "FT8toThw.ini")
        time_utc_jst = GetIni("Config", "time_utc_jst", "", strPath & "FT8toThw.ini")
        QSL_str = GetIni("Config", "QSL_str", "", strPath & "FT8toThw.ini")
        set_mode = GetIni("Config", "set_mode", "", strPath & "FT8toThw.ini")
        log_type = GetIni("Config", "log_type", "", strPath & "FT8toThw.ini")

        rmks1_koumoku_jun = GetIni("Config", "rmks1_koumoku_jun", "", strPath & "FT8toThw.ini")
        rmks2_koumoku_jun = GetIni("Config", "rmks2_koumoku_jun", "", strPath & "FT8toThw.ini")

        transfer_to_external_log = GetIni("Config", "transfer_to_external_log", "", strPath & "FT8toThw.ini")
        send_freq_to_thw = GetIni("Config", "send_freq_to_thw", "", strPath & "FT8toThw.ini")
        send_freq_type = GetIni("Config", "send_freq_type", "", strPath & "FT8toThw.ini")
        IPAddress = GetIni("Config", "IPAddress", "", strPath & "FT8toThw.ini")
        use_soft = GetIni("Config", "use_soft", "", strPath & "FT8toThw.ini")

        login_id = GetIni("Config", "login_id", "", strPath & "FT8toThw.ini")
        login_password = GetIni("Config", "login_password", "", strPath & "FT8toThw.ini")
        qth_nickname = GetIni("Config", "qth_nickname", "", strPath & "FT8toThw.ini")
        auto_sent_to_eqsl = GetIni("Config", "auto_sent_to_eqsl", "", strPath & "FT8toThw.ini")

        exe_path_jtdx = GetIni("Config", "exe_path_jtdx", "", strPath & "FT8toThw.ini")
        exe_path_wsjtx = GetIni("Config", "exe_path_wsjtx", "", strPath & "FT8toThw.ini")
        auto_start_exe = GetIni("Config", "auto_start_exe", "", strPath & "FT8toThw.ini")

        send_to_thw_name_from_JTAlert = GetIni("Config", "send_to_thw_name_from_JTAlert", "", strPath & "FT8toThw.ini")
        qth_rmk_from_JTAlert = GetIni("Config", "qth_rmk_from_JTAlert", "", strPath & "FT8toThw.ini")
        pre_qth_from_JTAlert = GetIni("Config", "pre_qth_from_JTAlert", "", strPath & "FT8toThw.ini")
        QRZcom_ID = GetIni("Config", "QRZcom_ID", "", strPath & "FT8toThw.ini")

        eqsl_jtalert_send = GetIni("ADIF", "eqsl_jtalert_send", "", strPath & "FT8toThw.ini")
        clublog_jtalert_send = GetIni("ADIF", "clublog_jtalert_send", "", strPath & "FT8toThw.ini")
        eqsl_ft8tothw_send = GetIni("ADIF", "eqsl_ft8tothw_send", "", strPath & "FT8toThw.ini")
        hdb_now_last_number = GetIni("ADIF", "hdb_now_last_number", "", strPath & "FT8toThw.ini")
        hdb_new_last_number = GetIni("ADIF", "hdb_new_last_number", "", strPath & "FT8toThw.ini")

        LoTW_mode_ssb = GetIni("ADIF_LoTW", "LoTW_mode_ssb", "", strPath & "FT8toThw.ini")
        LoTW_mode_cw = GetIni("ADIF_LoTW", "LoTW_mode_cw", "", strPath & "FT8toThw.ini")
        LoTW_mode_fm = GetIni("ADIF_LoTW", "LoTW_mode_fm", "", strPath & "FT8toThw.ini")
        LoTW_mode_rtty = GetIni("ADIF_LoTW", "LoTW_mode_rtty", "", strPath & "FT8toThw.ini")
        LoTW_mode_psk = GetIni("ADIF_LoTW", "LoTW_mode_psk", "", strPath & "FT8toThw.ini")
        LoTW_mode_digi = GetIni("ADIF_LoTW", "LoTW_mode_digi", "", strPath & "FT8toThw.ini")
        LoTW_adif_out_ja_dx = GetIni("ADIF_LoTW", "LoTW_adif_out_ja_dx", "", strPath & "FT8toThw.ini")


        eQSL_mode_ssb = GetIni("ADIF_eQSL", "eQSL_mode_ssb", "", strPath & "FT8toThw.ini")
        eQSL_mode_cw = GetIni("ADIF_eQSL", "eQSL_mode_cw", "", strPath & "FT8toThw.ini")
        eQSL_mode_fm = GetIni("ADIF_eQSL", "eQSL_mode_fm", "", strPath & "FT8toThw.ini")
        eQSL_mode_rtty = GetIni("ADIF_eQSL", "eQSL_mode_rtty", "", strPath & "FT8toThw.ini")
        eQSL_mode_psk = GetIni("ADIF_eQSL", "eQSL_mode_psk", "", strPath & "FT8toThw.ini")
        eQSL_mode_digi = GetIni("ADIF_eQSL", "eQSL_mode_digi", "", strPath & "FT8toThw.ini")
        eQSL_adif_out_ja_dx = GetIni("ADIF_eQSL", "eQSL_adif_out_ja_dx", "", strPath & "FT8toThw.ini")

        ClubLog_mode_ssb = GetIni("ADIF_ClubLog", "ClubLog_mode_ssb", "", strPath & "FT8toThw.ini")
        ClubLog_mode_cw = GetIni("ADIF_ClubLog", "ClubLog_mode_cw", "", strPath & "FT8toThw.ini")
        ClubLog_mode_fm = GetIni("ADIF_ClubLog", "ClubLog_mode_fm", "", strPath & "FT8toThw.ini")
        ClubLog_mode_rtty = GetIni("ADIF_ClubLog", "ClubLog_mode_rtty", "", strPath & "FT8toThw.ini")
        ClubLog_mode_psk = GetIni("ADIF_ClubLog", "ClubLog_mode_psk", "", strPath & "FT8toThw.ini")
        ClubLog_mode_digi = GetIni("ADIF_ClubLog", "ClubLog_mode_digi", "", strPath & "FT8toThw.ini")
        ClubLog_adif_out_ja_dx = GetIni("ADIF_ClubLog", "ClubLog_adif_out_ja_dx", "", strPath & "FT8toThw.ini")


        wsjtx_use_udp_n1mm_to_log = GetIni("Config", "wsjtx_use_udp_n1mm_to_log", "", strPath & "FT8toThw.ini")

        ' Read from JT65toThw.ini to match where ini_write puts these two keys.
        error_log = GetIni("Config", "error_log", "", strPath & "JT65toThw.ini")
        ja_dx_flag_zero = GetIni("Config", "ja_dx_flag_zero", "", strPath & "JT65toThw.ini")


    End Sub

    ''' <summary>
    ''' Sets my_callsign_jtdx from the first line in the JTDX ini file that contains "MyCall=". It
    ''' also leaves the file path in fileName1 and the last line read in tmp. If the file does not
    ''' exist, nothing is read and my_callsign_jtdx keeps its earlier value.
    ''' </summary>
    Public Sub ini_read_jtdx()

        If (System.IO.File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini")) Then


            fileName1 = LocalApplicationData_path & "\JTDX\JTDX.ini"

            ' The file is read with the system default encoding, not as UTF-8.
            Dim sr1 As System.IO.StreamReader = New System.IO.StreamReader(fileName1, System.Text.Encoding.Default)
            Do While sr1.Peek() <> -1
                tmp = sr1.ReadLine()
                ' InStr matches "MyCall=" anywhere in the line, not only at its start, and the
                ' first match ends the search.
                If InStr(tmp, "MyCall=") > 0 Then
                    Dim sp1Keys As String() = New String(0) {}
                    sp1Keys(0) = "="
                    ' Splitting keeps every piece, and element 1 is the text between the first and
                    ' second "=". Example: "MyCall=JA1ABC" splits into "MyCall" and "JA1ABC",
                    ' which gives "JA1ABC". An empty value after "=" gives "".
                    Dim result1 As String() = tmp.Split(sp1Keys, StringSplitOptions.None)
                    my_callsign_jtdx = result1(1)

                    Exit Do
                End If
            Loop
            sr1.Close()

        End If
    End Sub


    ''' <summary>
    ''' Does the same as ini_read_jtdx for the WSJT-X ini file, storing the first "MyCall=" value in
    ''' my_callsign_wsjtx. It also overwrites the shared fileName1 and tmp.
    ''' </summary>
    Public Sub ini_read_wsjtx()

        If (System.IO.File.Exists(LocalApplicationData_path & "\WSJT-X\WSJT-X.ini")) Then


            fileName1 = LocalApplicationData_path & "\WSJT-X\WSJT-X.ini"

            Dim sr1 As System.IO.StreamReader = New System.IO.StreamReader(fileName1, System.Text.Encoding.Default)
            Do While sr1.Peek() <> -1
                tmp = sr1.ReadLine()
                ' As in the JTDX reader, the first line that contains "MyCall=" anywhere wins, and
                ' the value is the text between the first and second "=".
                If InStr(tmp, "MyCall=") > 0 Then
                    Dim sp1Keys As String() = New String(0) {}
                    sp1Keys(0) = "="
                    Dim result1 As String() = tmp.Split(sp1Keys, StringSplitOptions.None)
                    my_callsign_wsjtx = result1(1)

                    Exit Do
                End If
            Loop
            sr1.Close()

        End If
    End Sub

    ''' <summary>
    ''' Writes a small, separate settings file, Thw_KSet_reWrite.ini, that holds the version and
    ''' three keys. Its "Config" section is independent of the one in FT8toThw.ini.
    ''' </summary>
    Public Sub ini_writeThw_KSet_reWrite()
        PutIni("Config", "ver", ver, strPath & "Thw_KSet_reWrite.ini")

        PutIni("Config", "hamlog_hdb_dir", hamlog_hdb_dir, strPath & "Thw_KSet_reWrite.ini")
        PutIni("Config", "hamlogw_ini_dir", hamlogw_ini_dir, strPath & "Thw_KSet_reWrite.ini")
        PutIni("Config", "Initial_value_599_setting_1_to_0", Initial_value_599_setting_1_to_0, strPath & "Thw_KSet_reWrite.ini")

    End Sub

    ''' <summary>
    ''' Reads back the four keys written by ini_writeThw_KSet_reWrite, with "" for any that are
    ''' missing. It assigns the same hamlog_hdb_dir and get_ver variables that ini_read fills, so
    ''' whichever reader runs last sets their values.
    ''' </summary>
    Public Sub ini_readThw_KSet_reWrite()
        get_ver = GetIni("Config", "ver", "", strPath & "Thw_KSet_reWrite.ini")
        hamlog_hdb_dir = GetIni("Config", "hamlog_hdb_dir", "", strPath & "Thw_KSet_reWrite.ini")
        hamlogw_ini_dir = GetIni("Config", "hamlogw_ini_dir", "", strPath & "Thw_KSet_reWrite.ini")
        Initial_value_599_setting_1_to_0 = GetIni("Config", "Initial_value_599_setting_1_to_0", "", strPath & "Thw_KSet_reWrite.ini")
    End Sub


End Module
