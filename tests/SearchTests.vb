''' <summary>
''' The search box (Enter or Button2) shows one message. Its first line holds beam, entity, call and
''' grid; one row follows per QSO with that call. A cell click shows the clicked row, then each QSO
''' of that station. The three QSOs are numbered 1–3 in the grid.
''' </summary>
Public Class SearchTests
    Private Function start_with_three_qsos() As Form1
        setup({adif("W1ABC", "20261201", "101500", "14.075900", "FN42")}, _
              {adif("DL1AA", "20261203", "080000", "14.076100", "JO62"), adif("DL1AA", "20261204", "090000", "7.041000", "JO62")})
        Return start_form1()
    End Function

    ' Enter in the search box shows beam, entity, grid and the QSO rows; Clear empties the box.
    <Fact>
    Public Sub Enter_shows_the_history_of_a_callsign()
        Dim f As Form1 = start_with_three_qsos()
        Try
            ' Lower case is accepted; the header shows the call as DL1AA.
            f.TextBox1.Text = "dl1aa"
            Dim shown As List(Of String) = messages_of(Sub() call_private(f, "TextBox1_KeyDown", f.TextBox1, New KeyEventArgs(Keys.Enter)))
            Dim lines() As String = shown.Single().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal("Beem : 330°, Germany  :  DL1AA  ,  JO62", lines(0))
            ' The header plus the two DL1AA QSOs.
            Assert.Equal(3, lines.Length)
            Assert.StartsWith("   2 2026-12-03 08:00 DL1AA 14.076100 FT8", lines(1))
            f.TextBox1.Text = "ZZ9ZZ"
            shown = messages_of(Sub() call_private(f, "Button2_Click", f.Button2, EventArgs.Empty))
            ' An unknown call leaves every field of the header empty.
            Assert.Equal("Beem : °,   :    ,  ", shown.Single().Trim(CChar(vbCr), CChar(vbLf)))
            call_private(f, "Button3_Click", f.Button3, EventArgs.Empty)
            Assert.Equal("", f.TextBox1.Text)
        Finally
            stop_form1(f)
        End Try
    End Sub

    ' A click on a grid cell shows that row and every QSO with that station.
    <Fact>
    Public Sub Cell_click_shows_the_station_history()
        Dim f As Form1 = start_with_three_qsos()
        Try
            ' Column 3 of row 2 is the third QSO, DL1AA on 7.041. The cell is made current and
            ' also passed in the event arguments.
            f.DataGridView1.CurrentCell = f.DataGridView1(3, 2)
            Dim shown As List(Of String) = messages_of(Sub() call_private(f, "DataGridView1_CellContentClick", f.DataGridView1, New DataGridViewCellEventArgs(3, 2)))
            Dim lines() As String = shown.Single().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal({"   3 2026-12-04 09:00 DL1AA 7.041000 FT8 -10 -12", "   2 2026-12-03 08:00 DL1AA 14.076100 FT8 -10 -12", "   3 2026-12-04 09:00 DL1AA 7.041000 FT8 -10 -12"}, _
                         lines.Select(Function(x) x.TrimEnd()))
        Finally
            stop_form1(f)
        End Try
    End Sub
End Class
