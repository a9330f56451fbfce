Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A user's machine in a temporary folder: the program's folder (strPath) with FT8toThw.ini and
''' the data files, LocalApplicationData with JTDX's and WSJT-X's ini and logs, and the folder of
''' the stand-in windows.
''' </summary>
Module TestEnv
    Public root As String
    Public share As String

    Public Function adif(ByVal callsign As String, ByVal ymd As String, ByVal hhmmss As String, ByVal freq As String, _
                         Optional ByVal grid As String = "PM95", Optional ByVal station As String = "JA1ZZZ") As String
        Dim f = Function(n As String, v As String) If(v = "", "", "<" & n & ":" & v.Length & ">" & v & " ")
        Return f("call", callsign) & f("gridsquare", grid) & f("mode", "FT8") & f("rst_sent", "-10") & f("rst_rcvd", "-12") & _
            f("qso_date", ymd) & f("time_on", hhmmss) & f("freq", freq) & f("station_callsign", station) & "<eor>"
    End Function

    Public Sub setup(ByVal jtdx_log() As String, ByVal wsjtx_log() As String, Optional ByVal ini_extra As String = "")
        root = Path.Combine(Path.GetTempPath(), "ft8tothw_test_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        share = Path.Combine(root, "share")
        Directory.CreateDirectory(Path.Combine(share, "JTDX"))
        Directory.CreateDirectory(Path.Combine(share, "WSJT-X"))
        Directory.CreateDirectory(Path.Combine(root, "app"))
        Process.Start("ln", "-s WSJT-X " & Path.Combine(share, "wsjt-x")).WaitForExit()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", share)
        Environment.SetEnvironmentVariable("FT8TOTHW_WINDOWS", Path.Combine(root, "windows"))
        File.WriteAllText(Path.Combine(share, "JTDX", "JTDX.ini"), "[Configuration]" & vbLf & "MyCall=JA1ZZZ" & vbLf & "EnableTCPConnection=false" & vbLf)
        File.WriteAllText(Path.Combine(share, "WSJT-X", "WSJT-X.ini"), "[Configuration]" & vbLf & "MyCall=JA1ZZZ" & vbLf)
        File.WriteAllLines(Path.Combine(share, "JTDX", "wsjtx_log.adi"), {"JTDX ADIF Export<eoh>"}.Concat(jtdx_log))
        File.WriteAllLines(Path.Combine(share, "WSJT-X", "wsjtx_log.adi"), {"WSJT-X ADIF Export<eoh>"}.Concat(wsjtx_log))
        Dim bin As String = Path.GetDirectoryName(GetType(TestEnv).Assembly.Location)
        For Each f As String In {"cty.dat", "cty_dir.csv", "qrg_list.csv"}
            File.Copy(Path.Combine(bin, f), Path.Combine(root, "app", f))
        Next
        For Each field As FieldInfo In GetType(Module1).GetFields()   ' the strings of a fresh start
            If field.FieldType Is GetType(String) And field.Name <> "ver" Then field.SetValue(Nothing, "")
        Next
        strPath = Path.Combine(root, "app") & "\"
        call_grid_ary_call.Clear()
        call_grid_ary_grid.Clear()
        If Not ini_extra.Contains("transfer_to_external_log") Then ini_extra = "transfer_to_external_log=No" & vbLf & ini_extra
        File.WriteAllText(strPath & "FT8toThw.ini", "[Config]" & vbLf & "ver=" & ver & vbLf & _
            "hamlog_hdb_dir=" & root & "\Hamlog.hdb" & vbLf & _
            "jtdx_log_adif=" & share & "\JTDX\wsjtx_log.adi" & vbLf & _
            "wsjtx_log_adif=" & share & "\WSJT-X\wsjtx_log.adi" & vbLf & _
            ini_extra & vbLf)
    End Sub

    ''' <summary>One QSO in JTDX's log, another in WSJT-X's.</summary>
    Public Sub setup_two_logs(Optional ByVal ini_extra As String = "")
        setup({adif("W1ABC", "20261201", "101500", "14.075900", "FN42")}, {adif("DL1AA", "20261203", "080000", "14.076100")}, ini_extra)
    End Sub

    ''' <summary>Starts Form1 as My.Application does: its default instance, shown.</summary>
    Public Function start_form1() As Form1
        Dim f As Form1 = Global.FT8toThw.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A stand-in top-level window (stubs/window.sh) until the process is killed.</summary>
    Public Function open_window(ByVal cls As String, ByVal title As String) As Process
        Dim bin As String = Path.GetDirectoryName(GetType(TestEnv).Assembly.Location)
        Dim p As Process = Process.Start("sh", Path.Combine(bin, "..", "..", "..", "stubs", "window.sh") & " " & cls & " '" & title & "'")
        Do Until Directory.Exists(Path.Combine(root, "windows")) AndAlso File.Exists(Path.Combine(root, "windows", p.Id.ToString))
            Threading.Thread.Sleep(50)
        Loop
        Return p
    End Function

    Public Sub stop_form1(ByVal f As Form1)
        f.CheckBox1.Checked = False   ' closes error_FT8toThw.log, if the start opened it
        f.Dispose()          ' its FormClosing runs Exit_sub, whose Application.Exit() posts a quit:
        Application.DoEvents()   ' take it here, or the next message box would close at once
    End Sub

    ''' <summary>Calls a Private member, as the form's own events do.</summary>
    Public Function call_private(ByVal obj As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    ''' <summary>Runs action; each dialog it opens (a Form3, a message box) is handed to on_dialog.</summary>
    Public Sub with_dialogs(ByVal action As Action, ByVal on_dialog As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If frm.Modal And frm.Visible Then on_dialog(frm)
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
    End Sub

    ''' <summary>Runs action; every message box it shows is read and closed. Returns their texts.</summary>
    Public Function messages_of(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        with_dialogs(action, Sub(frm)
                                 texts.Add(message_text(frm))
                                 frm.Close()
                             End Sub)
        Return texts
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm).</summary>
    Public Function message_text(ByVal frm As Form) As String
        Return CStr(frm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm))
    End Function

    Public Function grid_calls(ByVal f As Form1) As List(Of String)
        Dim calls As New List(Of String)
        For i As Integer = 0 To f.DataGridView1.Rows.Count - 2
            calls.Add(CStr(f.DataGridView1(0, i).Value).Trim() & " " & CStr(f.DataGridView1(3, i).Value))
        Next
        Return calls
    End Function
End Module
