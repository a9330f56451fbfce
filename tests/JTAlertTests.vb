''' <summary>
''' JTAlert's qso.xml under HamApps gives a Name and a QTH. After AppendtoHDB_sub_from_adi_1 and _2,
''' they land in Hamlog.hdb field 10 and, prefixed "QTH:", in field 13 (Rmk2).
''' </summary>
Public Class JTAlertTests
    ' JTAlert's name and QTH go to Hamlog's Name and the chosen Rmks, only for the call they are of.
    <Fact>
    Public Sub Name_and_qth_come_from_jtalert_for_its_call_only()
        setup_two_logs("HamlogHdb_auto_append_flag=Yes" & vbLf & "send_to_thw_name_from_JTAlert=Yes" & vbLf & "qth_rmk_from_JTAlert=Rmk2" & vbLf & "pre_qth_from_JTAlert=Yes")
        Directory.CreateDirectory(Path.Combine(share, "HamApps", "JTAlert"))
        File.WriteAllText(Path.Combine(share, "HamApps", "JTAlert", "qso.xml"), "<QSO><CALL>JA3AAA</CALL><NAME>Taro</NAME><QTH>Osaka</QTH></QSO>")
        Dim f As Form1 = start_form1()
        Try
            For Each c As String In {"JA3AAA", "JA4BBB"}
                last_qso_data_adif = adif(c, "20261215", "231500", "21.075300", "")
                call_private(f, "AppendtoHDB_sub_from_adi_1")
                call_private(f, "AppendtoHDB_sub_from_adi_2")
            Next
            Dim hdb() As String = File.ReadAllLines(root & "/Hamlog.hdb")
            Assert.Equal({"JA3AAA", "Taro", "QTH:Osaka"}, hdb(0).Split(vbTab).Where(Function(x, i) i = 0 Or i = 10 Or i = 13))
            ' JA4BBB is not the call in qso.xml, so both fields stay empty.
            Assert.Equal({"JA4BBB", "", ""}, hdb(1).Split(vbTab).Where(Function(x, i) i = 0 Or i = 10 Or i = 13))
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
