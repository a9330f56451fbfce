'-----------------------------------------------------------------------
'  [ 設定 ] 画面 : FT8toThw.ini の [Config] を編集する
'-----------------------------------------------------------------------
Public Class Form3

    ''' <summary>
    ''' Load copies each shared setting from Module1 into one control, and Button1_Click copies the
    ''' same controls back in the same pairing, so a setting added to the form needs a line in both
    ''' places.
    ''' </summary>
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = hamlog_hdb_dir
        ' set_combo selects only an item whose text equals the stored value exactly; a value that
        ' is not in the list, including "", leaves the combo box with no item selected.
        set_combo(ComboBox1, HamlogHdb_auto_append_flag)
        set_combo(ComboBox2, HamlogHdb_auto_save_flag)
        '  log ファイルが未設定ならば標準の場所
        If Trim(jtdx_log_adif) = "" Then
            ' When no JTDX log is set, the box shows the default path under
            ' LocalApplicationData_path, but jtdx_log_adif itself stays "" until OK copies this
            ' text into it.
            TextBox2.Text = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        Else
            TextBox2.Text = jtdx_log_adif
        End If
        If Trim(wsjtx_log_adif) = "" Then
            ' WSJT-X gets the same treatment: the default path is only displayed, and it is stored
            ' only when OK is pressed.
            TextBox3.Text = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
        Else
            TextBox3.Text = wsjtx_log_adif
        End If
        set_combo(ComboBox3, time_utc_jst)
        TextBox4.Text = QSL_str
        TextBox5.Text = rmks1_koumoku_jun   '  TX_PWR,QSLMSG,Comment,LogType の順番
        TextBox6.Text = rmks2_koumoku_jun
        set_combo(ComboBox4, transfer_to_external_log)
        set_combo(ComboBox5, send_freq_to_thw)
        set_combo(ComboBox6, send_freq_type)
        TextBox7.Text = IPAddress
        TextBox8.Text = login_id
        TextBox9.Text = login_password
        TextBox10.Text = qth_nickname
        set_combo(ComboBox7, auto_sent_to_eqsl)
        set_combo(ComboBox8, send_to_thw_name_from_JTAlert)
        set_combo(ComboBox9, qth_rmk_from_JTAlert)
        set_combo(ComboBox10, pre_qth_from_JTAlert)
        TextBox11.Text = QRZcom_ID
        set_combo(ComboBox11, wsjtx_use_udp_n1mm_to_log)
        set_combo(ComboBox12, ja_dx_flag_zero)
    End Sub

    ''' <summary>
    ''' Items.IndexOf compares with Equals, which is case-sensitive for strings, so "yes" does not
    ''' match an item "Yes" and gives -1, which clears the selection.
    ''' </summary>
    Private Sub set_combo(ByVal cb As ComboBox, ByVal value As String)
        cb.SelectedIndex = cb.Items.IndexOf(value)
    End Sub

    '-----------------------------
    '  OK : 入力内容を FT8toThw.ini に保存
    '-----------------------------
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' OK takes each control's Text as it stands, with no checking, and each combo box's Text
        ' rather than its SelectedItem.
        hamlog_hdb_dir = TextBox1.Text
        HamlogHdb_auto_append_flag = ComboBox1.Text
        HamlogHdb_auto_save_flag = ComboBox2.Text
        jtdx_log_adif = TextBox2.Text
        wsjtx_log_adif = TextBox3.Text
        time_utc_jst = ComboBox3.Text
        QSL_str = TextBox4.Text
        rmks1_koumoku_jun = TextBox5.Text
        rmks2_koumoku_jun = TextBox6.Text
        transfer_to_external_log = ComboBox4.Text
        send_freq_to_thw = ComboBox5.Text
        send_freq_type = ComboBox6.Text
        IPAddress = TextBox7.Text
        login_id = TextBox8.Text
        login_password = TextBox9.Text
        qth_nickname = TextBox10.Text
        auto_sent_to_eqsl = ComboBox7.Text
        send_to_thw_name_from_JTAlert = ComboBox8.Text
        qth_rmk_from_JTAlert = ComboBox9.Text
        pre_qth_from_JTAlert = ComboBox10.Text
        QRZcom_ID = TextBox11.Text
        wsjtx_use_udp_n1mm_to_log = ComboBox11.Text
        ja_dx_flag_zero = ComboBox12.Text
        ' ini_write saves the shared variables, so it has to come after every assignment above, or
        ' the file would keep the old values.
        ini_write()
        Me.Close()
    End Sub

    '-----------------------------
    '  キャンセル : 何も変えずに閉じる
    '-----------------------------
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Cancel changes nothing, because Load only reads the shared variables; they change only
        ' in Button1_Click.
        Me.Close()
    End Sub
End Class
