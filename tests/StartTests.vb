Public Class StartTests
    ' J1-J3: start with the ini and both logs: a dated backup, and the grid holds the merged QSOs of this station.
    <Fact>
    Public Sub Start_merges_both_logs_into_the_grid()
        Dim shared_qso As String = adif("W1ABC", "20261201", "101500", "14.075900", "FN42")
        setup({shared_qso, adif("JA2XYZ", "20261202", "153000", "7.041200")}, _
              {shared_qso, adif("DL1AA", "20261203", "080000", "14.076100"), adif("VK2XX", "20261203", "090000", "14.076100", "QF56", "JA9OTH")})
        Dim original() As String = File.ReadAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"))
        Dim f As Form1 = start_form1()
        Try
            Dim backup As String = Directory.GetDirectories(Path.Combine(share, "WSJT-X"), "20*").Single()
            Assert.Equal(original, File.ReadAllLines(Path.Combine(backup, "wsjtx_log.adi")))
            Assert.Equal({"1 W1ABC", "2 JA2XYZ", "3 DL1AA"}, grid_calls(f))
            Assert.Equal(File.ReadAllLines(Path.Combine(share, "JTDX", "wsjtx_log.adi")), File.ReadAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi")))
            Assert.Equal("Hamlog.hdb : " & root & "\Hamlog.hdb", f.Label1.Text)
            Assert.Equal("Hamlog 時刻 : 全て UTC", f.Label3.Text)
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
