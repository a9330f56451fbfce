''' <summary>
''' Follows a new WSJT-X QSO through Timer8_sub. It is copied to JTDX's log and added to the grid.
''' It is then appended as a tab record to Hamlog.hdb, or sent by WM_COPYDATA when a TThwin window
''' exists. open_window supplies the window Timer8_sub looks for by class and title. The last test
''' calls AppendtoHDB_sub_from_adi_1 directly to check dx_thw and the Rmks fields.
''' </summary>
Public Class HamlogTests
    ''' <summary>
    ''' An empty grid argument leaves out the gridsquare field.
    ''' </summary>
    Private Shared ReadOnly new_qso As String = adif("JA3AAA", "20261215", "231500", "21.075300", "")

    ''' <summary>
    ''' Turns on auto-append and band-type frequency, and sets the Rmks1 order and "J" as the QSL
    ''' string.
    ''' </summary>
    Private Function start_with_wsjtx(ByVal ini_extra As String) As Form1
        setup_two_logs("HamlogHdb_auto_append_flag=Yes" & vbLf & "send_freq_to_thw=Yes" & vbLf & "send_freq_type=Band" & vbLf & _
              "rmks1_koumoku_jun=LogType,TX_PWR,QSLMSG,Comment" & vbLf & "QSL_str=J" & vbLf & ini_extra)
        Return start_form1()
    End Function

    ' THW not running: a QSO added to WSJT-X's log goes to JTDX's log, the grid and Hamlog.hdb.
    <Fact>
    Public Sub New_wsjtx_qso_is_copied_shown_and_appended_to_the_hdb()
        Dim f As Form1 = start_with_wsjtx("time_utc_jst=all_jst")
        Dim wsjtx As Process = open_window("Qt5QWindowIcon", "WSJT-X   v2.6.1   by K1JT et al.")
        Try
            ' The first call takes the log as it is; only what is appended between the two calls
            ' counts as new.
            call_private(f, "Timer8_sub")
            File.AppendAllText(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"), new_qso & vbLf)
            call_private(f, "Timer8_sub")
            Assert.Equal(new_qso, File.ReadAllLines(Path.Combine(share, "JTDX", "wsjtx_log.adi")).Last())
            Assert.Equal("3 JA3AAA", grid_calls(f).Last())
            Dim hdb() As String = File.ReadAllLines(root & "/Hamlog.hdb")
            Assert.Single(hdb)
            ' all_jst turns 23:15 UTC on 12/15 into 26/12/16 08:15J. "21" is the band, "J" comes
            ' from QSL_str, and the last field is 8 because ja_dx_flag_zero is not set.
            Assert.Equal({"JA3AAA", "26/12/16", "08:15J", "-10", "-12", "21", "FT8", "339", "", "J", "", "Japan", "WSJT-X", "", "", "8"}, hdb(0).Split(vbTab))
        Finally
            wsjtx.Kill()
            stop_form1(f)
        End Try
    End Sub

    ' THW not running, the append fails (its folder is missing): one more try, then no more.
    <Fact>
    Public Sub Failed_append_is_tried_once_more_only()
        Dim f As Form1 = start_with_wsjtx("")
        Dim wsjtx As Process = open_window("Qt5QWindowIcon", "WSJT-X   v2.6.1   by K1JT et al.")
        Dim folder As String = Path.Combine(root, "later")
        ' The hdb points into a folder that a task creates 5 s later, so the first append and its
        ' one retry both fail.
        hamlog_hdb_dir = folder & "\Hamlog.hdb"
        Try
            call_private(f, "Timer8_sub")
            File.AppendAllText(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"), new_qso & vbLf)
            Dim folder_made As Task = Task.Delay(5000).ContinueWith(Sub(t) Directory.CreateDirectory(folder))
            call_private(f, "Timer8_sub")
            folder_made.Wait()
            Assert.False(File.Exists(Path.Combine(folder, "Hamlog.hdb")))   ' still trying when the folder came
        Finally
            wsjtx.Kill()
            stop_form1(f)
        End Try
    End Sub

    ' THW running: the QSO goes to the TThwin window with WM_COPYDATA, not to Hamlog.hdb.
    <Fact>
    Public Sub New_qso_goes_to_a_running_thw_by_wm_copydata()
        Dim f As Form1 = start_with_wsjtx("time_utc_jst=all_utc")
        Dim wsjtx As Process = open_window("Qt5QWindowIcon", "WSJT-X   v2.6.1   by K1JT et al.")
        Dim thw As Process = open_window("TThwin", "Turbo HAMLOG")
        Try
            call_private(f, "Timer8_sub")
            File.AppendAllText(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"), new_qso & vbLf)
            call_private(f, "Timer8_sub")
            Assert.False(File.Exists(root & "/Hamlog.hdb"))
            ' Each WM_COPYDATA is stored as a "dwData=" block. The first carries 30 with one byte
            ' "1"; the second carries 720911 with the CRLF-separated record. Its cbData counts one
            ' byte more than the text.
            Dim sent() As String = File.ReadAllText(Path.Combine(root, "windows", thw.Id & ".copydata")).Split({"dwData="}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal("30 cbData=1" & vbLf & "1" & vbLf, sent(0))
            Dim data As String = sent(1).Substring(sent(1).IndexOf(vbLf) + 1, sent(1).Length - sent(1).IndexOf(vbLf) - 2)
            Assert.Equal("720911 cbData=" & (data.Length + 1), sent(1).Substring(0, sent(1).IndexOf(vbLf)))
            ' all_utc keeps 23:15 on 26/12/15 with a U, and the callsign is sent twice.
            Assert.Equal({"JA3AAA", "JA3AAA", "26/12/15", "23:15U", "-10", "-12", "21", "FT8", "339", "", "J", "", "Japan", "WSJT-X", ""}, _
                         data.Split({vbCrLf}, StringSplitOptions.None).Select(Function(x) x.Trim()))
        Finally
            wsjtx.Kill()
            thw.Kill()
            stop_form1(f)
        End Try
    End Sub

    ' The rules of AppendtoHDB_sub_from_adi_1: JA zero range (dx_thw 0, else 8) and the Rmks order.
    <Fact>
    Public Sub Zero_range_is_for_ja_only_and_rmks_follow_their_order()
        Dim f As Form1 = start_with_wsjtx("rmks2_koumoku_jun=Comment,LogType,TX_PWR,QSLMSG")
        Try
            ' With the zero flag, JA3AAA/1 gets dx_thw 0 and DL1AA gets 8. Rmks fields join the
            ' parts in their ini order with spaces, so an empty QSLMSG leaves two spaces.
            ja_dx_flag_zero = "Yes"
            log_type = "JTDX"
            last_qso_data_adif = "<call:8>JA3AAA/1 <tx_pwr:2>50 <comment:5>hello <qso_date:8>20261215 <time_on:4>2315 <eor>"
            tx_pwr_adi = "50" : comment_adi = "hello"  ' as the JTDX parser leaves them
            call_private(f, "AppendtoHDB_sub_from_adi_1")
            Assert.Equal("0", dx_thw)
            Assert.Equal("JTDX 50  hello", rmks1_thw)  ' QSLMSG is empty
            Assert.Equal("hello JTDX 50", rmks2_thw)
            last_qso_data_adif = "<call:5>DL1AA <qso_date:8>20261215 <time_on:4>2315 <eor>"
            call_private(f, "AppendtoHDB_sub_from_adi_1")
            Assert.Equal("8", dx_thw)
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
