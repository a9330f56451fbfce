''' <summary>
''' One connection of JTDX's external log (EnableTCPConnection), kept in myClient().
''' </summary>
Public Class ClientSocket
    Public objSck As System.Net.Sockets.TcpClient
    Public objStm As System.Net.Sockets.NetworkStream
End Class

''' <summary>
''' JTDX's external log on TCP 52001: each message JTDX sends is a new QSO in its log.
''' </summary>
Module tcp_server
    ''' <summary>
    ''' Accepts JTDX's connections on myListener until myListener.Stop() (Exit_sub).
    ''' </summary>
    Public Sub ServerThread()
        Do
            Dim sck As System.Net.Sockets.TcpClient
            Try
                sck = myListener.AcceptTcpClient()
            Catch ex As Exception
                Exit Sub
            End Try
            Dim i As Integer = 0
            Do While i < myClient.GetUpperBound(0) AndAlso myClient(i) IsNot Nothing AndAlso myClient(i).objSck.Connected
                i = i + 1
            Loop
            myClient(i) = New ClientSocket With {.objSck = sck, .objStm = sck.GetStream()}
            Dim readThread As New System.Threading.Thread(AddressOf ClientThread)
            readThread.IsBackground = True
            readThread.Start(myClient(i))
        Loop
    End Sub

    ' Reads what JTDX sends; each message is set in msg, on which Timer2_Tick reads the newest QSO
    ' of the JTDX log on the window's thread (the error log's file number belongs to that thread).
    Private Sub ClientThread(ByVal client As Object)
        Dim stm As System.Net.Sockets.NetworkStream = CType(client, ClientSocket).objStm
        Dim bytes(65535) As Byte
        Do
            Dim n As Integer
            Try
                n = stm.Read(bytes, 0, bytes.Length)
            Catch ex As Exception
                Exit Sub
            End Try
            If n = 0 Then Exit Sub
            msg = System.Text.Encoding.Default.GetString(bytes, 0, n)
        Loop
    End Sub
End Module
