''' <summary>
''' Country (cty.dat, cty_dir.csv), time (UTC to JST) and frequency (qrg_list.csv) look-ups. Every
''' sub reads and writes the shared variables of Module1.
''' </summary>
Module cty_qrg
    ' cty.dat: prefix (or whole callsign after "=") -> entity name and primary prefix
    Dim cty_prefix As New Dictionary(Of String, String())
    Dim cty_call As New Dictionary(Of String, String())
    ' cty_dir.csv: primary prefix of each line, beside thw_code_ary and beem_ary
    Dim cty_dir_prefix As New List(Of String)
    ' qrg_list.csv
    Dim qrg_low As New List(Of Double)
    Dim qrg_high As New List(Of Double)
    Dim qrg_str As New List(Of String)
    Dim qrg_band As New List(Of String)

    ''' <summary>
    ''' cty.dat in the AD1C Big CTY format: "Name: CQ: ITU: Cont: Lat: Lon: UTC: Prefix:" and then
    ''' the prefixes, comma separated, up to ";". "=CALL" is a whole callsign; the overrides in
    ''' (), [], &lt;&gt;, {} and ~~ are dropped.
    ''' </summary>
    Sub read_cty_dat_sub()
        cty_prefix.Clear()
        cty_call.Clear()
        Dim entity() As String = Nothing
        Dim prefixes As String = ""
        For Each line As String In System.IO.File.ReadAllLines(strPath & "cty.dat", System.Text.Encoding.Default)
            If entity Is Nothing Then
                Dim head() As String = line.Split(":"c)
                If head.GetUpperBound(0) < 8 Then Continue For
                entity = New String() {Trim(head(0)), Replace(Trim(head(7)), "*", "")}
                prefixes = ""
            Else
                prefixes = prefixes & Trim(line)
                If InStr(prefixes, ";") > 0 Then
                    For Each p As String In Split(Replace(prefixes, ";", ""), ",")
                        p = System.Text.RegularExpressions.Regex.Replace(Trim(p), "\(.*?\)|\[.*?\]|<.*?>|\{.*?\}|~.*?~", "")
                        If Left(p, 1) = "=" Then
                            cty_call(Mid(p, 2)) = entity
                        ElseIf p <> "" Then
                            cty_prefix(p) = entity
                        End If
                    Next
                    entity = Nothing
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' cty_dir.csv: primary prefix, Hamlog code, beam heading from Japan.
    ''' </summary>
    Sub read_cty_dir_csv_sub()
        cty_dir_prefix.Clear()
        thw_code_ary.Clear()
        beem_ary.Clear()
        For Each line As String In System.IO.File.ReadAllLines(strPath & "cty_dir.csv", System.Text.Encoding.Default)
            Dim ary() As String = line.Split(","c)
            If ary.GetUpperBound(0) >= 2 Then
                cty_dir_prefix.Add(Trim(ary(0)))
                thw_code_ary.Add(Trim(ary(1)))
                beem_ary.Add(Trim(ary(2)))
            End If
        Next
    End Sub

    ' The cty.dat entity of calls_chk: a "=CALL" entry first, then the longest prefix.
    Private Function find_entity() As String()
        Dim c As String = UCase(Trim(calls_chk))
        If cty_call.ContainsKey(c) Then Return cty_call(c)
        For n As Integer = Len(c) To 1 Step -1
            If cty_prefix.ContainsKey(Left(c, n)) Then Return cty_prefix(Left(c, n))
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' calls_chk -> entity_name (cty.dat) and get_code (cty_dir.csv, "" when none).
    ''' </summary>
    Sub get_THW_code_and_qth_sub()
        Dim entity() As String = find_entity()
        entity_name = ""
        get_code = ""
        If entity Is Nothing Then Exit Sub
        entity_name = entity(0)
        Dim i As Integer = cty_dir_prefix.IndexOf(entity(1))
        If i >= 0 Then get_code = thw_code_ary(i)
    End Sub

    ''' <summary>
    ''' ja_dx_chk = "ja" when calls_chk belongs to Japan, else "dx".
    ''' </summary>
    Sub check_JA_DX_sub()
        Dim entity() As String = find_entity()
        If entity IsNot Nothing AndAlso entity(1) = "JA" Then
            ja_dx_chk = "ja"
        Else
            ja_dx_chk = "dx"
        End If
    End Sub

    ''' <summary>
    ''' ymd_utc ("yyyy/MM/dd") and hhmm_utc ("HH:mm") + 9 h -> ymd_jst, hhmm_jst.
    ''' </summary>
    Sub UTC_to_JST_sub()
        Dim jst As Date = Date.ParseExact(ymd_utc & " " & hhmm_utc, "yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture).AddHours(9)
        ymd_jst = jst.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
        hhmm_jst = jst.ToString("HH:mm", Globalization.CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' qrg_list.csv: band, low MHz, high MHz, qrg.
    ''' </summary>
    Sub read_qrg_list_csv_sub()
        qrg_low.Clear()
        qrg_high.Clear()
        qrg_str.Clear()
        qrg_band.Clear()
        For Each line As String In System.IO.File.ReadAllLines(strPath & "qrg_list.csv", System.Text.Encoding.Default)
            Dim ary() As String = line.Split(","c)
            If ary.GetUpperBound(0) >= 3 Then
                qrg_low.Add(Val(ary(1)))
                qrg_high.Add(Val(ary(2)))
                qrg_str.Add(Trim(ary(3)))
                qrg_band.Add(Trim(ary(0)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' check_qrg_freq (MHz) inside a band of qrg_list.csv -> freq_thw = its qrg, else
    ''' freq_thw = check_qrg_freq.
    ''' </summary>
    Sub check_qrg_freq_sub()
        Dim f As Double = Val(check_qrg_freq)
        freq_thw = check_qrg_freq
        For i As Integer = 0 To qrg_str.Count - 1
            If qrg_low(i) <= f And f <= qrg_high(i) Then
                freq_thw = qrg_str(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The band of qrg_list.csv whose qrg is freq (Hamlog's Freq in band form, as check_qrg_freq_sub
    ''' gives it), else the band that holds freq (MHz); "" when none.
    ''' </summary>
    Function get_band(ByVal freq As String) As String
        If is_qrg(freq) Then Return qrg_band(qrg_str.IndexOf(Trim(freq)))
        For i As Integer = 0 To qrg_band.Count - 1
            If qrg_low(i) <= Val(freq) And Val(freq) <= qrg_high(i) Then Return qrg_band(i)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' True when freq is a qrg of qrg_list.csv: a band, not a frequency.
    ''' </summary>
    Function is_qrg(ByVal freq As String) As Boolean
        Return qrg_str.Contains(Trim(freq))
    End Function
End Module
