''' <summary>
''' Tests Form8's ADIF export. export_ok decides each record per service from six Yes/No mode flags,
''' the service's JA/DX choice and the shared ja_dx_chk. adif_record turns one Hamlog record into an
''' ADIF line in UTC. The Export button runs both over the Hamlog.hdb lines after the number saved
''' in the ini, writes one .adi per service, and moves that number forward. Everything goes through
''' module-level fields, so each test sets them up first.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' Builds a 17-element record: element 0 is empty and the callsign sits at index 1, followed by
    ''' the given fields, padded with "" to 16. More than 16 fields would give Enumerable.Repeat a
    ''' negative count.
    ''' </summary>
    Private Shared Function rec(ByVal ParamArray f() As String) As String()
        Return {""}.Concat(f).Concat(Enumerable.Repeat("", 16 - f.Length)).ToArray()
    End Function

    ' The rules of a service: its mode boxes (SSB = SSB/LSB/USB, PSK*, DIGI = the rest) and its JA/DX choice.
    <Fact>
    Public Sub Mode_and_ja_dx_filters()
        ' With these flags USB and PSK31 pass while FT8 and CW do not.
        Dim no_digi() As String = {"Yes", "No", "No", "No", "Yes", "No"}
        ' export_ok reads the module-level ja_dx_chk rather than a parameter. A "JA" service
        ' therefore rejects this dx station, and after the switch to "ja" a "DX" service rejects
        ' it.
        ja_dx_chk = "dx"
        Assert.True(Form8.export_ok(no_digi, "DX", "USB"))
        Assert.True(Form8.export_ok(no_digi, "JA+DX", "PSK31"))
        Assert.False(Form8.export_ok(no_digi, "DX", "FT8"))
        Assert.False(Form8.export_ok(no_digi, "DX", "CW"))
        Assert.False(Form8.export_ok(no_digi, "JA", "SSB"))
        ja_dx_chk = "ja"
        Assert.False(Form8.export_ok(no_digi, "DX", "SSB"))
    End Sub

    ' A Hamlog time with J is JST: the ADIF record has UTC, the day before when it crosses midnight.
    <Fact>
    Public Sub Jst_record_is_written_in_utc()
        ' setup blanks every module string, so qrg_list.csv must be read again before adif_record
        ' can map a frequency to a band.
        setup({}, {})
        read_qrg_list_csv_sub()
        ' "08:15J" on 26/12/16 is JST: 08:15 − 9 h gives 23:15 on 20261215. "21" becomes 15m with
        ' no <freq>. The U record keeps its date and time, gets 20m plus <freq:6>14.074, and
        ' writes "FN42" as gridsquare.
        Assert.Equal("<call:6>JA3AAA <qso_date:8>20261215 <time_on:4>2315 <band:3>15m <mode:3>FT8 <rst_sent:3>-10 <rst_rcvd:3>-12 <eor>", _
                     Form8.adif_record(rec("JA3AAA", "26/12/16", "08:15J", "-10", "-12", "21", "FT8")))
        Assert.Equal("<call:5>W1ABC <qso_date:8>20261216 <time_on:4>0815 <band:3>20m <freq:6>14.074 <mode:3>SSB <rst_sent:2>59 <rst_rcvd:2>57 <gridsquare:4>FN42 <eor>", _
                     Form8.adif_record(rec("W1ABC", "26/12/16", "08:15U", "59", "57", "14.074", "SSB", "291", "FN42")))
    End Sub

    ' Export writes each service's file from the new Hamlog records; a second Export finds none.
    <Fact>
    Public Sub Export_writes_the_new_records_per_service()
        setup_two_logs("[ADIF_LoTW]" & vbLf & "LoTW_mode_ssb=Yes" & vbLf & "LoTW_mode_cw=Yes" & vbLf & "LoTW_adif_out_ja_dx=DX" & vbLf & _
              "[ADIF_eQSL]" & vbLf & "eQSL_mode_ssb=Yes" & vbLf & "eQSL_mode_cw=Yes" & vbLf & "eQSL_mode_digi=Yes" & vbLf & "[ADIF]" & vbLf & "hdb_now_last_number=1")
        File.WriteAllLines(root & "/Hamlog.hdb", {"OLD1", "JA3AAA" & vbTab & "26/12/16" & vbTab & "08:15J" & vbTab & "-10" & vbTab & "-12" & vbTab & "21" & vbTab & "FT8", _
                                                "W1ABC" & vbTab & "26/12/16" & vbTab & "08:20U" & vbTab & "59" & vbTab & "57" & vbTab & "14" & vbTab & "LSB", _
                                                "JA4BBB" & vbTab & "26/12/16" & vbTab & "18:00J" & vbTab & "599" & vbTab & "599" & vbTab & "7" & vbTab & "CW", _
                                                "K1XYZ" & vbTab & "26/12/16" & vbTab & "09:00U" & vbTab & "59" & vbTab & "57" & vbTab & "18" & vbTab & "USB"})
        Dim f As Form1 = start_form1()
        Dim f8 As New Form8()
        Try
            f8.Show()
            ' The range runs from the line after the saved number to the last line, 2 to 5.
            Assert.Equal("Hamlog.hdb : 2 ～ 5", f8.Label1.Text)
            Dim shown As List(Of String) = messages_of(Sub() call_private(f8, "Button1_Click", Nothing, EventArgs.Empty))
            ' LoTW gets W1ABC (LSB) and K1XYZ (USB) but neither JA station; eQSL gets all four.
            ' With no records, ClubLog gets no file at all.
            Assert.Equal("LoTW : 2 件  eQSL : 4 件  ClubLog : 0 件  ", shown.Single())
            Assert.Equal(2, File.ReadAllLines(strPath & "FT8toThw_LoTW.adi").Count(Function(x) x.Contains("<call:")))
            Assert.Contains("<call:5>W1ABC <qso_date:8>20261216 <time_on:4>0820", File.ReadAllText(strPath & "FT8toThw_LoTW.adi"))
            Assert.Contains("<call:5>K1XYZ <qso_date:8>20261216 <time_on:4>0900 <band:3>17m <mode:3>USB", File.ReadAllText(strPath & "FT8toThw_LoTW.adi"))
            ' 18:00J on 26/12/16 is 09:00 UTC on the same day.
            Assert.Contains("<call:6>JA4BBB <qso_date:8>20261216 <time_on:4>0900", File.ReadAllText(strPath & "FT8toThw_eQSL.adi"))
            Assert.False(File.Exists(strPath & "FT8toThw_ClubLog.adi"))
            ' With the number saved as 5, the second click finds no new line and writes no file.
            Assert.Contains("hdb_now_last_number=5", File.ReadAllText(strPath & "FT8toThw.ini"))
            File.Delete(strPath & "FT8toThw_eQSL.adi")
            Assert.Equal({"新しい QSO はありません。"}, messages_of(Sub() call_private(f8, "Button1_Click", Nothing, EventArgs.Empty)))
            Assert.False(File.Exists(strPath & "FT8toThw_eQSL.adi"))
        Finally
            f8.Dispose()
            stop_form1(f)
        End Try
    End Sub
End Class
