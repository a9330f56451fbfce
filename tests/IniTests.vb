''' <summary>
''' ini_write stores the module fields in FT8toThw.ini, and ini_read loads them back. GetIni reads a
''' single key. A start that finds an older ver shows two notices, then Form3, whose OK writes the
''' current ver.
''' </summary>
Public Class IniTests
    ' FT8toThw.ini through the kernel32 INI calls: a value written comes back, a missing key gives "".
    <Fact>
    Public Sub Ini_write_then_ini_read_gives_the_values_back()
        setup({}, {})
        File.Delete(strPath & "FT8toThw.ini")
        QRZcom_ID = "JA1ZZZ"
        ClubLog_mode_digi = "Yes"
        ja_dx_flag_zero = "Yes"
        set_mode = "FT8"
        ini_write()
        ' Save_LastNr_zenkai is set to "x" without being written, so reading it back returns ""
        ' from the missing key.
        QRZcom_ID = "" : ClubLog_mode_digi = "" : ja_dx_flag_zero = "" : set_mode = "" : Save_LastNr_zenkai = "x"
        ini_read()
        Assert.Equal({"JA1ZZZ", "Yes", "Yes", "FT8", ""}, {QRZcom_ID, ClubLog_mode_digi, ja_dx_flag_zero, set_mode, Save_LastNr_zenkai})
        Assert.Equal("", GetIni("Config", "no_such_key", "", strPath & "FT8toThw.ini"))
    End Sub

    ' An ini of an older version is replaced: the two notices, then 設定.
    <Fact>
    Public Sub Older_ini_opens_the_settings()
        setup_two_logs()
        ' Only ver changes, to 0.50, so start treats the ini as older.
        File.WriteAllText(strPath & "FT8toThw.ini", File.ReadAllText(strPath & "FT8toThw.ini").Replace("ver=" & ver, "ver=0.50"))
        Dim seen As New List(Of String)
        Dim f As Form1 = Nothing
        with_dialogs(Sub() f = start_form1(), Sub(frm)
                                                  If TypeOf frm Is Form3 Then
                                                      seen.Add("Form3")
                                                      CType(frm, Form3).Button1.PerformClick()
                                                  Else
                                                      seen.Add(message_text(frm))
                                                      frm.Close()
                                                  End If
                                              End Sub)
        Try
            Assert.Equal({"JTDX と WSJT-X との同時使用はしないで下さい！", "[ 設定 ] をして下さい。", "Form3"}, seen)
            Assert.Equal(ver, GetIni("Config", "ver", "", strPath & "FT8toThw.ini"))
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
