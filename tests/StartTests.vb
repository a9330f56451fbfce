''' <summary>
''' On start, WSJT-X's log is backed up into a folder whose name begins with "20". Both logs are
''' then merged into one identical file in each program's folder, and every QSO fills the grid. With
''' only one log, a QSO new to that program goes to Hamlog.hdb once and also creates the other
''' program's log.
''' </summary>
Public Class StartTests
    ' Start with the ini and both logs: a dated backup, and the grid holds the merged QSOs; the merged
    ' logs keep their headers first, another station's record, a comment with "#", even with JTDX's MyCall blank.
    <Fact>
    Public Sub Start_merges_both_logs_into_the_grid()
        Dim shared_qso As String = adif("W1ABC", "20261201", "101500", "14.075900", "FN42")
        ' The comment containing "#" must come through the merge whole.
        Dim hash_qso As String = adif("JA2XYZ", "20261202", "153000", "7.041200").Replace("<eor>", "<comment:5>TU #1 <eor>")
        setup({shared_qso, hash_qso}, _
              {shared_qso, adif("DL1AA", "20261203", "080000", "14.076100"), adif("VK2XX", "20261203", "090000", "14.076100", "QF56", "JA9OTH")})
        File.WriteAllText(Path.Combine(share, "JTDX", "JTDX.ini"), "[Configuration]" & vbLf & "MyCall=" & vbLf)
        Dim original() As String = File.ReadAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"))
        Dim f As Form1 = start_form1()
        Try
            Dim backup As String = Directory.GetDirectories(Path.Combine(share, "WSJT-X"), "20*").Single()
            Assert.Equal(original, File.ReadAllLines(Path.Combine(backup, "wsjtx_log.adi")))
            Assert.Equal({"1 W1ABC", "2 JA2XYZ", "3 DL1AA", "4 VK2XX"}, grid_calls(f))
            Dim merged() As String = File.ReadAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"))
            Assert.Equal(File.ReadAllLines(Path.Combine(share, "JTDX", "wsjtx_log.adi")), merged)
            ' Both headers come first, then JTDX's records. The shared W1ABC appears once, so the
            ' grid has four rows.
            Assert.Equal({"JTDX ADIF Export<eoh>", "WSJT-X ADIF Export<eoh>", shared_qso, hash_qso}, merged.Take(4))
            Assert.Equal("Hamlog.hdb : " & root & "\Hamlog.hdb", f.Label1.Text)
            Assert.Equal("Hamlog 時刻 : 全て UTC", f.Label3.Text)
        Finally
            stop_form1(f)
        End Try
    End Sub

    ' A start with one program's log only; a new QSO goes to Hamlog.hdb once and creates the other log.
    <Fact>
    Public Sub Start_with_one_log_takes_each_new_qso_once()
        For Each prog As String In {"WSJT-X", "JTDX"}
            Dim other As String = If(prog = "JTDX", "WSJT-X", "JTDX")
            ' Each pass starts fresh, deletes the other program's log, and opens the window of the
            ' program being tested.
            setup_two_logs("HamlogHdb_auto_append_flag=Yes")
            File.Delete(Path.Combine(share, other, "wsjtx_log.adi"))
            Dim f As Form1 = start_form1()
            Dim window As Process = open_window("Qt5QWindowIcon", If(prog = "JTDX", "JTDX   by HF community   v2.2.159", "WSJT-X   v2.6.1   by K1JT et al."))
            Try
                Dim new_qso As String = adif("JA3AAA", "20261215", "231500", "21.075300")
                call_private(f, "Timer8_sub")
                File.AppendAllText(Path.Combine(share, prog, "wsjtx_log.adi"), new_qso & vbLf)
                call_private(f, "Timer8_sub")
                ' A third call with nothing new must not append again.
                call_private(f, "Timer8_sub")
                Assert.Single(File.ReadAllLines(root & "/Hamlog.hdb"))
                ' The other log is created holding only the new QSO, with no header.
                Assert.Equal({new_qso}, File.ReadAllLines(Path.Combine(share, other, "wsjtx_log.adi")))
                Assert.Equal("2 JA3AAA", grid_calls(f).Last())
            Finally
                window.Kill()
                stop_form1(f)
            End Try
        Next
    End Sub
End Class
