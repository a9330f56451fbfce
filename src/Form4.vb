Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
'-----------------------------------------------------------------------
'  Adjust_Time : NTP サーバー (SNTP, UDP 123) の時刻と PC の時刻のずれを求め、PC の時計を合わせる
'-----------------------------------------------------------------------
Public Class Form4

    ''' <summary>
    ''' Sequential layout of eight 16-bit fields matches the Win32 SYSTEMTIME structure that
    ''' SetSystemTime reads through ByRef.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' SetSystemTime takes the time as UTC and returns zero when it fails, for example when the
    ''' process lacks the right to change the clock.
    ''' </summary>
    Public Declare Function SetSystemTime Lib "KERNEL32.DLL" (ByRef lpSystemTime As SYSTEMTIME) As Integer

    ''' <summary>
    ''' Button1_Click sets ntp_offset and Button2_Click reads it; ntp_flag stays 0 until a query
    ''' succeeds, and that keeps Button2_Click from applying a stale or unset offset.
    ''' </summary>
    Dim ntp_offset As Double = 0   '  サーバーの時刻 - PC の時刻 (秒)
    Dim ntp_flag As Integer = 0    '  1 : 問い合わせ済み

    '-----------------------------
    '  NTP の時刻 (1900/01/01 からの秒と 1/2^32 秒) を UTC の日時にする
    '-----------------------------
    Public Shared Function ntp_to_date(ByVal data() As Byte, ByVal index As Integer) As Date
        ' Each loop reads four bytes big-endian, the seconds from index and the fraction from
        ' index+4; bytes 00 00 01 00 give 256 s, and a fraction of 80 00 00 00 divided by 2^32
        ' gives 0.5 s.
        Dim sec As Double = 0
        Dim frac As Double = 0
        For i As Integer = 0 To 3
            sec = sec * 256 + data(index + i)
            frac = frac * 256 + data(index + 4 + i)
        Next
        Return New Date(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(sec + frac / 4294967296.0)
    End Function

    '-----------------------------
    '  SNTP で問い合わせ、PC の時刻とのずれ (秒) を返す
    '-----------------------------
    Public Function get_ntp_offset(ByVal server As String) As Double
        ' The request is 48 bytes, all zero except the first.
        Dim req(47) As Byte
        req(0) = &H1B   '  LI = 0, VN = 3, Mode = 3 (client)
        Using udp As New UdpClient()
            ' With a 3000 ms timeout, Receive throws instead of waiting forever; Button1_Click
            ' catches that and reports that there was no reply.
            udp.Client.ReceiveTimeout = 3000
            udp.Connect(server, 123)
            Dim t1 As Date = Date.UtcNow
            udp.Send(req, req.Length)
            Dim remoteEP As New IPEndPoint(System.Net.IPAddress.Any, 0)
            Dim res() As Byte = udp.Receive(remoteEP)
            Dim t4 As Date = Date.UtcNow
            Dim t2 As Date = ntp_to_date(res, 32)   '  Receive Timestamp
            Dim t3 As Date = ntp_to_date(res, 40)   '  Transmit Timestamp
            ' t1 and t4 are PC times around the exchange, and t2 and t3 are the server's times;
            ' for t1=10.000, t2=10.600, t3=10.601 and t4=10.201, the result is (0.600+0.400)/2 =
            ' 0.5, so the server is 0.5 s ahead of the PC.
            Return ((t2 - t1).TotalSeconds + (t3 - t4).TotalSeconds) / 2
        End Using
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The flag is cleared before the query, so a failed query also blocks Button2 from using
        ' an earlier offset.
        ntp_flag = 0
        If Trim(TextBox1.Text) = "" Then
            MessageBox.Show("NTP サーバーを入力して下さい。")
            Exit Sub
        End If
        Try
            ntp_offset = get_ntp_offset(Trim(TextBox1.Text))
        Catch ex As Exception
            MessageBox.Show(Trim(TextBox1.Text) & " から応答がありません。" & vbCrLf & ex.Message)
            Exit Sub
        End Try
        ntp_flag = 1
        Dim now_utc As Date = Date.UtcNow
        Label3.Text = now_utc.ToLocalTime.ToString("yyyy/MM/dd HH:mm:ss.fff")
        ' Label5 shows the estimated server time, and Label7 shows -offset, which is the PC's time
        ' minus the server's; an offset of 0.5 is displayed as "-0.500 秒".
        Label5.Text = now_utc.AddSeconds(ntp_offset).ToLocalTime.ToString("yyyy/MM/dd HH:mm:ss.fff")
        Label7.Text = Format(-ntp_offset, "0.000") & " 秒"
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If ntp_flag = 0 Then
            MessageBox.Show("先に [ 問い合わせ ] をして下さい。")
            Exit Sub
        End If
        ' The target time is worked out when this button is clicked, from the PC's current UTC
        ' plus the stored offset, so a pause between the query and the click does no harm unless
        ' the clock changed in between.
        Dim t As Date = Date.UtcNow.AddSeconds(ntp_offset)
        Dim st As New SYSTEMTIME
        st.wYear = t.Year
        st.wMonth = t.Month
        ' The .NET DayOfWeek values, with Sunday as 0, follow the same numbering as SYSTEMTIME's
        ' wDayOfWeek.
        st.wDayOfWeek = t.DayOfWeek
        st.wDay = t.Day
        st.wHour = t.Hour
        st.wMinute = t.Minute
        st.wSecond = t.Second
        st.wMilliseconds = t.Millisecond
        If SetSystemTime(st) = 0 Then
            MessageBox.Show("PC の時刻を変更出来ませんでした。")
        Else
            MessageBox.Show("PC の時刻を合わせました。")
        End If
    End Sub
End Class
