''' <summary>
''' The program's shared variables. Forms and modules read and write them directly.
''' </summary>
Module Module1
    ''' <summary>
    ''' strPath ends with a backslash, so file names such as cty.dat or FT8toThw_LoTW.adi are
    ''' appended to it directly.
    ''' </summary>
    Public strPath As String = Application.StartupPath & "\"
    Public ver As String = "1.00"

    Public fileNo3 As Integer = 3, fileNo5 As Integer = 5, fileNo6 As Integer = 6, fileNo20 As Integer = 20, fileNo40 As Integer = 40
    ''' <summary>
    ''' In VB.NET the As Integer applies to every name in this list, so each is an Integer starting
    ''' at 0.
    ''' </summary>
    Public error_log_flag, fp, fp0, fp1, fp2, fp3, ffp, ffp5, index1, sub_mode_flag, myListener_open_falg, fileName_Length_mae, my_callsign_wsjtx_len, my_callsign_jtdx_len, recno_mae, recno_ato As Integer
    ''' <summary>
    ''' Both dt1 and dt2 are Double.
    ''' </summary>
    Public dt1, dt2 As Double
    ''' <summary>
    ''' read_cty_dir_csv_sub fills thw_code_ary and beem_ary together with cty_dir_prefix, so the
    ''' same index in each list comes from the same line of cty_dir.csv.
    ''' </summary>
    Public thw_code_ary As New List(Of String), beem_ary As New List(Of String)
    Public call_grid_ary_call As New List(Of String), call_grid_ary_grid As New List(Of String)

    ''' <summary>
    ''' ServerThread accepts connections on myListener; stopping it makes AcceptTcpClient throw, and
    ''' that ends the thread.
    ''' </summary>
    Public myListener As System.Net.Sockets.TcpListener
    ''' <summary>
    ''' There are ten slots, 0 to 9; ServerThread takes the first one that is Nothing or
    ''' disconnected, and the last slot when all the others are in use.
    ''' </summary>
    Public myClient(9) As ClientSocket
    ''' <summary>
    ''' ClientThread replaces msg with each message it receives rather than appending, so a message
    ''' not yet read is lost when the next one arrives.
    ''' </summary>
    Public msg As String = ""

    ' Strings start as "", as VB6's did: a Declare's ByVal String is never passed Nothing.
    Public ClubLog_adif_out_ja_dx As String = "", ClubLog_mode_cw As String = "", ClubLog_mode_digi As String = "", ClubLog_mode_fm As String = ""
    Public ClubLog_mode_psk As String = "", ClubLog_mode_rtty As String = "", ClubLog_mode_ssb As String = "", DataGridView1_last_qso_data As String = ""
    Public Form1_Height As String = "", Form1_Left As String = "", Form1_Top As String = "", Form1_Width As String = ""
    ''' <summary>
    ''' These hold Form3's settings as the text of the controls, for example a combo box's item
    ''' text.
    ''' </summary>
    Public HamlogHdb_auto_append_flag As String = "", HamlogHdb_auto_save_flag As String = "", IPAddress As String = "", Initial_value_599_setting_1_to_0 As String = ""
    ''' <summary>
    ''' The LoTW_, eQSL_ and ClubLog_mode_ variables hold "Yes" or "No" written by Form8, and each
    ''' _adif_out_ja_dx holds combo box text that export_ok compares with "JA" and "DX".
    ''' </summary>
    Public JTDX_EnableTCPConnectio_flag As String = "", LoTW_adif_out_ja_dx As String = "", LoTW_mode_cw As String = "", LoTW_mode_digi As String = ""
    Public LoTW_mode_fm As String = "", LoTW_mode_psk As String = "", LoTW_mode_rtty As String = "", LoTW_mode_ssb As String = ""
    ''' <summary>
    ''' LocalApplicationData_path is put in front of the JTDX, WSJT-X and JTAlert paths;
    ''' OK_from_JTAlert is "OK" only after get_from_JTAlert_QRZcom_sub matches thw_call, and ""
    ''' otherwise.
    ''' </summary>
    Public LocalApplicationData_path As String = "", OK_from_JTAlert As String = "", QRZcom_ID As String = "", QSL_str As String = ""
    Public Save_LastNr_zenkai As String = "", adi_date As String = "", adif_log_file_path As String = "", adif_sub_str As String = ""
    Public auto_sent_to_eqsl As String = "", auto_start_exe As String = "", band_adi As String = "", bbuf0 As String = ""
    Public bbuf1 As String = "", bbuf As String = "", beem As String = "", buf0 As String = ""
    Public buf1 As String = "", buf2 As String = "", buf3 As String = "", buf4 As String = ""
    Public buf5 As String = "", buf6 As String = "", buf7 As String = "", buf8 As String = ""
    Public buf As String = "", call_adi As String = "", call_grid_call As String = "", call_grid_grid As String = ""
    ''' <summary>
    ''' calls_chk is the callsign that find_entity looks up, and check_qrg_freq is the frequency in
    ''' MHz that check_qrg_freq_sub reads.
    ''' </summary>
    Public call_thw As String = "", calls_chk As String = "", check_qrg_freq As String = "", clublog_jtalert_send As String = ""
    Public code_thw As String = "", comment_adi As String = "", dx_thw As String = "", eQSL_adif_out_ja_dx As String = ""
    Public eQSL_mode_cw As String = "", eQSL_mode_digi As String = "", eQSL_mode_fm As String = "", eQSL_mode_psk As String = ""
    Public eQSL_mode_rtty As String = "", eQSL_mode_ssb As String = "", entity_name As String = "", eqsl_ft8tothw_send As String = ""
    Public eqsl_jtalert_send As String = "", error_log As String = "", error_log_txt As String = "", exe_path_jtdx As String = ""
    Public exe_path_wsjtx As String = "", fileName10 As String = "", fileName1 As String = "", fileName3 As String = ""
    Public fileName4 As String = "", fileName5 As String = "", fileName6 As String = "", freq_adi As String = ""
    ''' <summary>
    ''' freq_thw is the output of check_qrg_freq_sub: a band name from qrg_list.csv, or else the
    ''' frequency unchanged.
    ''' </summary>
    Public freq_thw As String = "", ft8_str_last As String = "", ft8_str_last_jtdx As String = "", ft8_str_last_wsjtx As String = ""
    Public get_code As String = "", get_ver As String = "", gl_adi As String = "", gl_thw As String = ""
    ''' <summary>
    ''' hdb_now_last_number is the last Hamlog record already exported; Form8 reads it with Val, so
    ''' "" counts as 0.
    ''' </summary>
    Public hamlog_hdb_dir As String = "", hamlogw_ini_dir As String = "", hdb_new_last_number As String = "", hdb_now_last_number As String = ""
    Public hhmm_adi As String = "", hhmm_jst As String = "", hhmm_thw As String = "", hhmm_thw_jst As String = ""
    ''' <summary>
    ''' ja_dx_chk is only ever "ja" or "dx" after check_JA_DX_sub.
    ''' </summary>
    Public hhmm_thw_utc As String = "", hhmm_utc As String = "", ja_dx_chk As String = "", ja_dx_flag_zero As String = ""
    Public jtdx_log_adif As String = "", kidou_exe_name As String = "", last_qso_data_adif As String = "", last_qso_data_adif_jtdx As String = ""
    Public last_qso_data_adif_wsjtx As String = "", last_qso_data_csv As String = "", last_qso_data_csv_jtdx As String = "", last_qso_data_csv_jtdx_ As String = ""
    Public last_qso_data_csv_wsjtx As String = "", last_qso_data_csv_wsjtx_ As String = "", log_type As String = "", log_type_jtdx As String = ""
    Public log_type_wsjtx As String = "", login_id As String = "", login_password As String = "", me_str_1 As String = ""
    Public me_str_2 As String = "", me_str_3 As String = "", me_str_4 As String = "", mode_adi As String = ""
    Public mode_thw As String = "", my_callsign_jtdx As String = "", my_callsign_wsjtx As String = "", name_adi As String = ""
    Public name_from_JTAlert As String = "", name_thw As String = "", pre_qth_from_JTAlert As String = "", qsl_thw As String = ""
    Public qslmsg_adi As String = "", qth_from_JTAlert As String = "", qth_nickname As String = "", qth_rmk_from_JTAlert As String = ""
    ''' <summary>
    ''' The rmks_koumoku_jun strings are edited as free text in Form3.
    ''' </summary>
    Public qth_thw As String = "", rcvd_adi As String = "", rcvd_thw As String = "", rmks1_koumoku_jun As String = ""
    Public rmks1_thw As String = "", rmks2_koumoku_jun As String = "", rmks2_thw As String = "", send_freq_to_thw As String = ""
    Public send_freq_type As String = "", send_to_thw_name_from_JTAlert As String = "", sent_adi As String = "", sent_thw As String = ""
    ''' <summary>
    ''' thw_call is compared with qso.xml's CALL, and a blank thw_call never counts as a match.
    ''' </summary>
    Public set_mode As String = "", submode_adi As String = "", thw_call As String = "", time_utc_jst As String = ""
    Public tmp1 As String = "", tmp2 As String = "", tmp3 As String = "", tmp4 As String = ""
    Public tmp5 As String = "", tmp6 As String = "", tmp7 As String = "", tmp8 As String = ""
    Public tmp As String = "", today_ As String = "", transfer_to_external_log As String = "", tx_pwr_adi As String = ""
    Public use_log_file_name As String = "", use_soft As String = "", wsjtx_log_adif As String = "", wsjtx_log_last_QSO_data_str As String = ""
    Public wsjtx_log_last_QSO_data_str_mae As String = "", wsjtx_use_udp_n1mm_to_log As String = "", wsjtx_use_udp_n1mm_to_log_str_mae As String = "", ymd_adi As String = ""
    ''' <summary>
    ''' ymd_utc and hhmm_utc must be "yyyy/MM/dd" and "HH:mm" for UTC_to_JST_sub, whose ParseExact
    ''' throws on anything else.
    ''' </summary>
    Public ymd_jst As String = "", ymd_thw As String = "", ymd_thw_jst As String = "", ymd_thw_utc As String = ""
    Public ymd_utc As String = ""
End Module
