' Lists the captions of visible top-level windows through a Win32 callback, and merges and
' de-duplicates the ADIF logs of WSJT-X and JTDX. EnumerateWindow has the shape of an EnumWindows
' callback and passes each visible window to PrintCaptionAndProcess, which appends its caption to
' EnumWindows_ary. jufuku_sakujo_sub backs up each log to a time-stamped folder and an "org"
' folder, then rewrites each log without repeated lines. It uses ListBox1 and ListBox4 on Form1 as
' working lists and temporary files under strPath. When both logs exist, it finally writes their
' combined lines into each of them.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Module Module8

    ''' <summary>
    ''' EnumWindows calls the delegate once for each top-level window, passing lParam through, until
    ''' the delegate returns False.
    ''' </summary>
    Public Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As WNDENUMPROC, _
    ByVal lParam As System.IntPtr) As Boolean
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    ''' <summary>
    ''' Auto picks the character set at run time; the call copies at most nMaxCount - 1 characters
    ''' plus a terminator into lpString.
    ''' </summary>
    Public Declare Auto Function GetWindowText Lib "user32" _
    (ByVal hWnd As IntPtr, _
     ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    Public Declare Function GetWindowThreadProcessId Lib "user32" ( _
            ByVal hWnd As IntPtr, _
            ByRef lpdwProcessId As Integer) As Integer
    Dim sw As Stopwatch = New Stopwatch()
    Public Delegate Function WNDENUMPROC(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
    Public Delegate Function EnumWindowsDelegate(ByVal hWnd As IntPtr, ByVal lparam As IntPtr) As Boolean
    Public job_flag As String
    Dim key_ary As New List(Of String)
    Dim adi_ary As New List(Of String)
    ''' <summary>
    ''' Holds 201 captions, indices 0 to 200; EnumWindows_fp is the next free index and is only ever
    ''' advanced in this module.
    ''' </summary>
    Public EnumWindows_ary(200) As String
    Public EnumWindows_fp As Integer
    Public wsjtx_rec As Integer
    Public jtdx_rec As Integer
    Public jtdx_last_adif_rec_mae As Integer
    Public wsjtx_last_adif_rec_mae As Integer
    Public wsjtx_str As String
    Public jtdx_str As String
    Public wsjtx_str_mae As String
    Public jtdx_str_mae As String
    Public wsjtx_flag As Integer
    Public jtdx_flag As Integer

    'あらゆるウィンドウを列挙する
    Public Function EnumerateWindow(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
        ' ウィンドウが見えるときだけ処理
        If IsWindowVisible(hWnd) Then
            PrintCaptionAndProcess(hWnd)
        End If
        ' Returning True lets EnumWindows continue through every window; returning False would
        ' stop it after this one.
        Return True
    End Function

    'ウィンドウのキャプションを配列に格納し、プロセスを取得する
    Public Sub PrintCaptionAndProcess(ByVal hWnd As IntPtr)
        'ウィンドウのキャプションを取得
        Dim buffer As New System.Text.StringBuilder(4096)
        ' A window without a caption leaves the buffer empty, so an empty string is still stored
        ' and still uses a slot.
        GetWindowText(hWnd, buffer, buffer.Capacity)
        EnumWindows_ary(EnumWindows_fp) = buffer.ToString()
        EnumWindows_fp = EnumWindows_fp + 1
        'ウィンドウを作成したスレッドのプロセスIDを取得
        Dim processId As Integer
        ' processId is filled through ByRef; the function's own return value, the thread id, is
        ' discarded.
        GetWindowThreadProcessId(hWnd, processId)
        '該当のプロセスを取得
        Dim p As Process = Process.GetProcessById(processId)
    End Sub

    ''' <summary>
    ''' Backs up both logs, then rewrites each one so that repeated lines appear once. Each line is
    ''' stored as "key#line", where key is the record's date and time, and the text after the first
    ''' "#" is written back out.
    ''' </summary>
    Public Sub jufuku_sakujo_sub()
        ini_read_jtdx()
        ini_read_wsjtx()
        ' Neither list is cleared again between the JTDX and WSJT-X passes, so both accumulate
        ' lines from both logs.
        Form1.ListBox1.Items.Clear()
        Form1.ListBox4.Items.Clear()

        tmp = Date.Now
        tmp1 = Now.Year
        ' Prefixing "0" and keeping two characters pads the value: month 3 gives "03", and month
        ' 12 gives "12" from "012".
        tmp2 = Microsoft.VisualBasic.Right("0" & Now.Month, 2)
        tmp3 = Microsoft.VisualBasic.Right("0" & Now.Day, 2)
        tmp4 = Microsoft.VisualBasic.Right("0" & DateAndTime.Now.Hour, 2)
        tmp5 = Microsoft.VisualBasic.Right("0" & DateAndTime.Now.Minute, 2)
        ' today_ has the form yyyyMMdd_HHmm, so two runs within the same minute share one backup
        ' folder and the later copy overwrites the earlier one.
        today_ = tmp1 & tmp2 & tmp3 & "_" & tmp4 & tmp5
        System.IO.Directory.CreateDirectory(LocalApplicationData_path & "\WSJT-X\" & today_ & "\")
        System.IO.Directory.CreateDirectory(LocalApplicationData_path & "\JTDX\" & today_ & "\")

        System.IO.Directory.CreateDirectory(LocalApplicationData_path & "\WSJT-X\org\")
        System.IO.Directory.CreateDirectory(LocalApplicationData_path & "\JTDX\org\")

        If System.IO.File.Exists(LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi") = True Then
            ' Because overwrite is True, the org copy always holds the log as it was just before
            ' the most recent run.
            System.IO.File.Copy(LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi", LocalApplicationData_path & "\WSJT-X\" & today_ & "\wsjtx_log.adi", True)
            System.IO.File.Copy(LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi", LocalApplicationData_path & "\WSJT-X\org\wsjtx_log.adi", True)
        End If

        If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\wsjtx_log.adi") = True Then
            System.IO.File.Copy(LocalApplicationData_path & "\JTDX\wsjtx_log.adi", LocalApplicationData_path & "\JTDX\" & today_ & "\wsjtx_log.adi", True)
            System.IO.File.Copy(LocalApplicationData_path & "\JTDX\wsjtx_log.adi", LocalApplicationData_path & "\JTDX\org\wsjtx_log.adi", True)
        End If

        ' A blank callsign leaves the stored length at whatever it was before.
        If Trim(my_callsign_wsjtx) <> "" Then my_callsign_wsjtx_len = Len(my_callsign_wsjtx)
        If Trim(my_callsign_jtdx) <> "" Then my_callsign_jtdx_len = Len(my_callsign_jtdx)

        'jtdx
        Dim index As Integer
        If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\wsjtx_log.adi") = True Then
            fileName1 = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
            ' Encoding.Default reads with the system's default code page; the same encoding is
            ' used for every write below, so the bytes round-trip.
            Dim sr As New System.IO.StreamReader(fileName1, System.Text.Encoding.Default)
            While sr.Peek() <> -1

                tmp1 = sr.ReadLine()
                ' Records (lines with a call field, of any station) are keyed by their date and
                ' time; every other line, such as the header, is kept with "#" before it, which
                ' sorts ahead of the dates.
                bbuf = "#" & tmp1
                If InStr(tmp1, "<call:") > 0 Then
                    Dim strArray() As String = New String() {"<"}
                    Dim str() As String = tmp1.Split(strArray, StringSplitOptions.None)
                    ' Example: "<call:5>JA1AB <band:3>20m <eor>" splits into "", "call:5>JA1AB ",
                    ' "band:3>20m ", "eor>"; the upper bound is 3, so fp is 2 and only the two
                    ' field pieces are examined.
                    fp = str.GetUpperBound(0) - 1

                    For index = 1 To fp
                        buf = str(index)
                        Dim strArray1() As String = New String() {">"}
                        Dim str1() As String = buf.Split(strArray1, StringSplitOptions.None)
                        If InStr("<" & buf, "<call:") > 0 Then
                            ' str1(1) is the text after the first ">", including any trailing
                            ' space before the next tag.
                            call_adi = str1(1)
                        ElseIf InStr("<" & buf, "<mode:") > 0 Then
                            mode_adi = str1(1)
                        ElseIf InStr("<" & buf, "qso_date:8") > 0 Then
                            ymd_adi = str1(1)
                        ElseIf InStr("<" & buf, "<time_on:4") > 0 Then
                            ' Both 4- and 6-digit times are cut to HHMM, so records within the
                            ' same minute get the same key.
                            hhmm_adi = Microsoft.VisualBasic.Left(str1(1), 4)
                        ElseIf InStr("<" & buf, "<time_on:6") > 0 Then
                            hhmm_adi = Microsoft.VisualBasic.Left(str1(1), 4)
                        ElseIf InStr("<" & buf, "<band:") > 0 Then
                            band_adi = str1(1)
                        End If
                    Next
                    ' These fields are assigned only when their tag is found, so a record without
                    ' a date or time takes the previous record's value into its key.
                    bbuf = ymd_adi & "_" & hhmm_adi & "#" & tmp1
                End If
                Form1.ListBox1.Items.Add(bbuf)
                Form1.ListBox4.Items.Add(bbuf)
            End While
            sr.Close()
            ' The array has three more slots than there are lines, and those slots stay Nothing.
            ' Distinct merges them into a single Nothing, which WriteLine writes as a blank line
            ' that the Trim test below skips.
            Dim sortArray22(Form1.ListBox1.Items.Count + 2) As String
            For i = 0 To Form1.ListBox1.Items.Count - 1
                sortArray22(i) = Form1.ListBox1.Items(i).ToString
            Next

            fileName5 = strPath & "jtdx_tmp_0.adi"
            ' Distinct drops exact repeats and keeps the first occurrence of each. Identical
            ' record lines produce identical keys, so their "key#line" strings collapse.
            Dim uniqueLines22() As String = sortArray22.Distinct().ToArray()
            Using sw_ = New System.IO.StreamWriter(fileName5, False, System.Text.Encoding.Default)
                For i = 0 To uniqueLines22.GetUpperBound(0)
                    sw_.WriteLine(uniqueLines22(i))
                Next
            End Using
            fileName6 = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
            ' Output mode empties the live log before it is refilled. This is why the log was
            ' fully read and closed above before this point.
            FileOpen(fileNo6, fileName6, OpenMode.Output)
            fileName4 = strPath & "jtdx_tmp_0.adi"
            Dim sr2 As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

            While sr2.Peek <> -1
                tmp = sr2.ReadLine
                If Trim(tmp) <> "" Then
                    Dim strArray() As String = New String() {"#"}
                    ' A limit of 2 splits only at the first "#", so any "#" inside the record text
                    ' is kept in str(1).
                    Dim str() As String = tmp.Split(strArray, 2, StringSplitOptions.None)
                    PrintLine(fileNo6, str(1))
                End If
            End While
            sr2.Close()
            FileClose(fileNo6)
        End If



        'wsjt-x
        If System.IO.File.Exists(LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi") = True Then
            fileName1 = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
            Dim sr As New System.IO.StreamReader(fileName1, System.Text.Encoding.Default)
            While sr.Peek() <> -1

                tmp2 = sr.ReadLine()
                bbuf = "#" & tmp2
                If InStr(tmp2, "<call:") > 0 Then
                    Dim strArray() As String = New String() {"<"}
                    Dim str() As String = tmp2.Split(strArray, StringSplitOptions.None)
                    fp = str.GetUpperBound(0) - 1

                    For index = 1 To fp
                        buf = str(index)
                        Dim strArray1() As String = New String() {">"}
                        Dim str1() As String = buf.Split(strArray1, StringSplitOptions.None)
                        If InStr("<" & buf, "<call:") > 0 Then
                            call_adi = str1(1)
                        ElseIf InStr("<" & buf, "<mode:") > 0 Then
                            mode_adi = str1(1)
                        ElseIf InStr("<" & buf, "qso_date:8") > 0 Then
                            ymd_adi = str1(1)
                        ElseIf InStr("<" & buf, "<time_on:4") > 0 Then
                            hhmm_adi = Microsoft.VisualBasic.Left(str1(1), 4)
                        ElseIf InStr("<" & buf, "<time_on:6") > 0 Then
                            hhmm_adi = Microsoft.VisualBasic.Left(str1(1), 4)
                        ElseIf InStr("<" & buf, "<band:") > 0 Then
                            band_adi = str1(1)
                        End If
                    Next
                    bbuf = ymd_adi & "_" & hhmm_adi & "#" & tmp2
                End If
                Form1.ListBox1.Items.Add(bbuf)
                Form1.ListBox4.Items.Add(bbuf)


            End While
            sr.Close()
            ' ListBox1 still holds the JTDX entries when that log exists, so this array, and the
            ' rewritten WSJT-X log, include JTDX lines as well.
            Dim sortArray(Form1.ListBox1.Items.Count + 2) As String
            For i = 0 To Form1.ListBox1.Items.Count - 1
                sortArray(i) = Form1.ListBox1.Items(i).ToString
            Next
            fileName5 = strPath & "wsjtx_tmp_0.adi"
            Dim uniqueLines() As String = sortArray.Distinct().ToArray()

            Using sw_ = New System.IO.StreamWriter(fileName5, False, System.Text.Encoding.Default)

                For i = 0 To uniqueLines.GetUpperBound(0)
                    sw_.WriteLine(uniqueLines(i))
                Next
            End Using


            fileName6 = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
            FileOpen(fileNo6, fileName6, OpenMode.Output)

            fileName4 = strPath & "wsjtx_tmp_0.adi"
            Dim sr2 As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

            While sr2.Peek <> -1
                tmp = sr2.ReadLine
                If Trim(tmp) <> "" Then
                    Dim strArray() As String = New String() {"#"}
                    Dim str() As String = tmp.Split(strArray, 2, StringSplitOptions.None)
                    PrintLine(fileNo6, str(1))
                End If

            End While

            sr2.Close()

            FileClose(fileNo6)

        End If

        fp1 = 0
        fp2 = 0
        If System.IO.File.Exists(LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi") = True Then
            fp1 = 1
        End If
        If System.IO.File.Exists(LocalApplicationData_path & "\JTDX\wsjtx_log.adi") = True Then
            fp2 = 1
        End If
        ' Both flags are 1 only when both logs exist, so the combining step runs only then.
        If fp1 + fp2 = 2 Then
            Dim sortArray3(Form1.ListBox4.Items.Count + 2) As String
            For i = 0 To Form1.ListBox4.Items.Count - 1
                sortArray3(i) = Form1.ListBox4.Items(i).ToString
            Next
            ' ListBox4 has every line from both logs, so removing repeats here gives the combined
            ' set.
            Dim uniqueLines3() As String = sortArray3.Distinct().ToArray()
            fileName1 = strPath & "jtdx_wsjtx_tmp_0.adi"
            Using sw_ = New System.IO.StreamWriter(fileName1, False, System.Text.Encoding.Default)

                For i = 0 To uniqueLines3.GetUpperBound(0)
                    sw_.WriteLine(uniqueLines3(i))
                Next
            End Using


            fileName5 = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
            ' Both logs are open at the same time, so they need two different file numbers.
            FileOpen(fileNo5, fileName5, OpenMode.Output)
            fileName6 = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
            FileOpen(fileNo6, fileName6, OpenMode.Output)


            fileName4 = strPath & "jtdx_wsjtx_tmp_0.adi"
            Dim sr3 As New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)

            While sr3.Peek <> -1
                tmp = sr3.ReadLine
                If Trim(tmp) <> "" Then
                    Dim strArray() As String = New String() {"#"}
                    Dim str() As String = tmp.Split(strArray, 2, StringSplitOptions.None)
                    ' Each kept line goes to both files, so both logs end with the same content.
                    PrintLine(fileNo5, str(1))
                    PrintLine(fileNo6, str(1))
                End If

            End While

            sr3.Close()

            FileClose(fileNo5)
            FileClose(fileNo6)
        End If
    End Sub

End Module
