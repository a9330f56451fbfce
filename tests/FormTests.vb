''' <summary>
''' Covers the 設定 dialog (Form3), Form4's time check, the error-log box and the saved window
''' position. Modal dialogs are answered from with_dialogs' timer, because ShowDialog blocks the
''' test thread until they close.
''' </summary>
Public Class FormTests
    ' No FT8toThw.ini opens 設定, whose Cancel leaves the window as it is; OK stores the values, the next start runs with them.
    <Fact>
    Public Sub Settings_are_stored_by_ok_and_kept_by_cancel()
        setup_two_logs()
        ' Without the ini, start opens Form3 with TextBox2 already holding JTDX's log path.
        ' Button2 closes it without writing an ini.
        File.Delete(strPath & "FT8toThw.ini")
        Dim f As Form1 = Nothing
        with_dialogs(Sub() f = start_form1(), Sub(frm)
                                                  Assert.Equal(share & "\JTDX\wsjtx_log.adi", CType(frm, Form3).TextBox2.Text)
                                                  CType(frm, Form3).Button2.PerformClick()
                                              End Sub)
        Assert.True(f.Visible)
        Assert.False(File.Exists(strPath & "FT8toThw.ini"))
        stop_form1(f)
        with_dialogs(Sub() Call New Form3().ShowDialog(), Sub(frm)
                                                         Dim f3 As Form3 = CType(frm, Form3)
                                                         f3.TextBox1.Text = root & "\My.hdb"
                                                         f3.ComboBox3.SelectedItem = "ja_jst"
                                                         f3.ComboBox4.SelectedItem = "No"
                                                         f3.ComboBox12.SelectedItem = "Yes"
                                                         f3.Button1.PerformClick()
                                                     End Sub)
        Assert.Contains("ja_dx_flag_zero=Yes", File.ReadAllText(strPath & "JT65toThw.ini"))
        f = start_form1()
        Try
            ' The next start reads back the path from TextBox1, and "ja_jst" shows as the JA-only
            ' JST label.
            Assert.Equal("Hamlog.hdb : " & root & "\My.hdb", f.Label1.Text)
            Assert.Equal("Hamlog 時刻 : JA 局のみ JST", f.Label3.Text)
        Finally
            stop_form1(f)
        End Try
    End Sub

    ' The SNTP time of a reply, and the offset against the NTP stand-in; an empty or silent server is said.
    <Fact>
    Public Sub Adjust_time_reads_the_server_offset()
        Assert.Equal(New Date(2000, 1, 1, 0, 0, 0, 500, DateTimeKind.Utc), Form4.ntp_to_date({&HBC, &H17, &HC2, 0, &H80, 0, 0, 0}, 0))
        Dim bin As String = Path.GetDirectoryName(GetType(TestEnv).Assembly.Location)
        ' Runs a local SNTP server through python3; the one-second sleep below gives it time to
        ' bind before Button1 asks it.
        Dim server As Process = Process.Start("python3", Path.Combine(bin, "..", "..", "..", "stubs", "sntp_server.py"))
        Dim f4 As New Form4()
        Try
            f4.Show()
            Threading.Thread.Sleep(1000)
            f4.TextBox1.Text = "127.0.0.1"
            call_private(f4, "Button1_Click", Nothing, EventArgs.Empty)
            ' Label7 holds the offset as "n 秒". The server shares this machine's clock, so the
            ' offset stays within ±0.5 s.
            Assert.InRange(CDbl(f4.Label7.Text.Replace(" 秒", "")), -0.5, 0.5)
            server.Kill()
            server.WaitForExit()
            ' Once the server is killed, the same address gets a no-reply message; an empty box
            ' gets a request for a server.
            Assert.Contains("127.0.0.1 から応答がありません。", messages_of(Sub() call_private(f4, "Button1_Click", Nothing, EventArgs.Empty)).Single())
            f4.TextBox1.Text = ""
            Assert.Equal({"NTP サーバーを入力して下さい。"}, messages_of(Sub() call_private(f4, "Button1_Click", Nothing, EventArgs.Empty)))
        Finally
            If Not server.HasExited Then server.Kill()
            f4.Dispose()
        End Try
    End Sub

    ' The error.log box writes error_FT8toThw.log with the ini, the password masked.
    <Fact>
    Public Sub Error_log_masks_the_password()
        setup_two_logs("login_password=secret")
        Dim f As Form1 = start_form1()
        Try
            ' Ticking the box opens error_FT8toThw.log and writes the ini into it; unticking
            ' closes it so it can be read.
            f.CheckBox1.Checked = True
            f.CheckBox1.Checked = False
            Dim log As String = File.ReadAllText(strPath & "error_FT8toThw.log")
            Assert.Contains("login_password=********", log)
            Assert.DoesNotContain("secret", log)
        Finally
            stop_form1(f)
        End Try
    End Sub

    ' Exit saves the window position, and the next start puts the window there.
    <Fact>
    Public Sub Exit_saves_the_window_position()
        setup_two_logs()
        Dim f As Form1 = start_form1()
        ' Left is checked in the saved file, and Width is checked on the window after the restart.
        f.Left = 77
        f.Width = 555
        call_private(f, "ExitToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        stop_form1(f)
        Assert.Contains("Form1_Left=77", File.ReadAllText(strPath & "FT8toThw_Form1_posi.ini"))
        f = start_form1()
        Try
            Assert.Equal(555, f.Width)
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
