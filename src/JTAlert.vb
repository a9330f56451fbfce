''' <summary>
''' Name and QTH of the station that JTAlert looked up last (its qso.xml).
''' </summary>
Module JTAlert
    ''' <summary>
    ''' When qso.xml's CALL is thw_call: name_from_JTAlert, qth_from_JTAlert and
    ''' OK_from_JTAlert = "OK". Otherwise (no file, another call) OK_from_JTAlert = "".
    ''' </summary>
    Sub get_from_JTAlert_QRZcom_sub()
        OK_from_JTAlert = ""
        Dim xml_file As String = LocalApplicationData_path & "\HamApps\JTAlert\qso.xml"
        If System.IO.File.Exists(xml_file) = False Then Exit Sub
        Dim doc As XDocument = XDocument.Load(xml_file)
        Dim xml_call As String = doc.Descendants("CALL").Select(Function(x) x.Value).FirstOrDefault()
        If UCase(Trim(xml_call)) = UCase(Trim(thw_call)) And Trim(thw_call) <> "" Then
            name_from_JTAlert = doc.Descendants("NAME").Select(Function(x) x.Value).FirstOrDefault()
            qth_from_JTAlert = doc.Descendants("QTH").Select(Function(x) x.Value).FirstOrDefault()
            OK_from_JTAlert = "OK"
        End If
    End Sub
End Module
