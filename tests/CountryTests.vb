Public Class CountryTests
    Public Sub New()
        setup({}, {})
        read_cty_dir_csv_sub()
        read_cty_dat_sub()
        read_qrg_list_csv_sub()
    End Sub

    ' JA or DX by cty.dat: every Japanese prefix block, a =CALL entry before the longest prefix.
    <Fact>
    Public Sub Entity_and_code_of_a_callsign()
        For Each c As String In {"JA1ABC", "7K1XYZ", "8J1RL", "JS6AAA"}
            calls_chk = c
            check_JA_DX_sub()
            Assert.Equal("ja", ja_dx_chk)
        Next
        calls_chk = "W1AW"
        get_THW_code_and_qth_sub()
        Assert.Equal({"United States", "291"}, {entity_name, get_code})
        calls_chk = "W1AK"
        get_THW_code_and_qth_sub()
        check_JA_DX_sub()
        Assert.Equal({"Alaska", "6", "dx"}, {entity_name, get_code, ja_dx_chk})
        calls_chk = "JD1BIC"
        get_THW_code_and_qth_sub()
        Assert.Equal("Ogasawara", entity_name)
        calls_chk = "ZZ9ZZ"
        get_THW_code_and_qth_sub()
        check_JA_DX_sub()
        Assert.Equal({"", "", "dx"}, {entity_name, get_code, ja_dx_chk})
    End Sub

    ' UTC + 9 h, across midnight, a month end and a year end.
    <Fact>
    Public Sub Utc_to_jst_crosses_the_date()
        ymd_utc = "2026/02/28" : hhmm_utc = "15:05"
        UTC_to_JST_sub()
        Assert.Equal({"2026/03/01", "00:05"}, {ymd_jst, hhmm_jst})
        ymd_utc = "2026/12/31" : hhmm_utc = "23:59"
        UTC_to_JST_sub()
        Assert.Equal({"2027/01/01", "08:59"}, {ymd_jst, hhmm_jst})
    End Sub

    ' A frequency inside a band of qrg_list.csv gives its qrg; outside, the frequency itself.
    <Fact>
    Public Sub Frequency_to_band_qrg()
        check_qrg_freq = "3.573000"
        check_qrg_freq_sub()
        Assert.Equal("3.5", freq_thw)
        check_qrg_freq = "5.357000"
        check_qrg_freq_sub()
        Assert.Equal("5.357000", freq_thw)
    End Sub
End Class
