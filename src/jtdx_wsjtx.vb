''' <summary>
''' Reads the last line of a JTDX or WSJT-X ADIF log, pulls the QSO fields out of its tags, and
''' builds a comma-separated summary line from them. The three reader subs share one parsing routine
''' and differ only in which directory they read and which global variables receive the raw line and
''' the summary. All of them work through module-level and global variables such as tmp, bbuf and
''' the *_adi fields, not through parameters. read_last_qso_jtdx_wsjtx_adif_sub_ copies bbuf and
''' last_qso_data_adif into a JTDX or WSJT-X slot, so it needs a reader sub to have run first.
''' CheckFileUsing tests whether a file is in use by trying to rename it.
''' </summary>
Module jtdx_wsjtx
    Dim tmp_jtdx As String
    Sub read_last_qso_jtdx_wsjtx_adif_sub()
        If error_log_flag = 1 Then PrintLine(fileNo40, "Private Sub read_1st_qso_jtdx_wsjtx_adif_sub()")

        adif_log_file_path = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        use_log_file_name = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        fileName4 = use_log_file_name

        ' The whole file is read line by line and only the final line is kept in tmp. The code
        ' therefore expects the newest record, with all its fields, to sit on the last line. If
        ' the file has no lines, the loop never runs and tmp keeps whatever it held before.
        Dim objReader = New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
        While objReader.Peek() <> -1
            tmp = objReader.ReadLine()
        End While
        objReader.Close()
        last_qso_data_adif = tmp

        Dim adif_delim(0) As String 'adif ファイルを 「<」で分割するためのデリミタ指定
        adif_delim(0) = "<"

        ' Splitting on '<' removes that character from every tag and puts any text before the
        ' first tag in element 0, which the loop skips. For "<call:4>K1AB <mode:3>FT8 <eor>" the
        ' pieces are "", "call:4>K1AB ", "mode:3>FT8 " and "eor>". The upper bound is 3, so fp is
        ' 2 and only the two data fields are read, leaving out the final piece.
        Dim adif_fields() As String = tmp.Split(adif_delim, System.StringSplitOptions.None)
        fp = adif_fields.GetUpperBound(0) - 1
        call_adi = "" : gl_adi = "" : mode_adi = "" : sent_adi = "" : rcvd_adi = "" : ymd_adi = ""
        hhmm_adi = "" : freq_adi = "" : tx_pwr_adi = "" : comment_adi = "" : name_adi = ""

        For i As Integer = 1 To fp
            buf = adif_fields(i)

            Dim s2_delim(0) As String '2つめの文字列を 「>」で分割するためのデリミタ指定
            s2_delim(0) = ">"

            ' s4(1) is the text between '>' and the next tag, trailing space included, and the
            ' Trim calls below remove that space for the summary. Each matched field needs a '>'
            ' for s4(1) to exist.
            Dim s4() As String = buf.Split(s2_delim, System.StringSplitOptions.None)

            ' Putting back the '<' anchors each test to the start of the tag name, so '<mode:'
            ' does not match a 'submode:' field. Each field takes at most one branch, but the loop
            ' visits every field, so a later tag overwrites an earlier one. The date comes from
            ' whichever of qso_date and qso_date_off appears last, and the time likewise from
            ' time_on or time_off.
            If InStr("<" & buf, "<call:") > 0 Then
                call_adi = s4(1)
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Then
                gl_adi = s4(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Then
                mode_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Then
                sent_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Then
                rcvd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Then ' qso_date:8 を探して最後に見つかった日付を取る
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Then ' qso_date_off:8があればそれをつかう
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Then  ' <time_on:4 を探して時間を取る
                hhmm_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Then  ' <time_on:6 がみつかればそれをつかう
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Then  ' <time_off:6 を探して時間を取る
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<freq:") > 0 Then  ' <freq: を探して周波数を取る
                freq_adi = s4(1)
            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Then  ' <tx_pwr: を探して出力を取る
                tx_pwr_adi = s4(1)
            ElseIf InStr("<" & buf, "<comment:") > 0 Then  ' <comment: を探してコメントを取る
                comment_adi = s4(1)
            ElseIf InStr("<" & buf, "<name:") > 0 Then  ' <name: を探して名前を取る
                name_adi = s4(1)
            End If
        Next

        ' Turns YYYYMMDD into YYYY-MM-DD, e.g. '20240115' becomes '2024-01-15'. With no date tag
        ' the result is '--'.
        tmp1 = Left(ymd_adi, 4)
        tmp2 = Mid(ymd_adi, 5, 2)
        tmp3 = Mid(ymd_adi, 7, 2)
        ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

        ' HHMM becomes HH:MM, e.g. '1234' gives '12:34'. With no time tag the result is ':'.
        tmp4 = hhmm_adi
        buf1 = Left(tmp4, 2)
        buf2 = Mid(tmp4, 3, 2)
        hhmm_adi = buf1 & ":" & buf2

        ' Eight fields in fixed order: date, time, call, grid, frequency, mode, sent and received
        ' report, each followed by a comma, so the line ends with one. Fields absent from this
        ' record are empty, since they are cleared before the loop.
        bbuf = Trim(ymd_adi) + ","
        bbuf = bbuf + Trim(hhmm_adi) + ","
        bbuf = bbuf + Trim(call_adi) + ","
        bbuf = bbuf + Trim(gl_adi) + ","
        bbuf = bbuf + Trim(freq_adi) + ","
        bbuf = bbuf + Trim(mode_adi) + ","
        bbuf = bbuf + Trim(sent_adi) + ","
        bbuf = bbuf + Trim(rcvd_adi) + ","
        ' bbuf still holds the same summary after this, and read_last_qso_jtdx_wsjtx_adif_sub_
        ' reads it from there.
        last_qso_data_csv = bbuf
    End Sub

    ''' <summary>
    ''' Parses the JTDX log the same way, but it also saves the raw line in last_qso_data_adif_jtdx
    ''' and the summary in last_qso_data_csv_jtdx_, leaving last_qso_data_csv as it was.
    ''' </summary>
    Sub read_last_qso_jtdx_adif_sub()
        If error_log_flag = 1 Then PrintLine(fileNo40, "Private Sub read_1st_qso_jtdx_adif_sub()")

        adif_log_file_path = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        use_log_file_name = LocalApplicationData_path & "\JTDX\wsjtx_log.adi"
        fileName4 = use_log_file_name

        Dim objReader = New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
        While objReader.Peek() <> -1
            tmp = objReader.ReadLine()
        End While
        objReader.Close()
        last_qso_data_adif = tmp
        last_qso_data_adif_jtdx = tmp
        ' A last line with no '<' splits into one element, so fp is -1, the loop does not run, and
        ' every field in the summary comes out empty.
        If error_log_flag = 1 Then
            If InStr(tmp, "<") = 0 Then PrintLine(fileNo40, "    この行には < が含まれていません。")
        End If

        Dim adif_delim(0) As String 'adif ファイルを 「<」で分割するためのデリミタ指定
        adif_delim(0) = "<"

        Dim adif_fields() As String = tmp.Split(adif_delim, System.StringSplitOptions.None)
        fp = adif_fields.GetUpperBound(0) - 1
        call_adi = "" : gl_adi = "" : mode_adi = "" : sent_adi = "" : rcvd_adi = "" : ymd_adi = ""
        hhmm_adi = "" : freq_adi = "" : tx_pwr_adi = "" : comment_adi = "" : name_adi = ""

        For i As Integer = 1 To fp
            buf = adif_fields(i)

            Dim s2_delim(0) As String '2つめの文字列を 「>」で分割するためのデリミタ指定
            s2_delim(0) = ">"

            Dim s4() As String = buf.Split(s2_delim, System.StringSplitOptions.None)

            If InStr("<" & buf, "<call:") > 0 Then
                call_adi = s4(1)
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Then
                gl_adi = s4(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Then
                mode_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Then
                sent_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Then
                rcvd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Then ' qso_date:8 を探して最後に見つかった日付を取る
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Then ' qso_date_off:8があればそれをつかう
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Then  ' <time_on:4 を探して時間を取る
                hhmm_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Then  ' <time_on:6 がみつかればそれをつかう
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Then  ' <time_off:6 を探して時間を取る
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<freq:") > 0 Then  ' <freq: を探して周波数を取る
                freq_adi = s4(1)
            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Then  ' <tx_pwr: を探して出力を取る
                tx_pwr_adi = s4(1)
            ElseIf InStr("<" & buf, "<comment:") > 0 Then  ' <comment: を探してコメントを取る
                comment_adi = s4(1)
            ElseIf InStr("<" & buf, "<name:") > 0 Then  ' <name: を探して名前を取る
                name_adi = s4(1)
            End If
        Next

        tmp1 = Left(ymd_adi, 4)
        tmp2 = Mid(ymd_adi, 5, 2)
        tmp3 = Mid(ymd_adi, 7, 2)
        ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

        tmp4 = hhmm_adi
        buf1 = Left(tmp4, 2)
        buf2 = Mid(tmp4, 3, 2)
        hhmm_adi = buf1 & ":" & buf2

        bbuf = Trim(ymd_adi) + ","
        bbuf = bbuf + Trim(hhmm_adi) + ","
        bbuf = bbuf + Trim(call_adi) + ","
        bbuf = bbuf + Trim(gl_adi) + ","
        bbuf = bbuf + Trim(freq_adi) + ","
        bbuf = bbuf + Trim(mode_adi) + ","
        bbuf = bbuf + Trim(sent_adi) + ","
        bbuf = bbuf + Trim(rcvd_adi) + ","
        ' Unlike the first reader, this puts the summary only in the JTDX-specific variable, while
        ' bbuf keeps a copy.
        last_qso_data_csv_jtdx_ = bbuf
    End Sub

    ''' <summary>
    ''' Parses the WSJT-X log in the same way, keeping the raw line in last_qso_data_adif_wsjtx and
    ''' the summary in last_qso_data_csv_wsjtx_.
    ''' </summary>
    Sub read_last_qso_wsjtx_adif_sub()
        If error_log_flag = 1 Then PrintLine(fileNo40, "Private Sub read_1st_qso_wsjtx_adif_sub()")

        adif_log_file_path = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
        use_log_file_name = LocalApplicationData_path & "\WSJT-X\wsjtx_log.adi"
        fileName4 = use_log_file_name

        Dim objReader = New System.IO.StreamReader(fileName4, System.Text.Encoding.Default)
        While objReader.Peek() <> -1
            tmp = objReader.ReadLine()
        End While
        objReader.Close()
        last_qso_data_adif = tmp
        last_qso_data_adif_wsjtx = tmp

        If error_log_flag = 1 Then
            If InStr(tmp, "<") = 0 Then PrintLine(fileNo40, "    この行には < が含まれていません。")
        End If

        Dim adif_delim(0) As String 'adif ファイルを 「<」で分割するためのデリミタ指定
        adif_delim(0) = "<"

        Dim adif_fields() As String = tmp.Split(adif_delim, System.StringSplitOptions.None)
        fp = adif_fields.GetUpperBound(0) - 1
        call_adi = "" : gl_adi = "" : mode_adi = "" : sent_adi = "" : rcvd_adi = "" : ymd_adi = ""
        hhmm_adi = "" : freq_adi = "" : tx_pwr_adi = "" : comment_adi = "" : name_adi = ""

        For i As Integer = 1 To fp
            buf = adif_fields(i)

            Dim s2_delim(0) As String '2つめの文字列を 「>」で分割するためのデリミタ指定
            s2_delim(0) = ">"

            Dim s4() As String = buf.Split(s2_delim, System.StringSplitOptions.None)

            If InStr("<" & buf, "<call:") > 0 Then
                call_adi = s4(1)
            ElseIf InStr("<" & buf, "<gridsquare:") > 0 Then
                gl_adi = s4(1)
            ElseIf InStr("<" & buf, "<mode:") > 0 Then
                mode_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_sent:") > 0 Then
                sent_adi = s4(1)
            ElseIf InStr("<" & buf, "<rst_rcvd:") > 0 Then
                rcvd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date:8") > 0 Then ' qso_date:8 を探して最後に見つかった日付を取る
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "qso_date_off:8") > 0 Then ' qso_date_off:8があればそれをつかう
                ymd_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:4") > 0 Then  ' <time_on:4 を探して時間を取る
                hhmm_adi = s4(1)
            ElseIf InStr("<" & buf, "<time_on:6") > 0 Then  ' <time_on:6 がみつかればそれをつかう
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<time_off:6") > 0 Then  ' <time_off:6 を探して時間を取る
                hhmm_adi = Left(s4(1), 4)
            ElseIf InStr("<" & buf, "<freq:") > 0 Then  ' <freq: を探して周波数を取る
                freq_adi = s4(1)
            ElseIf InStr("<" & buf, "<tx_pwr:") > 0 Then  ' <tx_pwr: を探して出力を取る
                tx_pwr_adi = s4(1)
            ElseIf InStr("<" & buf, "<comment:") > 0 Then  ' <comment: を探してコメントを取る
                comment_adi = s4(1)
            ElseIf InStr("<" & buf, "<name:") > 0 Then  ' <name: を探して名前を取る
                name_adi = s4(1)
            End If
        Next

        tmp1 = Left(ymd_adi, 4)
        tmp2 = Mid(ymd_adi, 5, 2)
        tmp3 = Mid(ymd_adi, 7, 2)
        ymd_adi = tmp1 & "-" & tmp2 & "-" & tmp3

        tmp4 = hhmm_adi
        buf1 = Left(tmp4, 2)
        buf2 = Mid(tmp4, 3, 2)
        hhmm_adi = buf1 & ":" & buf2

        bbuf = Trim(ymd_adi) + ","
        bbuf = bbuf + Trim(hhmm_adi) + ","
        bbuf = bbuf + Trim(call_adi) + ","
        bbuf = bbuf + Trim(gl_adi) + ","
        bbuf = bbuf + Trim(freq_adi) + ","
        bbuf = bbuf + Trim(mode_adi) + ","
        bbuf = bbuf + Trim(sent_adi) + ","
        bbuf = bbuf + Trim(rcvd_adi) + ","
        ' last_qso_data_adif, last_qso_data_adif_wsjtx and bbuf now all hold values from the
        ' WSJT-X file.
        last_qso_data_csv_wsjtx_ = bbuf
    End Sub

    ''' <summary>
    ''' Files the summary and raw line from the last reader run under WSJT-X or JTDX, chosen by
    ''' comparing use_log_file_name with wsjtx_log_adif and jtdx_log_adif. It relies on bbuf and
    ''' last_qso_data_adif still holding that run's values, so nothing that rewrites them may run in
    ''' between.
    ''' </summary>
    Sub read_last_qso_jtdx_wsjtx_adif_sub_()
        ' If use_log_file_name matches neither path, log_type and all the last_qso_data variables
        ' are left unchanged.
        If use_log_file_name = wsjtx_log_adif Then
            log_type = "WSJT-X"
            last_qso_data_csv_wsjtx = bbuf
            last_qso_data_csv = bbuf
            last_qso_data_adif_wsjtx = last_qso_data_adif
        ElseIf use_log_file_name = jtdx_log_adif Then
            log_type = "JTDX"
            last_qso_data_csv_jtdx = bbuf
            last_qso_data_csv = bbuf
            last_qso_data_adif_jtdx = last_qso_data_adif
        End If
    End Sub

    Sub CheckFileUsing_sub()
        ' adif_log_file_path is the path the reader subs above set before opening the log.
        If CheckFileUsing(adif_log_file_path) Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the file exists but cannot be renamed, which is taken to mean that another
    ''' process holds it.
    ''' </summary>
    Function CheckFileUsing(ByVal vstrFilePath As String) As Boolean
        Dim objFileInfo As New System.IO.FileInfo(vstrFilePath)
        ' The name is captured before the move, because MoveTo points objFileInfo at the new path,
        ' after which Name ends in '.BK'. The second MoveTo therefore moves from the '.BK' path
        ' back to this saved name.
        Dim strFileName As String = objFileInfo.Name

        'ファイルが存在しない場合は「未使用」とする（処理を抜ける）
        If objFileInfo.Exists = False Then Return False

        ' If a file with the '.BK' name already exists, the first MoveTo throws and the result is
        ' True. If only the second move fails, the file stays under the '.BK' name and True is
        ' still returned.
        Try
            'ファイル名を一時的に変更してみる
            objFileInfo.MoveTo(System.IO.Path.Combine(objFileInfo.DirectoryName, objFileInfo.Name & ".BK"))

            'ファイル名が正常に変更できた場合は元に戻し、「未使用」とする
            objFileInfo.MoveTo(System.IO.Path.Combine(objFileInfo.DirectoryName, strFileName))
            Return False
        Catch ex As Exception
            'ファイルが開けなかった場合は「使用中」とする
            Return True
        End Try
    End Function
End Module
