Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class Form1

    ''' <summary>
    ''' Byte count of the text sent to the running Hamlog window in send_to_THW_sub, taken from
    ''' LenB(bbuf); each WM_COPYDATA block sets cbData to this value plus one.
    ''' </summary>
    Dim send_str_Len As Integer
    '-----------------------------------------------------------
    '  Sub() 用　定義
    '-----------------------------------------------------------
    Dim hdb_1st_ary(17) As String
    Dim hdb_last_ary(17) As String
    Dim ary_tmp(7) As String
    Dim disp_flag As Integer
    Dim aaa As Integer = 0
    Dim bbb As Integer = 0
    Dim ccc As Integer = 0
    Dim kidou_flag As Integer = 0
    Dim DataGridView1_Widths(9) As Integer
    Dim DataGridView1_Width_now(9) As Integer
    Dim DataGridView1_Widths_ColumnWidthChenged(9) As Integer
    Dim DataGridView1_width_new As Integer
    Dim DataGridView1_width_old As Integer

    ''' <summary>
    ''' Eight display cells for the newest QSO: row number, date, time, call, freq, mode, sent and
    ''' received. add_last_QSO_data_to_DataGridView1_sub_new_adif fills them and adds them to TB as
    ''' one row. AppendtoHDB_sub_from_adi_2 later rebuilds bbuf0 from cells 0 to 5.
    ''' </summary>
    Dim wsjtx_log_last_QSO_data_str_ary(7) As String

    Dim hiritu As Single
    Dim write_index_callsign_sub_flag As Integer = 0

    Dim hdb_ary(15) As String

    ' ---
    '  データグリッドビューに必要なデータセットとテーブル
    ' ---
    Private DS As New DataSet()
    ' DataSet
    Private TB As DataTable = DS.Tables.Add()

    Dim DataTbl(17) As String
    Dim Th As Integer = 0
    Dim Th2 As Integer = 1
    ''' <summary>
    ''' Parallel to koumoku_mei: slot n holds the value of the field named koumoku_mei(n) for the
    ''' QSO being transferred. AppendtoHDB_sub_from_adi_1 fills slots 0 to 3 and builds the two
    ''' remark fields from them.
    ''' </summary>
    Dim koumoku_data(4) As String
    ''' <summary>
    ''' Field names set in Form1_Load. The remark order settings are matched against these names,
    ''' and the matching index, always a single digit from 0 to 3, selects the slot in koumoku_data.
    ''' </summary>
    Dim koumoku_mei(4) As String


    ''' <summary>
    ''' Left and right halves of a callsign split at "/". AppendtoHDB_sub_from_adi_1 keeps the
    ''' shorter half as the prefix passed to the JA/DX check.
    ''' </summary>
    Dim call_l As String
    Dim call_r As String

    Dim Check_TThwin_Kidou_flag As Integer
    ''' <summary>
    ''' Set to 1 once a QSO has been added to the grid or sent to Hamlog. Manual_transfer_to_hdb_sub
    ''' does nothing while it is still 0.
    ''' </summary>
    Dim sent_LogQSO_to_THW_flag As Integer = 0
    ''' <summary>
    ''' Recursion guard. AppendtoHDB_sub_from_adi_2 calls Manual_transfer_to_hdb_sub, which can call
    ''' AppendtoHDB_sub_from_adi_2 again. Holding this at 1 during the nested call limits the retry
    ''' to one pass.
    ''' </summary>
    Dim manual_transfer_flag As Integer = 0
    Dim LogQSO_add_flag As Integer = 0

    Dim Timer1_sub_flag As Integer = 0
    Dim Timer2_sub_flag As Integer = 0
    Dim kidou_ji_flag As Integer = 0
    Dim to_send_str As String
    Dim to_from_str As String
    Dim Cc_str As String
    Dim Bcc_str As String
    Dim Subject_str As String
    Dim Body_str As String


    Dim Attachments_str As String
    ''' <summary>
    ''' Last value of msg that Timer2_Tick has already handled. A new external-log record is
    ''' detected only when msg differs from this value, and send_to_THW_sub also copies msg here.
    ''' </summary>
    Dim msg_mae As String = ""
    ''' <summary>
    ''' Once this is 1, Form1_Activated does nothing, so the choice between listener, UDP and
    ''' polling is made only once. Form1_Load also sets it when the settings dialog is cancelled, so
    ''' no monitoring starts.
    ''' </summary>
    Dim Form1_Activated_flag As Integer
    ''' <summary>
    ''' Stays Nothing until wsjtx_udp_n1mm_start_sub binds it. A non-Nothing value makes any later
    ''' start call return at once, so the port is bound only once.
    ''' </summary>
    Dim udpClient As UdpClient = Nothing
    ''' <summary>
    ''' Port kept as text and parsed with Integer.Parse when the UDP endpoint is built.
    ''' </summary>
    Dim wsjtx_n1mm_port As String
    ''' <summary>
    ''' Printable text of the latest UDP datagram, built by ReceiveCallback. read_udp_n1mm_adif_sub
    ''' reads it, so it must run before ReceiveCallback clears the value at its end.
    ''' </summary>
    Dim str_adi As String = ""

    ''' <summary>
    ''' Startup order matters here. An existing ini is read first. If the stored version is older
    ''' than the program, the saved settings are removed and the settings dialog runs. Next the code
    ''' checks which ADIF logs exist. If neither exists, only the settings dialog runs and the
    ''' program exits. Otherwise the running program is detected, the log is deduplicated and shown,
    ''' and the program is detected again before read_ini_ok_sub applies the settings. With no ini
    ''' at all, the dialog runs and the program restarts once an ini has been written.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Output mode truncates the log on every start. Every later PrintLine(fileNo40, ...)
        ' relies on this handle being open and is gated on the same flag.
        If error_log_flag = 1 Then
            FileOpen(fileNo40, strPath & "error_FT8toThw.log", OpenMode.Output)
            PrintLine(fileNo40, "Private Sub Form1_Load()")
        End If

        ' ----------------------------------------------------------------------
        '   log ファイル作成日付 年月日時分 を求める
        ' ----------------------------------------------------------------------
        tmp = System.DateTime.Now
        ' Builds today_ as year, month and day, then "_", then hour and minute. Right("0" & n, 2)
        ' zero-pads each part, so hour 9 and minute 5 become "0905", while 12 stays "12".
        tmp1 = Now.Year
        tmp2 = Microsoft.VisualBasic.Right("0" & Now.Month, 2)
        tmp3 = Microsoft.VisualBasic.Right("0" & Now.Day, 2)
        tmp4 = Microsoft.VisualBasic.Right("0" & Now.Hour, 2)
        tmp5 = Microsoft.VisualBasic.Right("0" & Now.Minute, 2)
        today_ = tmp1 & tmp2 & tmp3 & "_" & tmp4 & tmp5
        error_log_txt = strPath & "error_log_" & today_ & ".txt"

        LocalApplicationData_path = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Form1_Load_1()")
            PrintLine(fileNo40, "     LocalApplicationData_path : " & LocalApplicationData_path)
        End If
        Check_TThwin_Kidou_flag = 0

        ' The window geometry is restored only when the position file exists. load_posi_Form1
        ' fills the four string globals, and Val converts them to numbers.
        If File.Exists(strPath & "FT8toThw_Form1_posi.ini") = True Then
            load_posi_Form1()
            Me.Top = Val(Form1_Top)
            Me.Left = Val(Form1_Left)
            Me.Height = Val(Form1_Height)
            Me.Width = Val(Form1_Width)
        End If

        Label1.Text = ""
        Label2.Text = ""
        Label3.Text = ""
        Label4.Text = ""
        Label5.Text = ""
        Label6.Text = ""
        Label9.Text = ""
        Label10.Text = ""
        Label11.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        Label14.Text = ""

        ' The order of these names fixes the digit each one contributes when the remark order
        ' settings are matched in AppendtoHDB_sub_from_adi_1, for example "Comment" is digit 2.
        koumoku_mei(0) = "TX_PWR"
        koumoku_mei(1) = "QSLMSG"
        koumoku_mei(2) = "Comment"
        koumoku_mei(3) = "LogType"
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "      Form1_Load_2()")

        End If
        If System.IO.File.Exists(strPath & "FT8toThw.ini") = True Then
            ini_read()
            me_str_1 = " FT8toThw.exe ver " & ver
            me_str_4 = "   @EVVOTEC"
            Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
            ' Versions are compared as numbers scaled by 100. A program ver of 1.25 against a
            ' stored get_ver of 1.24 gives 125 > 124, which forces error logging on and ticks
            ' CheckBox1.
            If Val(ver) * 100 > Val(get_ver) * 100 Then
                error_log = "yes"
            End If
            If error_log = "yes" Then
                CheckBox1.Checked = True  '   デフォルトは："no"
            Else
                CheckBox1.Checked = False
            End If
            ini_write()
            '-----------------------------------------
            'ini ファイルを更新するため FT8toThw.ini の古いバージョンのファイルを削除
            '-----------------------------------------
            If Val(get_ver) * 100 < Val(ver) * 100 Then
                ' Runs only when the stored version is older. The main ini, both form-position
                ' files and the temporary CSV are deleted, the user is warned, Timer8 is stopped,
                ' and the settings form is shown modally so it can write fresh settings.
                Dim fileName1 As String = strPath & "FT8toThw.ini"
                If File.Exists(fileName1) = True Then
                    Dim exist_file As New IO.FileInfo(fileName1)
                    exist_file.Delete()
                End If
                Dim fileName2 As String = strPath & "FT8toThw_Form1_posi.ini"
                If File.Exists(fileName2) = True Then
                    Dim exist_file As New IO.FileInfo(fileName2)
                    exist_file.Delete()
                End If
                Dim fileName2a As String = strPath & "FT8toThw_Form3_posi.ini"
                If File.Exists(fileName2a) = True Then
                    Dim exist_file As New IO.FileInfo(fileName2a)
                    exist_file.Delete()
                End If
                Dim fileName3 = strPath & "FT8toThw_log_tmp.csv"
                If File.Exists(fileName3) = True Then
                    Dim exist_file As New IO.FileInfo(fileName3)
                    exist_file.Delete()
                End If
                MessageBox.Show("JTDX と WSJT-X との同時使用はしないで下さい！")
                MessageBox.Show("[ 設定 ] をして下さい。")
                Timer8.Enabled = False

                Dim Form3 As New Form3()
                Form3.ShowDialog(Me)
                Form3.Dispose()

            End If
            fp1 = 0
            fp2 = 0
            fp3 = 0

            ' fp1 and fp2 record which of the two ADIF logs exist. Their sum decides below whether
            ' the program can run at all.
            If System.IO.File.Exists(LocalApplicationData_path & "\wsjt-x\wsjtx_log.adi") = True Then
                fp1 = 1
                log_type_wsjtx = "WSJT-X"
            End If
            If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\wsjtx_log.adi") = True Then
                fp2 = 1
                log_type_jtdx = "JTDX"
            End If


            fp3 = wsjtx_flag + jtdx_flag
            ' Neither log file exists. The main window is hidden, settings are offered, and the
            ' application then exits.
            If fp1 + fp2 = 0 Then
                Timer8.Enabled = False

                Me.Hide()
                Dim Form3 As New Form3()
                Form3.ShowDialog(Me)
                Form3.Dispose()
                System.Windows.Forms.Application.Exit()   '  log が無ければ終了
            Else
                ' Timer8_sub_1st must run first because it sets log_type and adif_log_file_path,
                ' which kidou_1st_qso_jtdx_wsjtx_sub uses. The second call re-reads the line
                ' counts after deduplication has rewritten the log, so the baseline that
                ' Timer8_sub compares against matches the file as it now stands.
                Timer8_sub_1st()   '  log を読むので log がある時だけ
                kidou_1st_qso_jtdx_wsjtx_sub()
                Timer8_sub_1st()   '  重複削除で書き直した log の件数を取り直す
                read_ini_ok_sub()
            End If
        Else
            ' No ini yet. The settings dialog runs. If it wrote an ini, the application restarts
            ' to load it; otherwise the activation flag is set so no monitoring begins.
            Timer8.Enabled = False
            Dim Form3 As New Form3()
            Form3.ShowDialog(Me)
            Form3.Dispose()
            If System.IO.File.Exists(strPath & "FT8toThw.ini") = True Then   '  OK ならば新しい設定で起動し直す
                System.Windows.Forms.Application.Restart()
            End If
            Form1_Activated_flag = 1   '  キャンセル : 設定が無いので監視はしない
        End If


    End Sub
    ''' <summary>
    ''' Applies the settings that were read. It defaults the Hamlog database path, sets the title,
    ''' loads the cty and qrg tables, and exits if either CSV is absent. It then reads JTDX's TCP
    ''' setting and stops on a mismatch with this program's external-log setting. Finally it sets
    ''' labels and tooltips and, when external-log transfer is on, starts the TCP listener and its
    ''' accept thread.
    ''' </summary>
    Private Sub read_ini_ok_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "Private Sub read_ini_ok_sub()")
        End If
        ' A blank database path falls back to the default Hamlog location.
        If Trim(hamlog_hdb_dir) = "" Then
            hamlog_hdb_dir = "C:\Hamlog\Hamlog.hdb"
        End If

        ffp5 = 0
        ' The third title segment reflects automatic Hamlog transfer. Its blank alternative keeps
        ' the title segments aligned.
        If HamlogHdb_auto_append_flag = "Yes" Then
            me_str_3 = "Hamlog へ自動転送"
        Else
            me_str_3 = "                 "
        End If
        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4

        If log_type_jtdx = "" And log_type_wsjtx <> "" Then
            buf = "Use : " & log_type_wsjtx  ' ログは WSJT-X.ONLY
        End If
        If log_type_jtdx <> "" And log_type_wsjtx = "" Then
            buf = "Use : " & log_type_jtdx   ' ログは JTDX.ONLY
        End If

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_2")
        End If
        '-------------------------------------------
        '  cty.dat から必要データを配列に格納
        '-------------------------------------------
        Directory.CreateDirectory(strPath)

        ' cty_dir.csv must exist before either reader runs, and read_cty_dir_csv_sub runs before
        ' read_cty_dat_sub. Without the file, the user is told and the application is asked to
        ' exit.
        If System.IO.File.Exists(strPath & "cty_dir.csv") = True Then
            read_cty_dir_csv_sub()
            read_cty_dat_sub()
        Else
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "      " & strPath & "cty_dir.csv がありません！")
            End If
            MessageBox.Show(strPath & "cty_dir.csv がありません！")
            System.Windows.Forms.Application.Exit()
        End If
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_3")
        End If

        If System.IO.File.Exists(strPath & "qrg_list.csv") = True Then
            read_qrg_list_csv_sub()
        Else
            If error_log_flag = 1 Then
                PrintLine(fileNo40, "      " & strPath & "qrg_list.csv がありません！")
            End If
            MessageBox.Show(strPath & "qrg_list.csv がありません！")
            System.Windows.Forms.Application.Exit()
        End If

        '--------------------------------
        '   JTDX.ini から EnableTCPConnection を読み出す
        '--------------------------------
        If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") = True Then

            fileName4 = LocalApplicationData_path & "\JTDX\JTDX.ini"   '  JTDX.ini            
            Dim objStreamReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
            buf = "false"
            ' Stops at the first line containing the key. The value is whatever remains after
            ' removing the key, so "EnableTCPConnection=true" yields "true". The flag is left
            ' unchanged if no such line is found.
            Do Until objStreamReader.Peek() = -1
                tmp = objStreamReader.ReadLine()
                If InStr(tmp, "EnableTCPConnection=") > 0 Then
                    buf = Replace(tmp, "EnableTCPConnection=", "")
                    JTDX_EnableTCPConnectio_flag = buf
                    Exit Do
                End If
            Loop
            objStreamReader.Close()
        End If
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_4")
        End If
        Label2.Text = "JTDX.exe EnableTCPConnection : " & JTDX_EnableTCPConnectio_flag
        Label4.Text = "FT8toThw transfer to external log : " & transfer_to_external_log
        Label1.Text = "Hamlog.hdb : " & hamlog_hdb_dir

        ' Mismatch case: JTDX is set to deliver over TCP but this program is not set to listen.
        ' After the OK the application exits so the user can change a setting.
        If JTDX_EnableTCPConnectio_flag = "true" And transfer_to_external_log = "No" Then
            tmp1 = "JTDX.exe EnableTCPConnection　 ：　 " & JTDX_EnableTCPConnectio_flag & vbCrLf
            tmp2 = "FT8toThw の [ 設定 ]  画面   　　    ： 　" & transfer_to_external_log & vbCrLf
            tmp3 = vbCrLf
            tmp4 = "現在の設定では TCPConnectio は使えません。" & vbCrLf
            tmp5 = "使うには FT8toThw 側を　Yes　にする必要があります。" & vbCrLf
            tmp6 = "このままでは JTDX 側がタイムエラーになります。" & vbCrLf
            tmp7 = "TCP 機能を使わなくても Hamlog に転送出来ます。" & vbCrLf & vbCrLf
            tmp8 = "終了しますので設定を変更して下さい？"
            tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5 & tmp6 & tmp7 & tmp8
            Dim answer As DialogResult = MessageBox.Show(tmp, "質問", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If answer = Windows.Forms.DialogResult.OK Then
                System.Windows.Forms.Application.Exit()
            End If
        End If
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_5")
        End If

        ' Opposite mismatch: this program would listen but JTDX will not connect. Yes continues
        ' without TCP; No exits, and End ends the process immediately.
        If JTDX_EnableTCPConnectio_flag = "false" And transfer_to_external_log = "Yes" Then
            tmp1 = "JTDX.exe EnableTCPConnection　 ：　 " & JTDX_EnableTCPConnectio_flag & vbCrLf
            tmp2 = "FT8toThw の [ 設定 ]  画面   　　    ： 　" & transfer_to_external_log & vbCrLf
            tmp3 = vbCrLf
            tmp4 = "現在の設定では TCPConnectio は使えません。" & vbCrLf
            tmp5 = "使うには JTDX 側を　true　にする必要があります。" & vbCrLf
            tmp3 = "TCP 機能を使わなくても Hamlog に転送出来ます。" & vbCrLf & vbCrLf
            tmp6 = "TCPConnectio を使わないで処理を続行しますか？"
            tmp = tmp1 & tmp2 & tmp3 & tmp4 & tmp5 & tmp6
            Dim result As DialogResult = MessageBox.Show(tmp, "質問", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If result = System.Windows.Forms.DialogResult.Yes Then
            ElseIf result = System.Windows.Forms.DialogResult.No Then
                System.Windows.Forms.Application.Exit()
                End
            End If
        End If
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_6")
        End If
        '-----------------------------------
        '　Hamlog 時刻の表示内容を決める
        '-----------------------------------
        If time_utc_jst = "all_utc" Then
            ' Maps the time-mode setting to label text. A blank setting is normalised to
            ' "all_utc", so later code sees one of the three known values.
            buf = "全て UTC"
        ElseIf time_utc_jst = "all_jst" Then
            buf = "全て JST"
        ElseIf time_utc_jst = "ja_jst" Then
            buf = "JA 局のみ JST"
        ElseIf time_utc_jst = "" Then
            time_utc_jst = "all_utc"
            buf = "全て UTC"
        End If
        '---------------------------------
        '   tool tips
        '---------------------------------
        ToolTip1 = New ToolTip(Me.components)
        ToolTip1.InitialDelay = 1000
        ToolTip1.ReshowDelay = 1000
        ToolTip1.AutoPopDelay = 10000
        ToolTip1.SetToolTip(Me.Button1, "Hamlog への最後の転送データをテスト転送する。重複する事もあるので要注意！")
        ToolTip1.SetToolTip(Me.CheckBox1, strPath & "error_FT8toThw.log")
        ToolTip1.ShowAlways = True

        Label3.Text = "Hamlog 時刻 : " & buf

        ' The test-transfer button stays disabled until a QSO has been added or transferred; those
        ' paths set Enabled back to True.
        Button1.Enabled = False   '   初期値は　転送テスト　すでに転送済み
        Label10.Text = ""


        If auto_sent_to_eqsl = "Yes" Then
            Label6.Text = "eQSL.cc へ自動転送"
        Else
            Label6.Text = ""
        End If
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  read_ini_ok_sub()_7")
        End If
        ' myListener_open_falg starts at 0 and becomes 1 only when a listener is created.
        ' Form1_Activated checks it so a second listener is not opened on the same port.
        fileName_Length_mae = 0
        Label5.Text = ""
        myListener_open_falg = 0
        '-------------------------
        '  外部ログ　として HamLogへ　転送する
        '-------------------------------
        If transfer_to_external_log = "Yes" Then
            ' Fixed TCP port for external-log delivery. Timer2 then polls every 2000 ms for a
            ' changed msg.
            Dim port As Integer = 52001
            ' A blank IPAddress setting binds all local interfaces; any other value must parse as
            ' an address or the endpoint cannot be built.
            Dim localEP As New System.Net.IPEndPoint(If(IPAddress = "", System.Net.IPAddress.Any, System.Net.IPAddress.Parse(IPAddress)), port)
            ' Timer2 is enabled here and its Interval then set to 2000 ms; Timer2_Tick does
            ' nothing unless transfer_to_external_log is "Yes".
            Timer2.Enabled = True
            Timer2.Interval = 2000
            myListener_open_falg = 1
            '----------------------
            '  Listen 開始
            '----------------------
            myListener = New System.Net.Sockets.TcpListener(localEP)
            myListener.Start()
            '----------------------
            'クライアントからの接続要求を待機するスレッド
            '----------------------
            Dim listenThread As New System.Threading.Thread( _
                New System.Threading.ThreadStart(AddressOf ServerThread))
            listenThread.Start()
        Else
            Timer2.Enabled = False
        End If
        TextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Runs its body once. It picks the running program from the flags set by Timer8_sub_1st, and
    ''' JTDX wins when both are set. JTDX with external-log transfer uses the TCP listener, opened
    ''' here only if read_ini_ok_sub did not open it. WSJT-X with the UDP option uses the UDP
    ''' receiver. Every other case falls back to Timer8, which polls the log files every 2000 ms.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "  Private Sub Form1_Activated()")
        End If
        If Form1_Activated_flag = 0 Then
            '---------------------------
            '  起動中の WSJT-X か JTDX の　外部ログ転送パラメータを調べる
            '-----------------------------
            ListBox3.Items.Clear()
            If jtdx_flag = 1 Then
                kidou_exe_name = "JTDX"
            ElseIf wsjtx_flag = 1 Then
                kidou_exe_name = "WSJT-X"
            End If
            Label9.Text = kidou_exe_name
            If kidou_exe_name = "JTDX" Then
                If transfer_to_external_log = "Yes" Then
                    If myListener_open_falg = 0 Then  '  read_ini_ok_sub で開いていなければ
                        Dim port As Integer = 52001
                        Dim localEP As New System.Net.IPEndPoint(If(IPAddress = "", System.Net.IPAddress.Any, System.Net.IPAddress.Parse(IPAddress)), port)
                        Timer2.Enabled = True
                        Timer2.Interval = 2000
                        myListener_open_falg = 1
                        '----------------------
                        '  Listen 開始
                        '----------------------
                        myListener = New System.Net.Sockets.TcpListener(localEP)
                        myListener.Start()
                        '----------------------
                        'クライアントからの接続要求を待機するスレッド
                        '----------------------
                        Dim listenThread As New System.Threading.Thread( _
                            New System.Threading.ThreadStart(AddressOf ServerThread))
                        listenThread.Start()
                    End If
                Else
                    Timer8.Interval = 2000
                    Timer8.Enabled = True
                End If
            ElseIf kidou_exe_name = "WSJT-X" Then
                If wsjtx_use_udp_n1mm_to_log = "Yes" Then
                    wsjtx_udp_n1mm_start_sub()
                Else
                    Timer8.Interval = 2000
                    Timer8.Enabled = True
                End If
            Else
                Timer2.Enabled = False
                Timer8.Interval = 2000
                Timer8.Enabled = True
            End If
            Form1_Activated_flag = 1
        End If
    End Sub

    ''' <summary>
    ''' Input reads comma-delimited fields from the file. Each field is matched by its key prefix,
    ''' so the order of keys does not matter and a later duplicate key overwrites an earlier one.
    ''' </summary>
    Private Sub load_posi_Form1()
        fileName5 = strPath & "FT8toThw_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Input)
        Do While Not EOF(fileNo5)
            Input(fileNo5, tmp)
            If InStr(tmp, "Form1_Top=") > 0 Then
                Form1_Top = Replace(tmp, "Form1_Top=", "")
            End If
            If InStr(tmp, "Form1_Left=") > 0 Then
                Form1_Left = Replace(tmp, "Form1_Left=", "")
            End If
            If InStr(tmp, "Form1_Height=") > 0 Then
                Form1_Height = Replace(tmp, "Form1_Height=", "")
            End If
            If InStr(tmp, "Form1_Width=") > 0 Then
                Form1_Width = Replace(tmp, "Form1_Width=", "")
            End If
        Loop
        FileClose(fileNo5)
    End Sub
    ''' <summary>
    ''' Writes the four key=value lines that load_posi_Form1 parses. Output mode replaces the
    ''' previous file.
    ''' </summary>
    Private Sub save_posi_Form1()
        Form1_Top = Me.Top.ToString
        Form1_Left = Me.Left.ToString
        Form1_Height = Me.Height.ToString
        Form1_Width = Me.Width.ToString
        fileName5 = strPath & "FT8toThw_Form1_posi.ini"
        FileOpen(fileNo5, fileName5, OpenMode.Output)
        PrintLine(fileNo5, "Form1_Top=" & Form1_Top)
        PrintLine(fileNo5, "Form1_Left=" & Form1_Left)
        PrintLine(fileNo5, "Form1_Height=" & Form1_Height)
        PrintLine(fileNo5, "Form1_Width=" & Form1_Width)
        FileClose(fileNo5)
    End Sub

    '-----------------------------------------------------------------------
    '  メニュー「終了」をクリック（ExitToolStripMenuItem_Click）
    '-----------------------------------------------------------------------
    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        ' Closes the error-log handle before Exit_sub so the log is flushed. It then deletes
        ' error_JT65toThw.log if present; the error_FT8toThw.log written this session is kept.
        If error_log_flag = 1 Then
            Dim fileName1 As String
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "Private Sub Exit_sub()")
            FileClose(fileNo40)
            fileName1 = strPath & "error_JT65toThw.log"
            If File.Exists(fileName1) = True Then
                Dim exist_file As New IO.FileInfo(fileName1)
                exist_file.Delete()
            End If
        End If

        Exit_sub()
    End Sub

    ''' <summary>
    ''' Saves the window geometry, stops both timers, and stops the TCP listener before asking the
    ''' application to exit.
    ''' </summary>
    Private Sub Exit_sub()
        '  Application.Exit() raises FormClosing again, which calls Exit_sub once more
        Static exit_flag As Integer = 0
        If exit_flag = 1 Then Exit Sub
        exit_flag = 1
        Form1_Top = Me.Top
        Form1_Left = Me.Left
        Form1_Height = Me.Height
        Form1_Width = Me.Width
        save_posi_Form1()
        Timer8.Enabled = False
        Timer2.Enabled = False
        If transfer_to_external_log = "Yes" Then
            ' Only a listener actually created, as recorded by the flag, is stopped. Each client
            ' slot is then checked; slots that are Nothing or disconnected are skipped.
            If myListener_open_falg = 1 Then
                myListener.Stop()
                For i As Integer = 0 To myClient.GetLength(0) - 1
                    '----------------------
                    '接続しているクライアントすべてを切断する
                    '先にMyClient.objStm.Close()するとエラーになる
                    '----------------------
                    If Not (myClient(i) Is Nothing) AndAlso (myClient(i).objSck.Connected) Then
                        myClient(i).objStm.Close()
                        myClient(i).objSck.Close()
                    End If
                Next i

            End If
        End If
        System.Windows.Forms.Application.Exit()
    End Sub
    '-------------------------------------------------------------------------
    '  Form1を閉じる時に終了処理を行う（Form1_FormClosing）
    '-------------------------------------------------------------------------
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '------------------------------
        '   終了処理を行うサブルーチン
        '------------------------------
        Exit_sub()
    End Sub


    ''' <summary>
    ''' Paints every part of the row header except ContentForeground. Not on the flag sets all the
    ''' other bits, so the background and borders appear but no header text or glyph is drawn.
    ''' </summary>
    Public Class dgvRowHeaderCell
        Inherits DataGridViewRowHeaderCell

        Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentForeground)
        End Sub
    End Class

    ''' <summary>
    ''' Same paint filter as dgvRowHeaderCell, applied to column header cells, so column headers
    ''' draw without their text.
    ''' </summary>
    Public Class dgvColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentForeground)
        End Sub
    End Class

    ''' <summary>
    ''' Resets columns, binding and styles only when the grid has rows; an empty grid is returned
    ''' unchanged.
    ''' </summary>
    Private Sub DGVClear(ByVal dgv As DataGridView) ' データグリッドビューの初期化
        With dgv
            If .Rows.Count > 0 Then
                .Columns.Clear()             ' 列クリア
                .DataSource = Nothing        ' データソース解除

                '書式設定           　
                .DefaultCellStyle = Nothing       ' セル書式
                .RowHeadersDefaultCellStyle = Nothing       ' 行ヘッダー書式
                .RowHeadersVisible = True                   ' 行ヘッダー表示
                .RowTemplate.Height = 21                    ' 行の高さ
                .ColumnHeadersDefaultCellStyle = Nothing    ' 列ヘッダー書式
                .ColumnHeadersVisible = True                ' 列ヘッダー表示
                .ColumnHeadersHeight = 23                   ' 列ヘッダーの高さ
                .TopLeftHeaderCell = Nothing                ' 左上ヘッダーセル
                .AlternatingRowsDefaultCellStyle = Nothing  ' 奇数偶数色分け
                .AdvancedCellBorderStyle.All = DataGridViewAdvancedCellBorderStyle.Single ' セル罫線くっきり表示
                .GridColor = SystemColors.ControlDark       ' グリッドライン色
                .Refresh()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the initial grid from FT8toThw_log_tmp.csv, which read_1st_qso_jtdx_wsjtx_sub writes.
    ''' Each CSV line becomes a numbered row in TB, and its call and grid are added to the lookup
    ''' lists used by Button2_sub_2. The grid is then bound, widened and scrolled to the end.
    ''' Finally the last row is recorded as a comma string.
    ''' </summary>
    Private Sub disp_1st_wsjtx_log_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "Private Sub disp_1st_wsjtx_log_sub()")
        End If

        ' The grid is hidden while it is rebuilt and shown again once binding and column widths
        ' are set.
        DataGridView1.Visible = False
        '----------------------------------------------------
        '  log 初めの　データグリッドビュー　データ表示内容決定
        '----------------------------------------------------
        '  ---
        '   データグリッドビューデータのクリア
        ' ---
        DataGridView1.DefaultCellStyle.Font = New Font("MSゴシック", 9)
        DGVClear(DataGridView1)
        If DataGridView1.Rows.Count > 2 Then
            DataGridView1.Columns.Clear() ' 列クリア
            DataGridView1.DataSource = Nothing ' データソース解除
            DataGridView1.Refresh()
        End If
        '----------------------------------
        '  列幅を決める
        '-----------------------------------
        Dim koumoku_Width(10) As Integer
        'No.|Date|Time|Callsign|Freq|Mode|His|My|
        koumoku_Width(0) = 50
        koumoku_Width(1) = 75
        koumoku_Width(2) = 50
        koumoku_Width(3) = 100
        koumoku_Width(4) = 80
        koumoku_Width(5) = 40
        koumoku_Width(6) = 35
        koumoku_Width(7) = 35
        '------------------------------------
        '  書き込み済み項目名を作る
        '------------------------------------
        TB.Columns.Add("No", Type.GetType("System.String"))
        ' TB is the form-wide table. These eight string columns must line up with the
        ' eight-element row arrays and with column indexes 0 to 7, which the click and lookup
        ' handlers read directly.
        TB.Columns.Add("Date", Type.GetType("System.String"))
        TB.Columns.Add("Time", Type.GetType("System.String"))
        TB.Columns.Add("Callsign", Type.GetType("System.String"))
        TB.Columns.Add("Freq", Type.GetType("System.String"))
        TB.Columns.Add("Mode", Type.GetType("System.String"))
        TB.Columns.Add("His", Type.GetType("System.String"))
        TB.Columns.Add("My", Type.GetType("System.String"))
        DataGridView1.RowHeadersVisible = False
        fileName4 = strPath & "FT8toThw_log_tmp.csv"

        If System.IO.File.Exists(fileName4) = True Then
            Dim strAry(7) As String  ' データ読み込み用
            fileName10 = strPath & "FT8toThw_log_tmp.csv"
            Dim objStreamReader As New System.IO.StreamReader(fileName10, System.Text.Encoding.Default)
            ffp = 1
            Do Until objStreamReader.Peek() = -1
                tmp = objStreamReader.ReadLine()
                If error_log_flag = 1 Then
                    If InStr(tmp, ",") = 0 Then
                        PrintLine(fileNo40, "    この行には , が含まれていません。")
                    End If
                End If
                ' CSV fields are date, time, call, grid, freq, mode, sent, received and a W/J
                ' source tag. Field 3, the grid, is not shown but goes into call_grid_ary_grid at
                ' the same index as its call.
                Dim ary() As String = tmp.Split(","c)
                ' Row numbers are right-aligned to four characters: 7 becomes "   7". Right keeps
                ' only the last four characters, so 12345 becomes "2345".
                strAry(0) = Microsoft.VisualBasic.Right("    " & ffp.ToString, 4)
                strAry(1) = ary(0)  'ymd_adi
                strAry(2) = ary(1)   'hhmm_adi
                strAry(3) = UCase(ary(2)) 'UCase(call_adi)
                strAry(4) = ary(4)    'freq_adi
                strAry(5) = ary(5)   'mode_adi
                strAry(6) = ary(6)  'sent_adi
                strAry(7) = ary(7)   'rcvd_adi
                TB.Rows.Add(strAry)
                call_grid_ary_call.Add(UCase(ary(2)))
                call_grid_ary_grid.Add(ary(3))
                ffp = ffp + 1
            Loop
            objStreamReader.Close()
            ' After the loop, tmp holds the last line read, so both copies of the last QSO start
            ' as the final CSV line.
            wsjtx_log_last_QSO_data_str = tmp
            wsjtx_log_last_QSO_data_str_mae = tmp
            DataGridView1.DataSource = TB
            ' ===
            '  列幅変更
            ' ===
            For i As Integer = 0 To 7
                DataGridView1.Columns(i).Width = koumoku_Width(i)
            Next i
            ' The view is scrolled to the newest row only when the window is in its normal state.
            If Me.WindowState = FormWindowState.Normal Then
                DataGridView1.FirstDisplayedScrollingRowIndex =
                DataGridView1.Rows.Count - 1
            End If
        End If
        '----------------------
        '   データグリッド表示
        '----------------------
        DataGridView1.Visible = True
        '----------------------
        '  最終行の項目を　buf　に書き込む
        '----------------------
        buf = ""
        ' Index Rows.Count - 2 is read as the last QSO, one above the trailing new-row entry, as
        ' in the other grid readers on this form. Columns 1 to 7 are joined with commas into the
        ' "date,time,call,freq,mode,his,my" form.
        For i As Integer = 1 To 6
            buf = buf & DataGridView1.Item(i, DataGridView1.Rows.Count - 2).Value & ","
        Next
        buf = buf & DataGridView1.Item(7, DataGridView1.Rows.Count - 2).Value
        DataGridView1_last_qso_data = buf
        wsjtx_log_last_QSO_data_str_mae = buf
        kidou_ji_flag = 1
    End Sub
    ''' <summary>
    ''' Same grid rebuild as disp_1st_wsjtx_log_sub, but it reads jtdx_log_adif directly and treats
    ''' each line as comma fields with the same column mapping. It neither fills the call/grid
    ''' lookup lists nor records the last-row string.
    ''' </summary>
    Private Sub read_1st_wsjtx_log_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "Private Sub read_1st_wsjtx_log_sub()")
        End If
        DataGridView1.Visible = False
        '----------------------------------------------------
        '  log 初めの　データグリッドビュー　データ表示内容決定
        '----------------------------------------------------
        '  ---
        '   データグリッドビューデータのクリア
        ' ---
        DataGridView1.DefaultCellStyle.Font = New Font("MSゴシック", 9)
        DGVClear(DataGridView1)
        If DataGridView1.Rows.Count > 2 Then
            DataGridView1.Columns.Clear() ' 列クリア
            DataGridView1.DataSource = Nothing ' データソース解除
            DataGridView1.Refresh()
        End If
        '----------------------------------
        '  列幅を決める
        '-----------------------------------
        Dim koumoku_Width(18) As Integer
        'No.|Date|Time|Callsign|Freq|Mode|His|My|
        '  項目毎の列幅
        koumoku_Width(0) = 50
        koumoku_Width(1) = 70
        koumoku_Width(2) = 50
        koumoku_Width(3) = 100
        koumoku_Width(4) = 80
        koumoku_Width(5) = 40
        koumoku_Width(6) = 35
        koumoku_Width(7) = 35
        '------------------------------------
        '  書き込み済み項目名を作る
        '------------------------------------
        TB.Columns.Add("No", Type.GetType("System.String"))
        TB.Columns.Add("Date", Type.GetType("System.String"))
        TB.Columns.Add("Time", Type.GetType("System.String"))
        TB.Columns.Add("Callsign", Type.GetType("System.String"))
        TB.Columns.Add("Freq", Type.GetType("System.String"))
        TB.Columns.Add("Mode", Type.GetType("System.String"))
        TB.Columns.Add("His", Type.GetType("System.String"))
        TB.Columns.Add("My", Type.GetType("System.String"))

        ' use_log_file_name is also set here, so later readers see the JTDX log as the current
        ' file.
        use_log_file_name = jtdx_log_adif
        fileName10 = use_log_file_name
        DataGridView1.RowHeadersVisible = False
        If System.IO.File.Exists(fileName10) = True Then
            Dim strAry(7) As String  ' データ読み込み用
            Dim objStreamReader As New System.IO.StreamReader(fileName10, System.Text.Encoding.Default)
            ' ---
            '  DataGridView1 を作る為 log の番号を付ける
            ' ---
            ffp = 1
            Do Until objStreamReader.Peek() = -1
                tmp = objStreamReader.ReadLine()
                If error_log_flag = 1 Then
                    If InStr(tmp, ",") = 0 Then
                        PrintLine(fileNo40, "    この行には , が含まれていません。")
                    End If
                End If
                ' The same field indexes are used as in the CSV: 0-2 date, time and call, 4-7
                ' freq, mode, sent and received. A line with fewer than eight comma fields cannot
                ' fill strAry.
                Dim ary() As String = tmp.Split(","c)
                strAry(0) = Microsoft.VisualBasic.Right("    " & ffp.ToString, 4)
                strAry(1) = ary(0)
                strAry(2) = ary(1)
                strAry(3) = UCase(ary(2))
                strAry(4) = ary(4)
                strAry(5) = ary(5)
                strAry(6) = ary(6)
                strAry(7) = ary(7)
                TB.Rows.Add(strAry)
                ffp = ffp + 1
            Loop
            objStreamReader.Close()
            wsjtx_log_last_QSO_data_str = tmp
            wsjtx_log_last_QSO_data_str_mae = tmp
            DataGridView1.DataSource = TB
            ' ===
            '  列幅変更
            ' ===
            For i As Integer = 0 To 7
                DataGridView1.Columns(i).Width = koumoku_Width(i)
            Next i
            If Me.WindowState = FormWindowState.Normal Then
                DataGridView1.FirstDisplayedScrollingRowIndex =
                DataGridView1.Rows.Count - 1
            End If
        End If
        '----------------------
        '   データグリッド表示
        '----------------------
        DataGridView1.Visible = True

    End Sub
    '------------------------------------
    '   Resize Window
    '   Form1 の Sizeに合わせて
    '      DataGridView1,Button1,Button2,TextBox1,Label10 などの位置とサイズを変更
    '------------------------------------
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Layout follows the grid, which sits at top 105 and is 40 px narrower and 200 px shorter
        ' than the form. For a form 600 high the grid is 400, Button2 and Button3 sit at 530,
        ' TextBox1 at 532, and Label10 at 510.
        With DataGridView1
            .Top = 105
            .Width = Me.Width - 40
            .Height = Me.Height - 200
            Button1.Left = .Width - 95
            Button2.Top = .Height + 130
            Button3.Top = .Height + 130
            TextBox1.Top = .Height + 132
            Label6.Top = .Height + 132
            CheckBox1.Top = .Height + 132
            Label10.Top = .Height + 110
            Label7.Top = .Height + 110
            Label5.Top = .Height + 110
        End With
    End Sub
    '------------------------------------
    '  DataGridView1　の最終データを　buf　に書き込む
    '------------------------------------
    Private Sub read_DataGridView1_last_data_sub()
        ' Same last-row capture as the end of disp_1st_wsjtx_log_sub. It refreshes
        ' DataGridView1_last_qso_data and the comparison copy after rows change.
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "read_DataGridView1_last_data_sub()")
        End If
        buf = ""
        For i As Integer = 1 To 6
            buf = buf & DataGridView1.Item(i, DataGridView1.Rows.Count - 2).Value & ","
        Next
        buf = buf & DataGridView1.Item(7, DataGridView1.Rows.Count - 2).Value
        DataGridView1_last_qso_data = buf
        wsjtx_log_last_QSO_data_str_mae = buf
    End Sub


    Private Sub add_last_QSO_data_to_DataGridView1_sub_new_adif()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "add_last_QSO_data_to_DataGridView1_sub_new_adif")
        End If
        ' RowCount includes the trailing new-row entry that the -2 indexing elsewhere relies on.
        ' After N data rows the new row is therefore numbered N+1.
        ffp = DataGridView1.RowCount
        ' A blank last_qso_data_csv adds nothing and leaves Button1 and the sent flag unchanged.
        If Trim(last_qso_data_csv) <> "" Then
            '--------------------------------
            ' last_qso_data_csv からデータを作る
            '--------------------------------
            If error_log_flag = 1 Then
                If InStr(last_qso_data_csv, ",") = 0 Then
                    PrintLine(fileNo40, "    この行には , が含まれていません。")
                End If
            End If
            ' CSV layout as in read_1st_qso_jtdx_wsjtx_sub. Field 3, the grid, is skipped, so the
            ' row array takes fields 0-2 and 4-7.
            Dim ary() As String = last_qso_data_csv.Split(","c)
            wsjtx_log_last_QSO_data_str_ary(0) = Microsoft.VisualBasic.Right("    " & ffp.ToString, 4)
            wsjtx_log_last_QSO_data_str_ary(1) = ary(0)  'Date
            wsjtx_log_last_QSO_data_str_ary(2) = ary(1)  'Time
            wsjtx_log_last_QSO_data_str_ary(3) = ary(2)   'call_adi
            wsjtx_log_last_QSO_data_str_ary(4) = ary(4)    'freq_adi
            wsjtx_log_last_QSO_data_str_ary(5) = ary(5)   'mode_adi
            wsjtx_log_last_QSO_data_str_ary(6) = ary(6)  'sent_adi
            wsjtx_log_last_QSO_data_str_ary(7) = ary(7)   'rcvd_adi
            TB.Rows.Add(wsjtx_log_last_QSO_data_str_ary)
            bbuf0 = ""
            ' Label10 shows the first six cells separated by spaces: number, date, time, call,
            ' freq and mode.
            For i As Integer = 0 To 5
                bbuf0 = bbuf0 & wsjtx_log_last_QSO_data_str_ary(i) & " "
            Next
            '-------------------------------------------
            '   最後の表示セル
            '-------------------------------------------
            If Me.WindowState = FormWindowState.Normal Then
                DataGridView1.FirstDisplayedScrollingRowIndex =
                DataGridView1.Rows.Count - 1
            End If
            '-------------------------------------------
            Label10.Text = bbuf0
            Label10.Refresh()
            ' Marks that a QSO is available, which lets Button1 and Manual_transfer_to_hdb_sub
            ' resend it.
            sent_LogQSO_to_THW_flag = 1
            Button1.Enabled = True
        End If
    End Sub

    '*******************************************************************************
    '  ConfigToolStripMenuItem "[ 設定 ]" click
    '*******************************************************************************

    Private Sub ConfigToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfigToolStripMenuItem.Click
        ' Both timers stop so no transfer fires while the dialog is open; Restart then reloads
        ' every setting from the new ini.
        Timer8.Enabled = False
        Timer2.Enabled = False
        Dim Form3 As New Form3()
        Form3.ShowDialog(Me)
        Form3.Dispose()
        System.Windows.Forms.Application.Restart()   '  新しい設定で起動し直す
    End Sub
    '----------------------------------------------------------------------------
    '    log から Hamlog へ転送する項目を作る
    '----------------------------------------------------------------------------
    Private Sub AppendtoHDB_sub_from_adi_1()
        ' Parses last_qso_data_adif into the *_thw globals that both transfer paths send, so it
        ' must run before AppendtoHDB_sub_from_adi_2 or send_to_THW_sub. A blank record returns
        ' early and leaves the previous values in place.
        If Trim(last_qso_data_adif) <> "" Then
            Dim n_read As Integer
            Dim n_write As Integer
            Dim i As Integer
            If error_log_flag = 1 Then
                If InStr(last_qso_data_adif, "<") = 0 Then
                    PrintLine(fileNo40, "    この行には < が含まれていません。")
                End If
            End If
            ' read_adif_sub reads its input only from adif_sub_str, so the record is copied there
            ' first.
            adif_sub_str = last_qso_data_adif
            '--------------------------------------
            '  log 追記データ読み込み、項目単位に分離
            '-------------------------------------
            read_adif_sub()
            '----------------------------------
            '   入れるデーターをセット
            '----------------------------------
            thw_call = call_adi.ToUpper
            ' get_THW_code_and_qth_sub is called with calls_chk set to the full uppercase call. It
            ' supplies get_code and entity_name, which are used below as the code and QTH.
            call_thw = thw_call
            calls_chk = thw_call
            get_THW_code_and_qth_sub()
            '-----------------------------------------------
            '   ymd_adi をTHW 用に作る
            '-----------------------------------------------
            If InStr(ymd_adi, "-") > 0 Then
                ' Dates are normalised to slash form. A dashed date is cut at fixed positions, a
                ' slashed date is kept, and an eight-digit YYYYMMDD is split into 4, 2 and 2
                ' characters as YYYY/MM/DD.
                buf0 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                buf1 = Mid(ymd_adi, 6, 2)
                buf2 = Microsoft.VisualBasic.Right(ymd_adi, 2)
                adi_date = buf0 & "/" & buf1 & "/" & buf2
            ElseIf InStr(ymd_adi, "/") > 0 Then
                adi_date = ymd_adi
            Else
                buf0 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                buf1 = Mid(ymd_adi, 5, 2)
                buf2 = Mid(ymd_adi, 7, 2)  ' ADIF の値の後ろには空白がある
                adi_date = buf0 & "/" & buf1 & "/" & buf2
            End If
            ymd_utc = adi_date
            ymd_thw_utc = adi_date

            '-----------------------------------------------
            '   hhmm_adi をTHW 用に作る
            '-----------------------------------------------
            If InStr(hhmm_adi, ":") > 0 Then
                ' "12:34" takes characters 1-2 and 4-5, and "1234" takes the left and right pairs.
                ' Either way hhmm_utc is "12:34" and the UTC field is "12:34U".
                buf3 = Microsoft.VisualBasic.Left(hhmm_adi, 2)
                buf4 = Mid(hhmm_adi, 4, 2)
            ElseIf InStr(hhmm_adi, ":") = 0 Then
                buf3 = Microsoft.VisualBasic.Left(hhmm_adi, 2)
                buf4 = Microsoft.VisualBasic.Right(hhmm_adi, 2)
            End If
            hhmm_thw_utc = buf3 & ":" & buf4 & "U"
            hhmm_utc = buf3 & ":" & buf4
            ' UTC_to_JST_sub works from the ymd_utc and hhmm_utc values just set; its ymd_jst and
            ' hhmm_jst results feed the JST choice below.
            UTC_to_JST_sub()

            '-------------------------------------
            '  JA_chk 計算したいのでコピー
            '-------------------------------------
            '     読み込んだCALLから　「/数字」「/QRP」と「/P」と「/M」を削除  
            calls_chk = call_adi
            ' Portable and operating suffixes are removed before the prefix test. "/QRPP" goes
            ' before "/QRP" and "/MM" before "/M"; in the other order, "/QRPP" would leave a stray
            ' "P" and "/MM" a stray "M".
            For j As Integer = 0 To 9
                calls_chk = Replace(calls_chk, "/" & j, "")
            Next j
            calls_chk = Replace(calls_chk, "/QRPP", "")
            calls_chk = Replace(calls_chk, "/QRP", "")
            calls_chk = Replace(calls_chk, "/P", "")
            calls_chk = Replace(calls_chk, "/MM", "")
            calls_chk = Replace(calls_chk, "/M", "")

            '-----------------------------------------------
            ' "/" が含まれていれば文字の短い方をとる
            '-----------------------------------------------
            If InStr(calls_chk, "/") <> 0 Then
                ' Only the first two parts count. The shorter one is kept as the prefix:
                ' "KH6/CALL1" keeps "KH6" because 3 < 5. Equal lengths keep the right part.
                Dim ary() As String = calls_chk.Split("/"c)
                call_l = ary(0)
                call_r = ary(1)
                If Len(call_l) < Len(call_r) Then
                    calls_chk = call_l
                Else
                    calls_chk = call_r
                End If
            End If
            '-----------------------
            ' calls_chk から　JA　または DX を求める
            '------------------------
            Call check_JA_DX_sub()
            '----------------------------------------
            '  UTC or JST を選択
            '----------------------------------------
            ymd_thw_jst = Microsoft.VisualBasic.Right(ymd_jst, 8)
            ' The JST time carries a "J" suffix, and Right(ymd_jst, 8) keeps the last eight
            ' characters, turning YYYY/MM/DD into YY/MM/DD.
            hhmm_thw_jst = hhmm_jst & "J"
            ' Only the three known modes assign ymd_thw and hhmm_thw. Any other value leaves them
            ' as they were for the previous QSO; read_ini_ok_sub turns a blank setting into
            ' "all_utc".
            If time_utc_jst = "all_utc" Then
                ymd_thw = ymd_thw_utc
                hhmm_thw = hhmm_thw_utc
            ElseIf time_utc_jst = "ja_jst" Then
                '----------------------------
                '   ja_jst なので JA だけ JST で他は UTC
                '----------------------------
                If ja_dx_chk = "ja" Then
                    ymd_thw = ymd_thw_jst
                    hhmm_thw = hhmm_thw_jst
                Else
                    ymd_thw = ymd_thw_utc
                    hhmm_thw = hhmm_thw_utc
                End If
            ElseIf time_utc_jst = "all_jst" Then
                ymd_thw = ymd_thw_jst
                hhmm_thw = hhmm_thw_jst
            End If

            sent_thw = sent_adi
            rcvd_thw = rcvd_adi
            ' Frequency handling follows the settings. "Real_frequency" keeps the ADIF value,
            ' other types pass freq_adi through check_qrg_freq_sub, and frequency sending off
            ' gives a blank.
            If send_freq_to_thw = "Yes" Then
                If send_freq_type = "Real_frequency" Then
                    freq_thw = freq_adi
                Else
                    check_qrg_freq = freq_adi
                    Call check_qrg_freq_sub()
                End If
                ' Pads or cuts the decimals to three places: "7.07" becomes "7.070" from
                ' Left("07000", 3), and "14.0745" becomes "14.074". A value with no point is left
                ' alone.
                If InStr(freq_thw, ".") > 0 Then
                    Dim ary() As String = freq_thw.Split("."c)
                    freq_thw = ary(0) & "." & Microsoft.VisualBasic.Left(ary(1) & "000", 3) 'freq 小数点後 3 桁にする
                End If
            Else
                freq_thw = ""
            End If
            freq_thw = freq_adi

            mode_thw = mode_adi
            code_thw = get_code
            gl_thw = gl_adi
            name_thw = name_adi

            qsl_thw = QSL_str
            qth_thw = entity_name
            '--------------------------------
            '   Rmks のデータを決定
            '--------------------------------
            rmks1_thw = ""
            ' Slots follow koumoku_mei: 0 TX_PWR, 1 QSLMSG, 2 Comment, 3 LogType. log_type holds
            ' the program whose log produced the record.
            rmks2_thw = ""
            koumoku_data(0) = tx_pwr_adi
            koumoku_data(1) = qslmsg_adi
            koumoku_data(2) = comment_adi
            koumoku_data(3) = log_type    '  JTDX log or WSJT-X log
            ' rmks1　を指定された項目から作る
            If InStr(rmks1_koumoku_jun, ",") > 0 Then
                ' The order setting needs at least four comma parts because ary(0) to ary(3) are
                ' read. With "Comment,TX_PWR,a,b", buf1 becomes "20" and the remark is the
                ' comment, a space, then the TX power. Names that match nothing add no digit.
                Dim ary() As String = rmks1_koumoku_jun.Split(","c)
                buf1 = ""
                For n_read = 0 To 3
                    For n_write = 0 To 3
                        If ary(n_read) = koumoku_mei(n_write) Then
                            buf1 = buf1 & n_write.ToString
                        End If
                    Next
                Next
                tmp1 = buf1
                rmks1_thw = ""   '   文字列の初期値
                For i = 1 To Len(buf1)
                    fp = Val(Mid(buf1, i, 1))
                    rmks1_thw = rmks1_thw & koumoku_data(fp) & " "
                Next i
            End If
            ' rmks2　を指定された項目から作る
            If InStr(rmks2_koumoku_jun, ",") > 0 Then
                Dim ary() As String = rmks2_koumoku_jun.Split(","c)
                buf2 = ""
                For n_read = 0 To 3
                    For n_write = 0 To 3
                        If ary(n_read) = koumoku_mei(n_write) Then
                            buf2 = buf2 & n_write.ToString
                        End If
                    Next
                Next
                tmp2 = buf2
                rmks2_thw = ""
                For i = 1 To Len(buf2)
                    fp = Val(Mid(buf2, i, 1))
                    rmks2_thw = rmks2_thw & koumoku_data(fp) & " "
                Next i
            End If
            ' Trimming removes the trailing space that each appended field leaves.
            rmks1_thw = Trim(rmks1_thw)
            rmks2_thw = Trim(rmks2_thw)
            '-------------------------------------
            '  JA でゼロレンジ指定なら 0、それ以外は 8
            '-------------------------------------
            If ja_dx_chk = "ja" Then
                ' Buffer field 16 is set to "0" for a JA station when zero-range is chosen, and to
                ' "8" in every other case.
                If ja_dx_flag_zero = "Yes" Then
                    dx_thw = "0"
                Else
                    dx_thw = "8"  '    8レンジ で計算
                End If
            Else
                dx_thw = "8" '    DX は８レンジで計算
            End If
        End If
    End Sub
    '----------------------------------------------------------------------------
    '    Hamlog.hdb に転送
    '----------------------------------------------------------------------------
    Private Sub AppendtoHDB_sub_from_adi_2()
        ' Direct-database path. When FindWindow does not find Hamlog, the DLL opens the database
        ' in shared mode, fills buffer fields 1-14 and 16, appends the record, and closes. The
        ' record number read before and after the append is then compared; if it has not moved, a
        ' single retry goes through Manual_transfer_to_hdb_sub.
        Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
        If Hwnd1 > 0 Then
        Else
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            ' Each Sleep plus DoEvents pause keeps the UI pumping while waiting. Sharing is
            ' switched on before InitHamlogDLL and HamlogOpen and switched back off after
            ' DoneHamlogDLL.
            SetDbsShare(1)
            '------------------------
            '   開く時は共有モードならば　0　で
            '------------------------
            InitHamlogDLL()
            sd = HamlogOpen(Th, hamlog_hdb_dir, 0)
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            ' A ten-character "YYYY/MM/DD" becomes "YY/MM/DD" via Mid from position 3, the same
            ' form the JST branch produces.
            If Len(ymd_thw) = 10 Then
                ymd_thw = Mid(ymd_thw, 3, 8)
            End If
            '-------------------------------------
            '  転送内容を表示
            '-------------------------------------
            buf0 = ymd_thw
            buf1 = hhmm_thw
            buf2 = freq_thw
            buf3 = mode_thw
            buf4 = get_code
            buf5 = gl_thw
            buf6 = name_thw
            buf7 = qth_thw
            buf8 = QSL_str
            If send_freq_to_thw = "Yes" Then
                If send_freq_type = "Real_frequency" Then
                    freq_thw = freq_adi
                Else
                    check_qrg_freq = freq_adi
                    Call check_qrg_freq_sub()
                End If
                If InStr(freq_thw, ".") > 0 Then
                    Dim ary() As String = freq_thw.Split("."c)
                    freq_thw = ary(0) & "." & Microsoft.VisualBasic.Left(ary(1) & "000", 3) 'freq 小数点後 3 桁にする
                End If
            Else
                freq_thw = ""
            End If
            '-------------------------------
            '  name_thw, qth_thw　の処理
            '-------------------------------
            If send_to_thw_name_from_JTAlert = "Yes" Then
                ' The lookup replaces the name only when it returns a non-blank one. A QTH is
                ' appended to the chosen remark, optionally prefixed, so a remark "5W" plus QTH
                ' "XYZ" gives "5W QTH:XYZ".
                name_from_JTAlert = ""
                qth_from_JTAlert = ""
                Call get_from_JTAlert_QRZcom_sub()  'JtAlert qso.xml から
                If OK_from_JTAlert = "OK" Then  '  JTAlert から name,qth を求められた時のみ有効
                    If Trim(name_from_JTAlert) <> "" Then
                        name_thw = name_from_JTAlert
                    End If
                    '------------------------------
                    '   Rmk に qth_from_JTAlert を書き込む
                    '------------------------------
                    If Trim(qth_from_JTAlert) <> "" Then
                        If pre_qth_from_JTAlert = "Yes" Then
                            qth_from_JTAlert = "QTH:" & qth_from_JTAlert
                        End If
                        If qth_rmk_from_JTAlert = "Rmk1" Then
                            rmks1_thw = Trim(rmks1_thw & " " & qth_from_JTAlert)
                        ElseIf qth_rmk_from_JTAlert = "Rmk2" Then
                            rmks2_thw = Trim(rmks2_thw & " " & qth_from_JTAlert)
                        End If
                    End If
                End If
            End If
            '-------------------------------
            '  空白の項目を埋める
            '-------------------------------
            If Trim(get_code) = "" Then
                ' Blank fields get placeholders so no empty string reaches THWVB_SetBuffer: two
                ' spaces for the code, "-1" for a missing report, and a single space for the text
                ' fields.
                get_code = "  "
            End If

            If Trim(rcvd_thw) = "" Then
                rcvd_thw = "-1"
            End If
            If Trim(sent_thw) = "" Then
                sent_thw = "-1"
            End If
            If Trim(gl_thw) = "" Then
                gl_thw = " "
            End If
            If Trim(name_thw) = "" Then
                name_thw = " "
            End If
            If Trim(rmks1_thw) = "" Then
                rmks1_thw = " "
            End If
            If Trim(rmks2_thw) = "" Then
                rmks2_thw = " "
            End If
            If Trim(qth_thw) = "" Then
                qth_thw = " "
            End If

            ' Field numbers map to call, date, time, sent, received, freq, mode, code, grid, QSL,
            ' name, QTH, remark 1 and remark 2, then field 16; field 15 is not set.
            THWVB_SetBuffer(Th, call_thw.ToUpper, 1)  ' Call 全て大文字にする
            THWVB_SetBuffer(Th, ymd_thw, 2)
            THWVB_SetBuffer(Th, hhmm_thw, 3)
            THWVB_SetBuffer(Th, sent_thw, 4)
            THWVB_SetBuffer(Th, rcvd_thw, 5)
            THWVB_SetBuffer(Th, freq_thw, 6)
            THWVB_SetBuffer(Th, mode_thw, 7)
            THWVB_SetBuffer(Th, get_code, 8)
            THWVB_SetBuffer(Th, gl_thw, 9)
            THWVB_SetBuffer(Th, QSL_str, 10)
            THWVB_SetBuffer(Th, name_thw, 11)
            THWVB_SetBuffer(Th, qth_thw, 12)
            THWVB_SetBuffer(Th, rmks1_thw, 13)
            THWVB_SetBuffer(Th, rmks2_thw, 14)
            THWVB_SetBuffer(Th, dx_thw, 16)


            ' read_hdb_rec runs before and after the append so recno can be captured as recno_mae
            ' and recno_ato.
            read_hdb_rec()

            ' ------------------------------------------------------
            '  SetBuffer後は、BufferデーターをHamlog.hdbデーターベースへAppendする
            ' ------------------------------------------------------
            recno_mae = recno
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            sd = THW_append(Th, 16, 0)
            Threading.Thread.Sleep(300)
            Application.DoEvents()
            HamlogClose(Th, 0)
            read_hdb_rec()
            recno_ato = recno
            DoneHamlogDLL()
            SetDbsShare(0)
        End If
        ' Record counts that match mean the append did not land; for example, 500 before and 500
        ' after triggers a resend. Holding the flag at 1 during the call keeps the nested pass
        ' from retrying again.
        If recno_mae = recno_ato And manual_transfer_flag = 0 Then   '  転送し直しは一度だけ
            manual_transfer_flag = 1
            Call Manual_transfer_to_hdb_sub()
            manual_transfer_flag = 0
        End If
        ' bbuf0 is rebuilt from the first six display cells, matching the Label10 text format.
        bbuf0 = ""
        For i As Integer = 0 To 5
            bbuf0 = bbuf0 & wsjtx_log_last_QSO_data_str_ary(i) & " "
        Next

        sent_LogQSO_to_THW_flag = 1
        Button1.Enabled = True
    End Sub
    '
    '----------------------
    '  起動中の Hamlog (TThwin) へ WM_COPYDATA で転送
    '----------------------
    Private Sub send_to_THW_sub()
        ' Running-window path. Messages number 74, which the heading above names WM_COPYDATA, go
        ' to the window found by FindWindow. A short command block comes first, then the 15-line
        ' field text, and, when auto-save is on, the same text again under a second command value.
        ' Sharing is switched on for the exchange and off at the end.
        SetDbsShare(1)
        Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
        Threading.Thread.Sleep(200)
        Application.DoEvents()
        cmmd = 30
        cds.dwData = cmmd
        cbuff = "1"
        cds.cbData = 1
        cds.lpData = cbuff
        ' SendMessage returns only after the target window has handled the message, so each block
        ' is processed before the next one is built.
        Hwnd2 = SendMessage(Hwnd1, 74, Me.Handle, cds)
        ' In this path freq_thw was already derived in AppendtoHDB_sub_from_adi_1, so only the
        ' non-real frequency type is mapped again here.
        If send_freq_to_thw = "Yes" Then
            If send_freq_type = "Real_frequency" Then
                '   何もしない
            Else
                check_qrg_freq = freq_thw
                Call check_qrg_freq_sub()
            End If
        Else
            freq_thw = ""
        End If

        ' Same date shortening as the direct-database path: YYYY/MM/DD becomes YY/MM/DD.
        If Len(ymd_thw) = 10 Then
            ymd_thw = Mid(ymd_thw, 3, 8)
        End If
        If send_to_thw_name_from_JTAlert = "Yes" Then
            name_from_JTAlert = ""
            qth_from_JTAlert = ""
            Call get_from_JTAlert_QRZcom_sub()  'JtAlert qso.xml から
            If OK_from_JTAlert = "OK" Then  '  JTAlert から name,qth を求められた時のみ有効
                If Trim(name_from_JTAlert) <> "" Then
                    name_thw = name_from_JTAlert
                End If
                '------------------------------
                '   Rmk に qth_from_JTAlert を書き込む
                '------------------------------
                If Trim(qth_from_JTAlert) <> "" Then
                    If pre_qth_from_JTAlert = "Yes" Then
                        qth_from_JTAlert = "QTH:" & qth_from_JTAlert
                    End If
                    If qth_rmk_from_JTAlert = "Rmk1" Then
                        rmks1_thw = Trim(rmks1_thw & " " & qth_from_JTAlert)
                    ElseIf qth_rmk_from_JTAlert = "Rmk2" Then
                        rmks2_thw = Trim(rmks2_thw & " " & qth_from_JTAlert)
                    End If
                End If
            End If
        End If
        '----------------------------
        '   WM_COPYDATA に送る内容を　bbuf　に作る
        '----------------------------

        bbuf = thw_call & vbCrLf
        ' bbuf carries 15 CRLF-separated lines: the call as stored, the call in uppercase, then
        ' date, time, sent, received, freq, mode, code, grid, QSL, name, QTH and the two remarks.
        ' The last line has no trailing CRLF.
        bbuf = bbuf & thw_call.ToUpper & vbCrLf
        bbuf = bbuf & ymd_thw & vbCrLf
        bbuf = bbuf & hhmm_thw & vbCrLf
        bbuf = bbuf & sent_thw & vbCrLf
        bbuf = bbuf & rcvd_thw & vbCrLf
        bbuf = bbuf & freq_thw & vbCrLf
        bbuf = bbuf & mode_thw & vbCrLf
        bbuf = bbuf & code_thw & vbCrLf
        bbuf = bbuf & gl_thw & vbCrLf
        bbuf = bbuf & qsl_thw & vbCrLf
        bbuf = bbuf & name_thw & vbCrLf
        bbuf = bbuf & qth_thw & vbCrLf
        bbuf = bbuf & rmks1_thw & vbCrLf
        bbuf = bbuf & rmks2_thw

        cmmd = 15
        ' The command word is the base value with three flag bits ORed in: 15 Or 65536 Or 131072
        ' Or 524288 = 720911.
        cmmd = cmmd Or 65536
        cmmd = cmmd Or 131072
        cmmd = cmmd Or 524288
        cds.dwData = cmmd
        cbuff = bbuf
        ' cbData is the LenB length of the text plus one.
        send_str_Len = LenB(bbuf)
        cds.cbData = send_str_Len + 1
        cds.lpData = cbuff
        Hwnd2 = SendMessage(Hwnd1, 74, Me.Handle, cds)
        Threading.Thread.Sleep(300)
        Application.DoEvents()
        SetForegroundWindow(Hwnd2)

        ' This command structure and the 25/26 one below are placed in cds, but no SendMessage
        ' follows them in this method.
        cmmd = 30
        cds.dwData = cmmd
        cbuff = "2"
        cds.cbData = 2
        cds.lpData = cbuff
        Threading.Thread.Sleep(200)
        Application.DoEvents()
        '--------------------------
        '   ゼロレンジ計算ならば dx_thw に　0　を入れる
        '     それ以外は　8　を入れる
        '--------------------------
        If ja_dx_chk = "ja" Then
            ' dx_thw gets the same zero-or-eight choice as in AppendtoHDB_sub_from_adi_1, and the
            ' command value is set to 26 or 25 to match.
            If ja_dx_flag_zero = "Yes" Then
                dx_thw = "0"
                cmmd = 26
            Else
                dx_thw = "8"  '    8レンジ で計算
                cmmd = 25
            End If
        Else
            dx_thw = "8" '    DX は８レンジで計算
            cmmd = 25
        End If
        cds.dwData = cmmd
        cbuff = "4"
        cds.cbData = 2
        cds.lpData = cbuff
        Threading.Thread.Sleep(200)
        Application.DoEvents()
        ' Auto-save resends the same field text under command 18 with the same three flag bits, 18
        ' Or 65536 Or 131072 Or 524288 = 720914.
        If HamlogHdb_auto_save_flag = "Yes" Then
            cmmd = 18
            cmmd = cmmd Or 65536
            cmmd = cmmd Or 131072
            cmmd = cmmd Or 524288
            cds.dwData = cmmd
            cbuff = bbuf
            send_str_Len = LenB(bbuf)
            cds.cbData = send_str_Len + 1
            cds.lpData = cbuff
            Hwnd2 = SendMessage(Hwnd1, 74, Me.Handle, cds)
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            SetForegroundWindow(Hwnd2)
        End If

        SetDbsShare(0)
        '--------------------
        '  thw へ転送した時の表示データ作成
        '--------------------
        bbuf1 = DataGridView1(0, DataGridView1.Rows.Count - 2).Value
        bbuf0 = bbuf1 & " " & ymd_thw & " " & hhmm_thw & " " & thw_call & " " & freq_thw & " " & mode_thw

        sent_LogQSO_to_THW_flag = 1
        Button1.Enabled = True
        ' Marks the current msg as handled so Timer2_Tick does not process it a second time.
        msg_mae = msg

    End Sub

    ''' <summary>
    ''' External-log path, run every 2000 ms. When msg changes, the newest record is read and added
    ''' to the grid, then sent to Hamlog by window message or by the DLL. The raw ADIF record is
    ''' then appended to wsjtx_log_adif and to JTDX's org log, optionally uploaded to eQSL, and the
    ''' JTDX TCP setting is redisplayed.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        '------------------------
        '   外部ログとして新しいデータが届いたら処理する
        '------------------------
        If transfer_to_external_log = "Yes" Then
            ' msg_mae is updated before processing begins, so each distinct msg is handled once
            ' even if processing is slow.
            If msg_mae <> msg Then
                msg_mae = msg
                CheckFileUsing_sub()
                read_last_qso_jtdx_wsjtx_adif_sub()
                read_last_qso_jtdx_wsjtx_adif_sub_()

                add_last_QSO_data_to_DataGridView1_sub_new_adif()

                '--------------------------------
                '   Hamlog.hdb に転送する
                '--------------------------------
                If HamlogHdb_auto_append_flag = "Yes" Then
                    ' Either branch parses the record first with AppendtoHDB_sub_from_adi_1. A
                    ' found window then gets the message transfer; otherwise the database is
                    ' written through the DLL.
                    Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
                    Threading.Thread.Sleep(200)
                    Application.DoEvents()
                    If Hwnd1 > 0 Then  '  正常に起動出来た？
                        Call AppendtoHDB_sub_from_adi_1()
                        Call send_to_THW_sub()
                    Else
                        Call AppendtoHDB_sub_from_adi_1()
                        Call AppendtoHDB_sub_from_adi_2()
                    End If
                End If
                '---------------------------------------
                '  wsjtx_log.adif の最終行に書き込み
                '---------------------------------------
                FileOpen(fileNo5, wsjtx_log_adif, OpenMode.Append)
                PrintLine(fileNo5, last_qso_data_adif)
                FileClose(fileNo5)
                ' The org copy path is fixed under the local application data JTDX folder.
                Dim org_log_file As String = LocalApplicationData_path & "\JTDX\org\wsjtx_log.adi"
                FileOpen(fileNo5, org_log_file, OpenMode.Append)
                PrintLine(fileNo5, last_qso_data_adif)
                FileClose(fileNo5)
                If auto_sent_to_eqsl = "Yes" Then
                    Threading.Thread.Sleep(200)
                    Application.DoEvents()
                    send_to_eQSL_sub()
                End If
                '------------------
                '  JTDX.ini の EnableTCPConnection を表示する
                '------------------
                If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\JTDX.ini") = True Then

                    fileName4 = LocalApplicationData_path & "\JTDX\JTDX.ini"   '  JTDX.ini

                    Dim objStreamReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
                    buf = "false"
                    Do Until objStreamReader.Peek() = -1
                        tmp = objStreamReader.ReadLine()
                        If InStr(tmp, "EnableTCPConnection=") > 0 Then
                            buf = Replace(tmp, "EnableTCPConnection=", "")
                            Exit Do
                        End If
                    Loop
                    objStreamReader.Close()
                End If

                ' Unlike read_ini_ok_sub, the value here is shown uppercased and the global flag
                ' is not updated.
                Label2.Text = "JTDX.exe EnableTCPConnection : " & UCase(buf)
                Label2.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resends the current last_qso_data_adif through the same window-or-DLL choice as the
    ''' automatic paths, but only after a QSO has been marked as sent.
    ''' </summary>
    Private Sub Manual_transfer_to_hdb_sub()
        '----------------------------------------------------------------------------
        '    最終データを転送する
        '----------------------------------------------------------------------------
        If sent_LogQSO_to_THW_flag > 0 Then
            If HamlogHdb_auto_append_flag = "Yes" Then
                Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
                Threading.Thread.Sleep(200)
                Application.DoEvents()
                If Hwnd1 > 0 Then  '  正常に起動出来た？
                    Call AppendtoHDB_sub_from_adi_1()
                    Call send_to_THW_sub()
                Else
                    Call AppendtoHDB_sub_from_adi_1()
                    Call AppendtoHDB_sub_from_adi_2()
                End If
            End If
            wsjtx_log_last_QSO_data_str_mae = wsjtx_log_last_QSO_data_str
        End If
    End Sub
    '----------------------------------------------------------------------------
    '    log　の　データから FT8toThw_log_tmp.csv を作り表示する
    '----------------------------------------------------------------------------
    Private Sub kidou_1st_qso_jtdx_wsjtx_sub()
        '-------------------------------
        '   重複データを削除する
        '-------------------------------
        jufuku_sakujo_sub()

        ' The log is deduplicated first so the CSV and grid are built from the rewritten file. The
        ' ADIF path is then chosen from log_type, converted to CSV and displayed.
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "kidou_1st_qso_jtdx_wsjtx_sub()")
        End If

        ListBox1.Items.Clear()

        ' Only the lowercase values "wsjt-x" and "jtdx" change adif_log_file_path here; any other
        ' log_type keeps the path already set by Timer8_sub_1st.
        If log_type = "wsjt-x" Then
            adif_log_file_path = LocalApplicationData_path & "\wsjt-x\wsjtx_log.adi"
        ElseIf log_type = "jtdx" Then
            adif_log_file_path = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        End If
        read_1st_qso_jtdx_wsjtx_sub()
        disp_1st_wsjtx_log_sub()
    End Sub
    ''' <summary>
    ''' Rewrites FT8toThw_log_tmp.csv from scratch, one line per ADIF line containing "&lt;call:".
    ''' Header lines without that tag are skipped. Each line holds date as YYYY-MM-DD, time as
    ''' HH:MM, call, grid, freq, mode, sent and received, followed by "W" or "J" for the source log.
    ''' </summary>
    Public Sub read_1st_qso_jtdx_wsjtx_sub()   '   最新の　～.adif から読み込む

        If error_log_flag = 1 Then
            PrintLine(fileNo40, "read_1st_qso_jtdx_wsjtx_sub()")
        End If
        fileName3 = strPath & "FT8toThw_log_tmp.csv"
        FileOpen(fileNo3, fileName3, OpenMode.Output)   '  ファイル番号とファイル名の紐付け
        Dim objStreamReader As New System.IO.StreamReader(adif_log_file_path, System.Text.Encoding.Default)
        Do Until objStreamReader.Peek() = -1
            tmp = objStreamReader.ReadLine()
            If InStr(tmp, "<call:") > 0 Then

                adif_sub_str = tmp
                read_adif_sub()

                tmp1 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                tmp2 = Mid(ymd_adi, 5, 2)
                tmp3 = Mid(ymd_adi, 7, 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

                tmp4 = hhmm_adi
                buf1 = Microsoft.VisualBasic.Left(tmp4, 2)
                buf2 = Mid(tmp4, 3, 2)
                hhmm_adi = buf1 & ":" & buf2
                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(call_adi) & ","
                bbuf = bbuf & Trim(gl_adi) & ","
                bbuf = bbuf & Trim(freq_adi) & ","
                bbuf = bbuf & Trim(mode_adi) & ","
                bbuf = bbuf & Trim(sent_adi) & ","
                bbuf = bbuf & Trim(rcvd_adi) & ","
                If adif_log_file_path = wsjtx_log_adif Then
                    bbuf = bbuf & "W"
                ElseIf adif_log_file_path = jtdx_log_adif Then
                    bbuf = bbuf & "J"
                End If
                PrintLine(fileNo3, bbuf)
            End If
        Loop
        objStreamReader.Close()
        FileClose(fileNo3)
    End Sub


    ''' <summary>
    ''' Picks the more recent last QSO of the two logs. Date and time lose their separators and are
    ''' read as one number, so "YYYY-MM-DD" and "HH:MM" become YYYYMMDDHHMM. The larger number wins.
    ''' A tie, or only a JTDX log, selects JTDX. dt1 and dt2 are reset only when their file exists.
    ''' </summary>
    Private Sub check_last_QSO_sub()

        If System.IO.File.Exists(wsjtx_log_adif) = True Then
            use_log_file_name = wsjtx_log_adif
            read_last_qso_wsjtx_adif_sub()
            Dim ary() As String = last_qso_data_csv_wsjtx_.Split(","c)
            dt1 = 0
            dt1 = Val(Replace(ary(0), "-", "") & Replace(ary(1), ":", ""))
        End If

        If System.IO.File.Exists(jtdx_log_adif) = True Then
            use_log_file_name = jtdx_log_adif
            read_last_qso_jtdx_adif_sub()
            Dim ary() As String = last_qso_data_csv_jtdx_.Split(","c)
            dt2 = 0
            dt2 = Val(Replace(ary(0), "-", "") & Replace(ary(1), ":", ""))
        End If
        If dt1 > dt2 Then
            last_qso_data_csv = last_qso_data_csv_wsjtx_
            last_qso_data_adif = last_qso_data_adif_wsjtx
        Else
            last_qso_data_csv = last_qso_data_csv_jtdx_
            last_qso_data_adif = last_qso_data_adif_jtdx
        End If

    End Sub


    '-------------------------------------------------------------------
    '   セルをクリックした局の QSO 履歴を表示
    '-------------------------------------------------------------------
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' Uses the call in column 3 of the clicked row and scans every data row, from 0 to
        ' Rows.Count - 2, for the same call. The match is an exact string comparison, and calls
        ' are stored in uppercase. The message shows the clicked row, then all matching rows, each
        ' row's eight cells separated by spaces.
        Dim i As Integer
        Dim ix As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim iy As Integer = DataGridView1.CurrentCell.RowIndex
        buf0 = DataGridView1(3, iy).Value
        buf = ""
        For j As Integer = 0 To DataGridView1.Rows.Count - 2
            buf1 = DataGridView1(3, j).Value
            If buf0 = buf1 Then
                buf2 = DataGridView1(1, j).Value
                buf3 = DataGridView1(4, j).Value
                Dim ary() As String = buf3.Split("."c)
                buf3 = ary(0)  'freq
                buf4 = DataGridView1(5, j).Value
                tmp1 = ""
                For i = 0 To 7
                    tmp1 = tmp1 & DataGridView1(i, j).Value & " "
                Next i
                buf = buf & tmp1 & vbCrLf
            End If
        Next
        tmp = ""
        For i = 0 To 7
            tmp = tmp & DataGridView1(i, iy).Value & " "
        Next i


        MessageBox.Show(tmp & vbCrLf & vbCrLf & buf)

        TextBox1.Focus()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Button2_sub()
    End Sub
    '---------------------------------------------------------------------------------------------------
    Private Sub Button2_sub()
        ' Resets the lookup globals so a failed lookup shows blanks instead of the previous call's
        ' data. Button2_sub_2 then fills bearing, entity and grid, and matching log rows are
        ' listed under that header.
        get_code = ""
        entity_name = ""
        buf0 = ""
        thw_call = ""
        beem = ""
        entity_name = ""
        call_grid_call = ""
        call_grid_grid = ""
        buf0 = TextBox1.Text.ToUpper ' Text
        Call Button2_sub_2()
        buf = "Beem : " & beem & "°, " & entity_name & "  :  " & call_grid_call & "  ,  " & call_grid_grid & vbCrLf & vbCrLf

        For i As Integer = 0 To DataGridView1.Rows.Count - 2
            buf1 = DataGridView1(3, i).Value
            If buf0 = buf1 Then
                buf2 = DataGridView1(1, i).Value
                buf3 = DataGridView1(4, i).Value
                Dim ary() As String = buf3.Split("."c)
                buf3 = ary(0)  'freq
                buf4 = DataGridView1(5, i).Value
                tmp1 = ""
                For j As Integer = 0 To 7
                    tmp1 = tmp1 & DataGridView1(j, i).Value & " "
                Next j
                buf = buf & tmp1 & vbCrLf
            End If
        Next
        MessageBox.Show(buf)
        TextBox1.Focus()
    End Sub
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call Button2_sub()
        End If
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TextBox1.Text = ""
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Resolves the typed call to a code and entity, then finds the bearing at the same index in
    ''' beem_ary as the code's position in thw_code_ary. IndexOf returns the first match, so a call
    ''' logged with several grids shows the earliest grid loaded.
    ''' </summary>
    Private Sub Button2_sub_2()

        thw_call = TextBox1.Text.ToUpper
        call_thw = thw_call
        calls_chk = thw_call
        get_THW_code_and_qth_sub()

        tmp1 = get_code
        tmp2 = entity_name

        index1 = thw_code_ary.IndexOf(get_code)
        If index1 >= 0 Then
            beem = beem_ary(index1)
        End If

        thw_call = TextBox1.Text.ToUpper
        index1 = call_grid_ary_call.IndexOf(thw_call)
        If index1 >= 0 Then
            '  call_grid_ary_call　から同じ　callsign　を探す
            '  同じ　callsign　があれば Grid を取り出す
            call_grid_call = thw_call
            call_grid_grid = call_grid_ary_grid(index1)
        Else
            call_grid_call = ""
            call_grid_grid = ""

        End If

    End Sub
    Private Sub AdTimeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdTimeToolStripMenuItem.Click
        Dim Form4 As New Form4()
        Form4.ShowDialog(Me)
        Form4.Dispose()
    End Sub
    '-----------------------------------------------------------------------------------------------------
    '   eQSL.cc へ自動転送　サブルーチン
    '-----------------------------------------------------------------------------------------------------
    Private Sub send_to_eQSL_sub()

        '     変数定義
        Dim fname As String
        ' Writes send_to_eQSL.adi with a minimal ADIF header and the last record, then uploads it
        ' with a 30000 ms timeout and no progress UI.
        Dim Url0 As String
        Dim login_id_len As Integer
        Dim login_password_len As Integer
        Dim qth_nickname_len As Integer
        Dim user As String
        Dim pass As String
        Dim qth As String
        Dim tmp As String
        Dim qso As String
        Dim url As String
        '   送るファイルの名前
        fname = strPath & "send_to_eQSL.adi"
        '   eQSL　の URL
        Url0 = "https://www.eqsl.cc/qslcard/importADIF.cfm?ADIFData=upload "
        ' The Or adds TLS 1.2 to the protocols already enabled for the process, so none are
        ' switched off.
        ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12

        login_id_len = Len(login_id)
        login_password_len = Len(login_password)
        qth_nickname_len = Len(qth_nickname)
        ' ADIF tags carry the value length, so a login of "ABC" becomes "<EQSL_USER:3>ABC".
        user = "<EQSL_USER:" & login_id_len.ToString & ">" & login_id
        pass = "<EQSL_PSWD:" & login_password_len.ToString & ">" & login_password
        qth = "<APP_EQSL_QTH_NICKNAME:" & qth_nickname_len.ToString & ">" & qth_nickname
        tmp = user & pass & qth
        qso = tmp & " <eoh>"
        FileOpen(fileNo20, fname, OpenMode.Output)
        PrintLine(fileNo20, "<ADIF_VER:1>3")
        PrintLine(fileNo20, "ADIF Export from FT8toThw.exe   Version 0.01")
        PrintLine(fileNo20, qso)
        PrintLine(fileNo20, last_qso_data_adif)
        FileClose(fileNo20)

        Dim upload_str As String
        Dim url1 As String   '　送るデータの　URL
        ' The same tags plus the record are URL-encoded and appended after a space to the base
        ' address to form the upload target.
        upload_str = user & pass & qth & last_qso_data_adif
        url = System.Web.HttpUtility.UrlEncode(upload_str)
        url1 = Url0 & " " & url
        My.Computer.Network.UploadFile(fname, url1, login_id, login_password, False, 30000)
    End Sub
    ''' <summary>
    ''' Same pattern as the settings menu: both timers stop, the dialog runs modally, and the
    ''' application restarts.
    ''' </summary>
    Private Sub ExportADIFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportADIFToolStripMenuItem.Click
        Timer8.Enabled = False
        Timer2.Enabled = False
        Dim Form8 As New Form8()
        Form8.ShowDialog(Me)
        Form8.Dispose()
        System.Windows.Forms.Application.Restart()   '  新しい Hamlog.hdb の番号で起動し直す
    End Sub
    Public Sub wsjtx_udp_n1mm_start_sub()
        ' Binds UDP port 2333 on all interfaces and starts an asynchronous receive. The early
        ' return keeps the port from being bound twice.
        wsjtx_n1mm_port = "2333"
        ' すでに Listen されている場合はなにもしない
        If udpClient IsNot Nothing Then
            Exit Sub
        End If

        ' IPEndPoint の初期化
        Dim localEP As New IPEndPoint(System.Net.IPAddress.Any, Integer.Parse(wsjtx_n1mm_port))

        ' UdpClient の初期化
        udpClient = New UdpClient(localEP)

        ' 非同期的な受信を開始する
        udpClient.BeginReceive(AddressOf ReceiveCallback, udpClient)

    End Sub
    '------------------------------------------------------------------------------------------
    '   データを受信した時の処理
    '-----------------------------------------------------------------------------------------
    Public Sub ReceiveCallback(ByVal ar As IAsyncResult)
        ' Receive callbacks run on a thread-pool thread, so the transfer below also runs there
        ' before the next receive is started. Only bytes 32 to 126 are kept, which drops CR, LF
        ' and non-ASCII bytes from the datagram.
        Dim remoteEP As New IPEndPoint(System.Net.IPAddress.Any, 0)
        Dim rcvBytes As Byte() = CType(ar.AsyncState, UdpClient).EndReceive(ar, remoteEP)
        str_adi = ""
        For i As Integer = 0 To rcvBytes.Length - 1
            Dim nn As Integer = rcvBytes(i)
            If 32 <= nn And nn <= 126 Then
                str_adi = str_adi & Convert.ToChar(nn)
            End If

        Next
        ' A datagram identical to the previous ADIF one is skipped, and only datagrams containing
        ' "<call:" update the stored copy.
        If InStr(str_adi, "<call:") > 0 Then
            If str_adi <> wsjtx_use_udp_n1mm_to_log_str_mae Then
                read_udp_n1mm_adif_sub()
            End If
            wsjtx_use_udp_n1mm_to_log_str_mae = str_adi
        End If
        ' 再度、非同期的な受信を開始する
        CType(ar.AsyncState, UdpClient).BeginReceive(AddressOf ReceiveCallback, ar.AsyncState)
        ' Cleared after the next receive has been armed; read_udp_n1mm_adif_sub has already read
        ' it by this point.
        str_adi = ""
    End Sub
    ''' <summary>
    ''' Transfers the received ADIF record through the same window-or-DLL choice, then optionally to
    ''' eQSL. Unlike the Timer2 path, it adds no grid row and appends to no log file.
    ''' </summary>
    Public Sub read_udp_n1mm_adif_sub()
        '   受信した ADIF のデータは str_adi に格納されている
        last_qso_data_adif = str_adi
        If HamlogHdb_auto_append_flag = "Yes" Then
            Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            If Hwnd1 > 0 Then  '  正常に起動出来た？
                Call AppendtoHDB_sub_from_adi_1()
                Call send_to_THW_sub()
            Else
                Call AppendtoHDB_sub_from_adi_1()
                Call AppendtoHDB_sub_from_adi_2()
            End If
        End If
        If auto_sent_to_eqsl = "Yes" Then
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            send_to_eQSL_sub()
        End If
    End Sub
    ''' <summary>
    ''' Checking the box truncates and opens the error log, copies the ini into it and checks both
    ''' ADIF logs. Unchecking closes the log. Either way the setting is saved. Setting Checked in
    ''' Form1_Load also runs this handler when the value changes.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            error_log = "yes"
            error_log_flag = 1
            CheckBox1.ForeColor = Color.Blue
            FileOpen(fileNo40, strPath & "error_FT8toThw.log", OpenMode.Output)
            PrintLine(fileNo40, "    FT8toThw.ini read")
            '-----------------------------------------------
            ' FT8toThw.ini を読み込んで　error log に書き込み
            '-----------------------------------------------
            fileName4 = strPath & "FT8toThw.ini"
            If File.Exists(fileName4) = True Then
                Dim objStreamReader As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
                Do Until objStreamReader.Peek() = -1
                    tmp = objStreamReader.ReadLine()
                    If error_log_flag = 1 Then
                        ' Any line containing "password", compared case-insensitively, is written
                        ' up to and including "=" and then masked: "login_password=abc" becomes
                        ' "login_password=********". A line with no "=" becomes only the mask.
                        If InStr(tmp, "password", CompareMethod.Text) > 0 Then
                            PrintLine(fileNo40, "     " & Microsoft.VisualBasic.Left(tmp, InStr(tmp, "=")) & "********")
                        Else
                            PrintLine(fileNo40, "     " & tmp)
                        End If
                    End If
                Loop
                objStreamReader.Close()
            End If

            '--------------------------------------------------------
            '   log ファイルがあれば内容をチェックする
            '-------------------------------------------------------
            fileName5 = jtdx_log_adif
            If File.Exists(fileName5) = True Then
                check_log_adif_sub()
            End If

            fileName5 = wsjtx_log_adif
            If File.Exists(fileName5) = True Then
                check_log_adif_sub()
            End If

        Else
            error_log_flag = 0
            error_log = "no"
            FileClose(fileNo40)
            CheckBox1.ForeColor = Color.Black
        End If
        Call ini_write()
    End Sub
    Private Sub check_log_adif_sub()
        If error_log_flag = 1 Then
            PrintLine(fileNo40, "")
            PrintLine(fileNo40, "    Private Sub check_log_adif_sub()")
            PrintLine(fileNo40, "      fileName5 : " & fileName5)
        End If
        Dim objStreamReader5 As New System.IO.StreamReader(fileName5, System.Text.Encoding.Default)
        Do Until objStreamReader5.Peek() = -1
            tmp = objStreamReader5.ReadLine()
            '   call:　の所があるかチェック
            If InStr(tmp.ToUpper, "<EOR>") > 0 Then
                ' Each line with <EOR> in any case must also contain <CALL:. The first line that
                ' does not is logged, the user is asked to send the log, and End stops the
                ' program.
                If InStr(tmp.ToUpper, "<CALL:") = 0 Then
                    PrintLine(fileNo40, "     " & tmp)
                    PrintLine(fileNo40, "     <call: が含まれていない行です")
                    MessageBox.Show("エラー対処が出来なくて問題解決しなければ　" & strPath & "error_FT8toThw.log をメールで送って下さい。")
                    End
                End If
            End If
        Loop
        objStreamReader5.Close()
    End Sub

    ''' <summary>
    ''' Finds WSJT-X or JTDX among the open windows and records each log's line count as the
    ''' baseline that Timer8_sub compares against. Each log's last line is stored as the latest
    ''' record. A program that is not running still has its log read, with its label disabled. With
    ''' neither running, JTDX's log is preferred whenever it exists.
    ''' </summary>
    Private Sub Timer8_sub_1st()
        EnumWindows_fp = 0
        wsjtx_flag = 0
        jtdx_flag = 0
        kidou_exe_name = ""
        Call get_EnumWindows_sub()
        For i As Integer = 0 To EnumWindows_fp - 1
            '----------------------------------------------------------------------------
            '   起動中のプロセスか? 終了したプロセスかを調べる
            '----------------------------------------------------------------------------
            Dim win_title As String = EnumWindows_ary(i)
            win_title = Replace(win_title, ",", "")
            ' Each pass replaces double spaces with single ones, roughly halving every run: five
            ' spaces become 3, then 2, then 1. Twenty-one passes collapse very long runs, so
            ' splitting on single spaces gives stable word positions.
            For i2 As Integer = 0 To 20
                win_title = Replace(win_title, "  ", " ")
            Next
            ' A WSJT-X window needs "WSJT-X" and the further marker text checked below, and must
            ' not contain "JTDX".
            If InStr(win_title, "WSJT-X") > 0 Then
                If InStr(win_title, "by K1JT") > 0 Then
                    If InStr(win_title, "JTDX") = 0 Then
                        Label9.Text = "WSJT-X"
                        log_type = "WSJT-X"
                        kidou_exe_name = "WSJT-X"
                        me_str_2 = log_type.ToUpper
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                        Dim ary() As String = win_title.Split(" "c)
                        Dim wsjtx_title As String = ary(0) & " " & ary(1)
                        Label11.Text = wsjtx_title   '   WSJT-X　を起動中
                        ' The log must have at least one line; the last line is taken as the
                        ' newest record and the line count as the baseline.
                        Dim log_lines() As String = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                        Dim line_count As Integer = log_lines.Count()
                        ft8_str_last = log_lines(line_count - 1)
                        ft8_str_last_wsjtx = log_lines(line_count - 1)
                        wsjtx_rec = line_count
                        wsjtx_flag = 1
                        Label12.Text = line_count.ToString & " 件"
                        Label12.Enabled = True
                        wsjtx_last_adif_rec_mae = wsjtx_rec
                        Timer8.Enabled = False
                        last_qso_data_adif = log_lines(line_count - 1)
                        adif_log_file_path = wsjtx_log_adif
                    End If
                End If
            End If
            ' This program's own title contains "FT8toThw" and, through me_str_2, can also contain
            ' "JTDX", so it is excluded. JTDX windows must contain "HF" and must not be the "Wide
            ' Graph" window.
            If InStr(win_title, "FT8toThw") = 0 Then
                If InStr(win_title, "JTDX") > 0 Then
                    If InStr(win_title, "HF") > 0 Then
                        If InStr(win_title, "Wide Graph") = 0 Then
                            Label9.Text = "JTDX"
                            log_type = "JTDX"
                            kidou_exe_name = "JTDX"
                            me_str_2 = log_type.ToUpper
                            Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                            Dim ary() As String = win_title.Split(" "c)
                            ' Words 0 and 4 of the normalised title form the label, so the title
                            ' needs at least five words.
                            Dim jtdx_title As String = ary(0) & " " & ary(4)
                            Label13.Text = jtdx_title   '   JTDX　を起動中
                            Dim log_lines() As String = System.IO.File.ReadAllLines(jtdx_log_adif, System.Text.Encoding.Default)
                            Dim line_count As Integer = log_lines.Count()
                            jtdx_flag = 1   ' wsjtx /JTDX　いずれか１つ　2 つ同時には使えない
                            ft8_str_last = log_lines(line_count - 1)
                            jtdx_rec = line_count
                            Timer8.Enabled = False
                            last_qso_data_adif = log_lines(line_count - 1)
                            ft8_str_last_jtdx = log_lines(line_count - 1)
                            Label14.Text = jtdx_rec.ToString & " 件" '　起動中
                            Label14.Enabled = True
                            jtdx_last_adif_rec_mae = jtdx_rec
                            If System.IO.File.Exists(wsjtx_log_adif) = True Then
                                Dim log_lines2() As String = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                                Dim line_count2 As Integer = log_lines2.Count()
                            End If
                            adif_log_file_path = jtdx_log_adif
                        End If
                    End If
                End If
            End If
        Next
        '----------------------------------------------------------------------------
        '   起動していない時は log ファイルの最終行を読み込む
        '----------------------------------------------------------------------------
        If wsjtx_flag = 0 Then
            ' When WSJT-X is not running, its log is still read so the count and latest record are
            ' current. The label is disabled to show that the program is idle.
            Label11.Text = "WSJT-X 起動していない"
            If System.IO.File.Exists(wsjtx_log_adif) = True Then
                Dim log_lines_wsjtx() As String = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                Dim line_count_wsjtx As Integer = log_lines_wsjtx.Count()
                ft8_str_last = log_lines_wsjtx(line_count_wsjtx - 1)
                ft8_str_last_wsjtx = log_lines_wsjtx(line_count_wsjtx - 1)
                wsjtx_rec = line_count_wsjtx
                Label12.Text = line_count_wsjtx.ToString & " 件"
                Label12.Enabled = False
                wsjtx_last_adif_rec_mae = wsjtx_rec
                last_qso_data_adif = log_lines_wsjtx(line_count_wsjtx - 1)
                adif_log_file_path = wsjtx_log_adif
            End If
            kidou_exe_name = ""
            Label9.Text = ""
        End If
        If jtdx_flag = 0 Then
            Label13.Text = "JTDX 起動していない"
            If System.IO.File.Exists(jtdx_log_adif) = True Then
                Dim log_lines_jtdx() As String = System.IO.File.ReadAllLines(jtdx_log_adif, System.Text.Encoding.Default)
                Dim line_count_jtdx As Integer = log_lines_jtdx.Count()
                ft8_str_last = log_lines_jtdx(line_count_jtdx - 1)
                jtdx_rec = line_count_jtdx
                jtdx_last_adif_rec_mae = jtdx_rec
                last_qso_data_adif = log_lines_jtdx(line_count_jtdx - 1)
                ft8_str_last_jtdx = log_lines_jtdx(line_count_jtdx - 1)
                Label14.Text = jtdx_rec.ToString & " 件"
                Label14.Enabled = False
            End If
            kidou_exe_name = ""
            Label9.Text = ""
        End If

        If System.IO.File.Exists(LocalApplicationData_path & "\wsjt-x\wsjtx_log.adi") = True Then
            fp1 = 1
            log_type_wsjtx = "WSJT-X"
        End If
        If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\wsjtx_log.adi") = True Then
            fp2 = 1   '   wsjtx_log.adi file exist as jtdx start
            log_type_jtdx = "JTDX"
        End If

        '----------------------------------------------------
        '  どちらも起動していない時は存在する adif ファイルから log_type を決める
        '----------------------------------------------------
        If wsjtx_flag = 0 And jtdx_flag = 0 Then
            ' With neither program running, the path comes from the files that exist, and JTDX is
            ' chosen when both exist.
            If fp1 = 1 And fp2 = 0 Then  ' wsjtx_log_adif だけがあり jtdx_log_adif が無い
                adif_log_file_path = wsjtx_log_adif
                log_type = "WSJT-X"
            ElseIf fp1 = 0 And fp2 = 1 Then
                adif_log_file_path = jtdx_log_adif
                log_type = "JTDX"
            ElseIf fp1 = 1 And fp2 = 1 Then
                adif_log_file_path = jtdx_log_adif
                log_type = "JTDX"
            End If
        End If
    End Sub
    Private Sub Timer8_Tick(sender As Object, e As EventArgs) Handles Timer8.Tick
        Call Timer8_sub()
    End Sub
    '----------------------------------------------------------------------------
    '   起動中のプロセスか? 終了したプロセスかを調べる
    '   log が増えていれば転送する
    '----------------------------------------------------------------------------'
    Private Sub Timer8_sub()
        EnumWindows_fp = 0
        wsjtx_flag = 0
        jtdx_flag = 0
        kidou_exe_name = ""
        Call get_EnumWindows_sub()
        For i As Integer = 0 To EnumWindows_fp - 1

            Dim win_title As String = EnumWindows_ary(i)
            '同じキーワードが複数個検出されるのでまず整理調整
            win_title = Replace(win_title, ",", "")
            For i2 As Integer = 0 To 20
                win_title = Replace(win_title, "  ", " ")
            Next
            If InStr(win_title, "WSJT-X") > 0 Then
                If InStr(win_title, "by K1JT") > 0 Then
                    If InStr(win_title, "JTDX") = 0 Then
                        Label9.Text = "WSJT-X"
                        log_type = "WSJT-X"
                        kidou_exe_name = "WSJT-X"
                        me_str_2 = log_type.ToUpper
                        Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                        Dim ary() As String = win_title.Split(" "c)
                        Dim wsjtx_title As String = ary(0) & " " & ary(1)    '     WSJT-X のタイトル部分
                        Label11.Text = wsjtx_title   '   WSJT-X　を起動中
                        Dim log_lines2() As String = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                        Dim line_count2 As Integer = log_lines2.Count()
                        wsjtx_rec = line_count2
                        wsjtx_flag = 1   ' wsjtx /JTDX　いずれか１つ　2 つ同時には使えない
                        Label12.Text = line_count2.ToString & " 件"
                        Label12.Enabled = True
                        ' A strict less-than means an unchanged or shorter log triggers nothing;
                        ' the baseline is reset to the current count either way.
                        If wsjtx_last_adif_rec_mae < wsjtx_rec Then
                            Timer8.Enabled = False
                            last_qso_data_adif = log_lines2(line_count2 - 1)
                            ft8_str_last_wsjtx = log_lines2(line_count2 - 1)
                            ft8_str_last = ft8_str_last_wsjtx
                            Call add_adif_to_Hamlog_Timer8_sub()
                        End If
                        wsjtx_last_adif_rec_mae = wsjtx_rec
                        If System.IO.File.Exists(jtdx_log_adif) = True Then
                            Dim log_lines() As String = System.IO.File.ReadAllLines(jtdx_log_adif, System.Text.Encoding.Default)
                            Dim line_count As Integer = log_lines.Count()
                            jtdx_rec = line_count
                            Label14.Text = jtdx_rec.ToString & " 件" '　起動中
                            Label14.Enabled = False
                        End If
                    End If
                End If
            End If
            If InStr(win_title, "FT8toThw") = 0 Then
                If InStr(win_title, "JTDX") > 0 Then
                    If InStr(win_title, "HF") > 0 Then
                        If InStr(win_title, "Wide Graph") = 0 Then
                            Label9.Text = "JTDX"
                            log_type = "JTDX"
                            kidou_exe_name = "JTDX"
                            me_str_2 = log_type.ToUpper
                            Me.Text = me_str_1 & "  " & me_str_2 & "  " & me_str_3 & "  " & me_str_4
                            Dim ary() As String = win_title.Split(" "c)
                            Dim jtdx_title As String = ary(0) & " " & ary(4)
                            Label13.Text = jtdx_title   '   JTDX　を起動中
                            Dim log_lines As String() = System.IO.File.ReadAllLines(jtdx_log_adif, System.Text.Encoding.Default)
                            Dim line_count As Integer = log_lines.Count()
                            jtdx_flag = 1   ' wsjtx /JTDX　いずれか１つ　2 つ同時には使えない
                            jtdx_rec = line_count
                            ' Same growth test for the JTDX log.
                            If jtdx_last_adif_rec_mae < jtdx_rec Then
                                Timer8.Enabled = False
                                last_qso_data_adif = log_lines(line_count - 1)
                                ft8_str_last_jtdx = log_lines(line_count - 1)
                                ft8_str_last = log_lines(line_count - 1)
                                Call add_adif_to_Hamlog_Timer8_sub()
                                ' add_adif_to_Hamlog_Timer8_sub copies the other log's count into
                                ' jtdx_rec. It is set back to JTDX's own count here before
                                ' becoming the baseline.
                                jtdx_rec = line_count   '  JTDX の log の件数に戻す
                            End If
                            Label14.Text = jtdx_rec.ToString & " 件" '　起動中
                            Label14.Enabled = True
                            jtdx_last_adif_rec_mae = jtdx_rec
                            If System.IO.File.Exists(wsjtx_log_adif) = True Then
                                Dim log_lines2 As String() = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                                Dim line_count2 As Integer = log_lines2.Count()
                                wsjtx_rec = line_count2
                                Label12.Text = line_count2.ToString & " 件"
                                Label12.Enabled = False
                            End If
                        End If
                    End If
                End If
            End If
        Next
        If wsjtx_flag = 0 Then Label11.Text = "WSJT-X 起動していない"
        If jtdx_flag = 0 Then Label13.Text = "JTDX 起動していない"
    End Sub
    '----------------------------------------------------------------------------
    '   adif の行から FT8toThw で必要なデーター項目を取り出す
    '------------------------------------------------------------------------------
    Private Sub read_adif_sub()
        ' Splitting on "<" gives the text before the first tag, one "name:len>value " piece per
        ' tag, and a final piece such as "eor>". The loop runs from 1 to the upper bound minus 1,
        ' skipping the first and last pieces. For "<call:5>CALL1 <mode:3>FT8 <eor>" it visits only
        ' the call and mode pieces.
        Dim ary6() As String = adif_sub_str.Split("<"c)
        fp = ary6.GetUpperBound(0) - 1
        sub_mode_flag = 0
        submode_adi = ""
        call_adi = "" : mode_adi = "" : gl_adi = "" : ymd_adi = "" : hhmm_adi = ""
        band_adi = "" : freq_adi = "" : sent_adi = "" : rcvd_adi = ""
        For i As Integer = 1 To fp
            buf = ary6(i)
            Dim ary7() As String = buf.Split(">"c)
            ' Tag tests are case-sensitive lowercase. The value is the text after ">", including
            ' the trailing space before the next tag.
            If InStr("<" & buf, "<call:") > 0 Then
                call_adi = ary7(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Then
                mode_adi = ary7(1)
            ElseIf InStr("<" & buf, "<submode:") > 0 Then
                submode_adi = ary7(1)
                sub_mode_flag = 1
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Then
                gl_adi = ary7(1)
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Then
                ymd_adi = ary7(1)
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Then
                ' Four- and six-digit times both reduce to the first four characters, HHMM, so
                ' "123456" gives "1234".
                hhmm_adi = Microsoft.VisualBasic.Left(ary7(1), 4)
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(ary7(1), 4)
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Then
                ymd_adi = ary7(1)
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Then
                hhmm_adi = Microsoft.VisualBasic.Left(ary7(1), 4)
            ElseIf InStr("<" & buf, "<band:") > 0 Then
                band_adi = ary7(1)
            ElseIf InStr("<" & buf, "<freq:") > 0 Then
                freq_adi = ary7(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Then
                sent_adi = ary7(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Then
                rcvd_adi = ary7(1)

            End If
        Next i

        ' When a submode is present it replaces mode, so MFSK with submode FT4 is reported as FT4.
        If sub_mode_flag = 1 Then
            mode_adi = submode_adi
        End If
    End Sub
    '----------------------------------------------------------------------------
    '   新しい log を相手の adif にも追記し、Hamlog と eQSL へ転送する
    '----------------------------------------------------------------------------

    Private Sub add_adif_to_Hamlog_Timer8_sub()
        ' Runs its whole body only when external-log transfer is off. It converts the new record
        ' to the CSV row format and copies the raw line into the other program's log. It then
        ' resets both baselines, adds the grid row, transfers to Hamlog and eQSL as configured,
        ' and re-enables Timer8.
        If transfer_to_external_log = "No" Then
            If Trim(ft8_str_last) <> "" Then
                '--------------------------------
                '  ft8_str_last　を csv に変換
                '--------------------------------
                adif_sub_str = ft8_str_last
                ' CSV conversion is the same as in read_1st_qso_jtdx_wsjtx_sub: date gets dashes,
                ' time gets a colon, and the row ends with the W/J source tag.
                read_adif_sub()
                tmp1 = Microsoft.VisualBasic.Left(ymd_adi, 4)
                tmp2 = Mid(ymd_adi, 5, 2)
                tmp3 = Mid(ymd_adi, 7, 2)
                ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3
                tmp4 = hhmm_adi
                buf1 = Microsoft.VisualBasic.Left(tmp4, 2)
                buf2 = Mid(tmp4, 3, 2)
                hhmm_adi = buf1 & ":" & buf2
                bbuf = Trim(ymd_adi) & ","
                bbuf = bbuf & Trim(hhmm_adi) & ","
                bbuf = bbuf & Trim(call_adi) & ","
                bbuf = bbuf & Trim(gl_adi) & ","
                bbuf = bbuf & Trim(freq_adi) & ","
                bbuf = bbuf & Trim(mode_adi) & ","
                bbuf = bbuf & Trim(sent_adi) & ","
                bbuf = bbuf & Trim(rcvd_adi) & ","
                If adif_log_file_path = wsjtx_log_adif Then
                    bbuf = bbuf & "W"
                ElseIf adif_log_file_path = jtdx_log_adif Then
                    bbuf = bbuf & "J"
                End If

                If kidou_exe_name = "WSJT-X" Then
                    FileOpen(fileNo3, jtdx_log_adif, OpenMode.Append)  '  ファイル番号とファイル名の紐付け
                    PrintLine(fileNo3, ft8_str_last_wsjtx)
                ElseIf kidou_exe_name = "JTDX" Then
                    FileOpen(fileNo3, wsjtx_log_adif, OpenMode.Append)  '  ファイル番号とファイル名の紐付け
                    PrintLine(fileNo3, ft8_str_last_jtdx)
                End If
                FileClose(fileNo3)
                ' Both baselines are reset from the recounted files, each to the other log's
                ' count; after the mirror write the two counts are equal.
                Dim log_lines As String() = System.IO.File.ReadAllLines(jtdx_log_adif, System.Text.Encoding.Default)
                Dim line_count As Integer = log_lines.Count()
                jtdx_rec = line_count
                wsjtx_rec = jtdx_rec
                wsjtx_last_adif_rec_mae = jtdx_rec

                Dim log_lines2 As String() = System.IO.File.ReadAllLines(wsjtx_log_adif, System.Text.Encoding.Default)
                Dim line_count2 As Integer = log_lines2.Count()
                wsjtx_rec = line_count2
                jtdx_rec = wsjtx_rec
                jtdx_last_adif_rec_mae = wsjtx_rec
            End If
            ' The CSV row becomes the input for the grid append that follows.
            last_qso_data_csv = bbuf
            Call add_last_QSO_data_to_DataGridView1_sub_new_adif()
            '--------------------------------
            '  hdb に転送
            '-------------------------------
            If HamlogHdb_auto_append_flag = "Yes" Then
                Hamlog.Hwnd1 = Hamlog.FindWindow("TThwin", vbNullString)
                Threading.Thread.Sleep(200)
                Application.DoEvents()
                If Hwnd1 > 0 Then  '  正常に起動出来た？
                    Call AppendtoHDB_sub_from_adi_1()
                    Call send_to_THW_sub()
                Else
                    Call AppendtoHDB_sub_from_adi_1()
                    Call AppendtoHDB_sub_from_adi_2()
                End If
            End If
            If auto_sent_to_eqsl = "Yes" Then
                Threading.Thread.Sleep(200)
                Application.DoEvents()
                Call send_to_eQSL_sub()
            End If
            ' Timer8 was stopped by Timer8_sub before this call, and this is where polling
            ' resumes.
            Timer8.Enabled = True
        End If
    End Sub
    '--------------------------------------------------------
    '  ウィンドウを列挙する
    '--------------------------------------------------------
    Private Sub get_EnumWindows_sub()

        ' The counter is reset before enumeration. EnumWindows calls EnumerateWindow for each
        ' top-level window before returning, and the callers then read EnumWindows_ary from 0 to
        ' EnumWindows_fp - 1.
        EnumWindows_fp = 0
        '  存在するウィンドウを見つける
        EnumWindows(AddressOf EnumerateWindow, IntPtr.Zero)
    End Sub

End Class
