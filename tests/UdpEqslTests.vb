Imports System.Net.Sockets

Public Class UdpEqslTests
    ' A WSJT-X logged-ADIF datagram on UDP 2333 reaches Hamlog.hdb once; one without <call: is ignored.
    <Fact>
    Public Sub Udp_qso_reaches_the_hdb_once()
        ' Settings are joined with vbLf, one key=value per line; they turn on UDP logging,
        ' appending to Hamlog.hdb and UTC times.
        setup_two_logs("wsjtx_use_udp_n1mm_to_log=Yes" & vbLf & "HamlogHdb_auto_append_flag=Yes" & vbLf & "time_utc_jst=all_utc")
        Dim wsjtx As Process = open_window("Qt5QWindowIcon", "WSJT-X   v2.6.1   by K1JT et al.")
        Dim f As Form1 = start_form1()
        Dim udp As New UdpClient()
        Try
            ' Activation is raised by hand through call_private, with no sender and empty event
            ' args.
            call_private(f, "Form1_Activated", Nothing, EventArgs.Empty)
            Dim hdb As String = root & "/Hamlog.hdb"
            ' The same QSO is sent twice, then a bare <eor> with no call, so a single resulting
            ' line shows both the duplicate and the call-less datagram were dropped.
            For Each datagram As String In {adif("VK2XX", "20261215", "090000", "14.076100", "QF56"), adif("VK2XX", "20261215", "090000", "14.076100", "QF56"), "<eor>"}
                Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(datagram)
                udp.Send(bytes, bytes.Length, "127.0.0.1", 2333)
                ' Each datagram gets 1.5 s to be handled before the next is sent and before the
                ' file is read.
                Threading.Thread.Sleep(1500)
            Next
            ' Single() throws unless Hamlog.hdb holds exactly one line.
            Dim rec() As String = File.ReadAllLines(hdb).Single().Split(vbTab)
            ' The date 20261215 must become 26/12/15 and the time 090000 must become 09:00U.
            Assert.Equal({"VK2XX", "26/12/15", "09:00U", "QF56", "Australia"}, {rec(0), rec(1), rec(2), rec(8), rec(11)})
        Finally
            udp.Close()
            wsjtx.Kill()
            stop_form1(f)
        End Try
    End Sub

    ' send_to_eQSL_sub uploads send_to_eQSL.adi (login header and the QSO) to eQSL.cc's import.
    <Fact>
    Public Sub Qso_is_uploaded_to_eqsl()
        setup_two_logs("login_id=JA1ZZZ" & vbLf & "login_password=secret" & vbLf & "qth_nickname=Home")
        Dim bin As String = Path.GetDirectoryName(GetType(TestEnv).Assembly.Location)
        Dim received As String = Path.Combine(root, "eqsl")
        Dim server As Process = Process.Start("python3", Path.Combine(bin, "..", "..", "..", "stubs", "eqsl_server.py") & " " & received)
        Dim f As Form1 = start_form1()
        Try
            Threading.Thread.Sleep(1000)
            call_private(f, "send_to_eQSL_sub")
            ' Exactly one uploaded file ending in send_to_eQSL.adi must reach the stub's folder.
            Dim sent() As String = File.ReadAllLines(Directory.GetFiles(received, "*send_to_eQSL.adi").Single())
            ' Each ADIF length counts the value's characters: JA1ZZZ and secret are 6, and Home is
            ' 4.
            Assert.Equal("<EQSL_USER:6>JA1ZZZ<EQSL_PSWD:6>secret<APP_EQSL_QTH_NICKNAME:4>Home <eoh>", sent(2))
            Assert.Equal(adif("DL1AA", "20261203", "080000", "14.076100"), sent(3))   ' the newest QSO of the merged log
        Finally
            server.Kill()
            stop_form1(f)
        End Try
    End Sub
End Class
