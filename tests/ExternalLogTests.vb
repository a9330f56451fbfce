Imports System.Net.Sockets

''' <summary>
''' Form1 listens on TCP 52001 for JTDX's logged QSO, and Timer2_Tick handles what arrived. It adds
''' the QSO to the grid and appends it to WSJT-X's log and to JTDX's org copy. Exit_sub then closes
''' the connection.
''' </summary>
Public Class ExternalLogTests
    ' JTDX's external log on TCP 52001; Timer2_Tick adds the QSO to the grid and to both logs,
    ' with error.log ticked (its file number is the window thread's).
    <Fact>
    Public Sub Tcp_message_adds_the_newest_jtdx_qso_once()
        ' transfer_to_external_log=Yes with an IPAddress makes Form1 listen; JTDX.ini below
        ' enables the TCP connection.
        setup_two_logs("transfer_to_external_log=Yes" & vbLf & "IPAddress=127.0.0.1")
        File.WriteAllText(Path.Combine(share, "JTDX", "JTDX.ini"), "[Configuration]" & vbLf & "MyCall=JA1ZZZ" & vbLf & "EnableTCPConnection=true" & vbLf)
        Dim f As Form1 = start_form1()
        f.CheckBox1.Checked = True
        Dim new_qso As String = adif("JA3AAA", "20261215", "231500", "21.075300")
        ' The QSO is in JTDX's own log before the message arrives, as the newest record there.
        File.AppendAllText(Path.Combine(share, "JTDX", "wsjtx_log.adi"), new_qso & vbLf)
        Dim client As New TcpClient("127.0.0.1", 52001)
        Try
            Dim stm As NetworkStream = client.GetStream()
            ' The same message is sent twice. Only the first waits, up to 5 s, for msg to change;
            ' the second shows that a repeat is not added again.
            For n As Integer = 1 To 2
                Dim msg_before As String = msg
                Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(new_qso)
                stm.Write(bytes, 0, bytes.Length)
                Dim until As Date = Date.Now.AddSeconds(5)
                Do While msg = msg_before And n = 1 And Date.Now < until
                    Threading.Thread.Sleep(50)
                Loop
                Threading.Thread.Sleep(200)
                call_private(f, "Timer2_Tick", Nothing, EventArgs.Empty)
            Next
            Assert.Equal({"1 W1ABC", "2 DL1AA", "3 JA3AAA"}, grid_calls(f))
            Assert.Equal(new_qso, File.ReadAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi")).Last())
            Assert.Equal(new_qso, File.ReadAllLines(Path.Combine(share, "JTDX", "org", "wsjtx_log.adi")).Last())
            call_private(f, "Exit_sub")
            ' A Read returning 0 bytes means the server side closed the connection.
            Assert.Equal(0, stm.Read(New Byte(9) {}, 0, 10))
        Finally
            client.Close()
            call_private(f, "Exit_sub")
            stop_form1(f)
        End Try
    End Sub
End Class
