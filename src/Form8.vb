'-----------------------------------------------------------------------
'  Export_ADIF : Hamlog.hdb の新しい QSO を LoTW, eQSL, ClubLog 用の ADIF ファイルに書き出す
'-----------------------------------------------------------------------
Public Class Form8

    ''' <summary>
    ''' The index s into this array is the same s used by mode_box, ja_dx_box, mode_flags and the
    ''' output file names.
    ''' </summary>
    Dim service_name() As String = {"LoTW", "eQSL", "ClubLog"}

    '-----------------------------
    '  サービス s (0 : LoTW, 1 : eQSL, 2 : ClubLog) のモード k (0 : SSB, 1 : CW, 2 : FM,
    '  3 : RTTY, 4 : PSK, 5 : DIGI) のチェックボックス
    '-----------------------------
    Private Function mode_box(ByVal s As Integer, ByVal k As Integer) As CheckBox
        ' The check boxes are numbered s*6+k+1, so eQSL (s=1) CW (k=1) is CheckBox8; Find searches
        ' child containers too, and (0) throws if no control has that name.
        Return CType(Me.Controls.Find("CheckBox" & (s * 6 + k + 1).ToString, True)(0), CheckBox)
    End Function

    Private Function ja_dx_box(ByVal s As Integer) As ComboBox
        ' Each service has one JA/DX combo box, ComboBox1 to ComboBox3 in the order LoTW, eQSL,
        ' ClubLog.
        Return CType(Me.Controls.Find("ComboBox" & (s + 1).ToString, True)(0), ComboBox)
    End Function

    '-----------------------------
    '  FT8toThw.ini のモードの設定 (サービス毎に SSB, CW, FM, RTTY, PSK, DIGI)
    '-----------------------------
    Private Function mode_flags() As String()()
        ' The arrays are rebuilt from the current variables on every call, so a call made after
        ' store_settings_sub reflects the check boxes; the column order matches mode_kind's
        ' numbers 0 to 5.
        Return { _
            New String() {LoTW_mode_ssb, LoTW_mode_cw, LoTW_mode_fm, LoTW_mode_rtty, LoTW_mode_psk, LoTW_mode_digi}, _
            New String() {eQSL_mode_ssb, eQSL_mode_cw, eQSL_mode_fm, eQSL_mode_rtty, eQSL_mode_psk, eQSL_mode_digi}, _
            New String() {ClubLog_mode_ssb, ClubLog_mode_cw, ClubLog_mode_fm, ClubLog_mode_rtty, ClubLog_mode_psk, ClubLog_mode_digi}}
    End Function

    Private Sub Form8_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim flags()() As String = mode_flags()
        Dim ja_dx() As String = {LoTW_adif_out_ja_dx, eQSL_adif_out_ja_dx, ClubLog_adif_out_ja_dx}
        For s As Integer = 0 To 2
            For k As Integer = 0 To 5
                ' Only the exact text "Yes" ticks a box; "" or any other text leaves it unticked.
                mode_box(s, k).Checked = (flags(s)(k) = "Yes")
            Next
            ' Math.Max turns the -1 for an unknown or empty setting into the first item.
            ja_dx_box(s).SelectedIndex = Math.Max(0, ja_dx_box(s).Items.IndexOf(ja_dx(s)))
        Next
        ' read_hdb_rec sets recno to the record count, so the label shows the records after the
        ' last exported one; when none are new, the first number is greater than the second.
        read_hdb_rec()
        Label1.Text = "Hamlog.hdb : " & (Val(hdb_now_last_number) + 1).ToString & " ～ " & recno.ToString
    End Sub

    '-----------------------------
    '  チェックボックスの内容を FT8toThw.ini 用の変数に入れる
    '-----------------------------
    Private Sub store_settings_sub()
        ' The lambda writes "Yes" or "No", which is the form Form8_Load compares against when it
        ' reads the settings back.
        Dim yn = Function(s As Integer, k As Integer) If(mode_box(s, k).Checked, "Yes", "No")
        LoTW_mode_ssb = yn(0, 0) : LoTW_mode_cw = yn(0, 1) : LoTW_mode_fm = yn(0, 2)
        LoTW_mode_rtty = yn(0, 3) : LoTW_mode_psk = yn(0, 4) : LoTW_mode_digi = yn(0, 5)
        eQSL_mode_ssb = yn(1, 0) : eQSL_mode_cw = yn(1, 1) : eQSL_mode_fm = yn(1, 2)
        eQSL_mode_rtty = yn(1, 3) : eQSL_mode_psk = yn(1, 4) : eQSL_mode_digi = yn(1, 5)
        ClubLog_mode_ssb = yn(2, 0) : ClubLog_mode_cw = yn(2, 1) : ClubLog_mode_fm = yn(2, 2)
        ClubLog_mode_rtty = yn(2, 3) : ClubLog_mode_psk = yn(2, 4) : ClubLog_mode_digi = yn(2, 5)
        LoTW_adif_out_ja_dx = ja_dx_box(0).Text
        eQSL_adif_out_ja_dx = ja_dx_box(1).Text
        ClubLog_adif_out_ja_dx = ja_dx_box(2).Text
    End Sub

    '-----------------------------
    '  モードの種類 0 : SSB, 1 : CW, 2 : FM, 3 : RTTY, 4 : PSK, 5 : DIGI (FT8, FT4 などその他)
    '-----------------------------
    Public Shared Function mode_kind(ByVal mode As String) As Integer
        ' Trim and UCase make " usb" map to 0; after the Select, "PSK31" matches Like "PSK*" and
        ' gives 4, and anything else, such as "FT8" or "", gives 5.
        Select Case UCase(Trim(mode))
            Case "SSB", "LSB", "USB"
                Return 0
            Case "CW"
                Return 1
            Case "FM"
                Return 2
            Case "RTTY"
                Return 3
        End Select
        If UCase(Trim(mode)) Like "PSK*" Then Return 4
        Return 5
    End Function

    '-----------------------------
    '  サービスの設定でこの QSO を書き出すか (ja_dx_chk は check_JA_DX_sub の結果)
    '-----------------------------
    Public Shared Function export_ok(ByVal mode_flags() As String, ByVal ja_dx As String, ByVal mode As String) As Boolean
        ' mode_kind always returns 0 to 5, which fits the six-entry row; ja_dx_chk has to be set
        ' by check_JA_DX_sub for this call beforehand, and a ja_dx value other than "JA" or "DX"
        ' passes both tests.
        If mode_flags(mode_kind(mode)) <> "Yes" Then Return False
        If ja_dx = "JA" And ja_dx_chk <> "ja" Then Return False
        If ja_dx = "DX" And ja_dx_chk <> "dx" Then Return False
        Return True
    End Function

    '-----------------------------
    '  Hamlog のレコード (rec(1) Call, rec(2) yy/MM/dd, rec(3) HH:mmU または HH:mmJ, rec(4) His,
    '  rec(5) My, rec(6) Freq, rec(7) Mode, rec(9) GL) を ADIF の 1 行にする。時刻は UTC
    '-----------------------------
    Public Shared Function adif_record(ByVal rec() As String) As String
        ' The year is built as "20" plus rec(2) and the time is the first five characters of
        ' rec(3); a "J" suffix shifts back 9 hours, so 03:00J becomes 18:00 UTC and qso_date moves
        ' to the previous day.
        Dim t As Date = Date.ParseExact("20" & Trim(rec(2)) & " " & Microsoft.VisualBasic.Left(Trim(rec(3)), 5), "yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture)
        If UCase(Microsoft.VisualBasic.Right(Trim(rec(3)), 1)) = "J" Then t = t.AddHours(-9) ' JST -> UTC
        Dim adif As String = adif_field("call", rec(1))
        adif = adif & adif_field("qso_date", t.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture))
        adif = adif & adif_field("time_on", t.ToString("HHmm", Globalization.CultureInfo.InvariantCulture))
        adif = adif & adif_field("band", get_band(rec(6)))
        ' When rec(6) is a band name from qrg_list.csv, the freq field is left out and only band
        ' carries it; a number is written unchanged.
        adif = adif & adif_field("freq", If(is_qrg(rec(6)), "", rec(6)))
        adif = adif & adif_field("mode", rec(7))
        adif = adif & adif_field("rst_sent", rec(4))
        adif = adif & adif_field("rst_rcvd", rec(5))
        adif = adif & adif_field("gridsquare", rec(9))
        Return adif & "<eor>"
    End Function

    Private Shared Function adif_field(ByVal name As String, ByVal value As String) As String
        value = Trim(value)
        If value = "" Then Return ""
        ' The length is Len of the trimmed value, so "FT8" becomes "<mode:3>FT8 "; an empty value
        ' drops the whole field.
        Return "<" & name & ":" & Len(value).ToString & ">" & value & " "
    End Function

    '-----------------------------
    '  Export
    '-----------------------------
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The check boxes are stored first, so the export uses the current choices and ini_write
        ' below saves them.
        store_settings_sub()
        Dim flags()() As String = mode_flags()
        Dim ja_dx() As String = {LoTW_adif_out_ja_dx, eQSL_adif_out_ja_dx, ClubLog_adif_out_ja_dx}
        read_hdb_rec()
        ' Val of "" is 0, so with no saved number the export starts at record 1.
        Dim first_rec As Integer = CInt(Val(hdb_now_last_number)) + 1
        If first_rec > recno Then
            ' The settings are saved even when there is nothing to export.
            ini_write()
            Label2.Text = "新しい QSO はありません。"
            MessageBox.Show(Label2.Text)
            Exit Sub
        End If
        Dim out(2) As System.Text.StringBuilder
        Dim count(2) As Integer
        For s As Integer = 0 To 2
            out(s) = New System.Text.StringBuilder()
            out(s).AppendLine("ADIF Export from FT8toThw.exe for " & service_name(s))
            out(s).AppendLine("<ADIF_VER:5>3.1.0 <PROGRAMID:8>FT8toThw <eoh>")
        Next
        ' Handle 0 is opened for the reading loop; read_hdb_rec above used handle 1 and has
        ' already closed it.
        HamlogOpen(0, hamlog_hdb_dir, 0)
        For r As Integer = first_rec To recno
            THW_read(0, r)
            Dim rec(16) As String
            For f As Integer = 1 To 16
                ' The DLL fills a string of 255 spaces, prepared in advance, with NUL-terminated
                ' text, and the field is kept up to the first Chr(0).
                Dim buffer As String = Space(255)
                THWVB_GetBuffer(0, buffer, f)
                rec(f) = Microsoft.VisualBasic.Left(buffer, InStr(buffer, Chr(0)) - 1)
            Next
            calls_chk = UCase(Trim(rec(1)))
            ' check_JA_DX_sub reads calls_chk and sets ja_dx_chk, which export_ok reads, so it
            ' must run for each record before the service loop.
            check_JA_DX_sub()
            For s As Integer = 0 To 2
                If export_ok(flags(s), ja_dx(s), rec(7)) Then
                    out(s).AppendLine(adif_record(rec))
                    count(s) = count(s) + 1
                End If
            Next
        Next
        HamlogClose(0, 0)
        Label2.Text = ""
        For s As Integer = 0 To 2
            If count(s) > 0 Then
                ' A file is written only for a service with at least one record, so an earlier
                ' file for a service with none is left as it was; Encoding.Default writes ANSI.
                System.IO.File.WriteAllText(strPath & "FT8toThw_" & service_name(s) & ".adi", out(s).ToString, System.Text.Encoding.Default)
            End If
            Label2.Text = Label2.Text & service_name(s) & " : " & count(s).ToString & " 件  "
        Next
        ' Both numbers become recno, so the next export starts at recno+1.
        hdb_now_last_number = recno.ToString
        hdb_new_last_number = recno.ToString
        ini_write()
        ' After an export the label shows recno+1 ～ recno, a range with no records in it.
        Label1.Text = "Hamlog.hdb : " & (recno + 1).ToString & " ～ " & recno.ToString
        MessageBox.Show(Label2.Text)
    End Sub
End Class
