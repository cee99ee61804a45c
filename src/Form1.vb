Public Class Form1
    'The TCP client object.
    Private Client As New System.Net.Sockets.TcpClient
    'The network stream to get and send the data.
    Private MyDataStream As System.Net.Sockets.NetworkStream
    'This is the thread the runs in the background
    Private thrCheckForData As New System.Threading.Thread(AddressOf CheckForData)
    'Tells us if the client is connected...
    Private ClientStatus As Integer
    Private Sub BtnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnect.Click

        Try

            'set this up so we can connect to any ip or any port;
            'the first variable is the ip address of the server
            'the second variable is the port number that our
            'server is listeing on.
            Client.Connect(TxtIp.Text, CInt(TxtPort.Text))
            'check to see if we are connected...

            If Client.Connected Then
                'this displays the connection status in the
                'status bar.
                ClientStatus = 1
                'set the network stream, so we can get the
                'data coming in and send out our own data...
                MyDataStream = Client.GetStream
                ClientStatus = 2
                ' Must come after GetStream, since SendMessage writes to MyDataStream. Status 2
                ' marks that the join was announced, and FormClosing checks it before sending
                ' Disconnect.
                SendMessage("Empty", TxtUserName.Text, "NewUser:")
                'start the thread that will check for new
                'messges from the server...
                thrCheckForData.IsBackground = True
                thrCheckForData.Priority = System.Threading.ThreadPriority.Lowest
                ' The thread is marked as background above, so it does not keep the process
                ' running once the form is gone.
                thrCheckForData.Start()

            End If
        Catch ex As System.Exception
            'if we hit here, then I screwed up....
            MsgBox(ex.Message & vbCrLf & "Error Number: " & CStr(Err.Number))

        End Try
    End Sub
    ''' <summary>
    ''' Polls every 100 ms until the thread is aborted in FormClosing. The buffer holds
    ''' ReceiveBufferSize + 1 bytes, and bytes the read does not fill stay zero and decode as NUL
    ''' characters. Exceptions are swallowed and the loop keeps going.
    ''' </summary>
    Private Sub CheckForData()
        Dim myString As String = ""
        Dim myByte() As Byte
        While True

            'check for data...
            'just put this thread to sleep for a 10th of a second.
            System.Threading.Thread.Sleep(100)

            'This entire thread in inside a try catch statment
            'we do this because sometimes when we close the form
            'then the thread doesnt' close right away, so it
            'will try to do one more loop, but the data stream
            'of the tcp client is no longer there so it thows 
            'the exception, so we catch it and do nothing...


            Try
                'if we have data waiting to be read then lets
                'get it, formut it, and add it to the text box
                'using the delegate.

                If MyDataStream.DataAvailable Then
                    'Turn the stream into bytes...
                    ReDim myByte(Client.ReceiveBufferSize)
                    '...and put the bytes into the string
                    MyDataStream.Read(myByte, 0, Client.ReceiveBufferSize)
                    'overwrite the old string variable with our
                    'bytes we just got.
                    'format them from bytes to somethgin usefull.
                    myString = System.Text.ASCIIEncoding.ASCII.GetString(myByte)

                    '...and pass it to the delegate we set up...
                    SetText(myString)
                End If
            Catch ex As System.Exception

            End Try

        End While

    End Sub
    Public Delegate Sub SetTextCallback(ByVal [text] As String)
    Private Sub SetText(ByVal [text] As String)

        If Me.TxtChat.InvokeRequired Then

            Dim d As New SetTextCallback(AddressOf SetText)
            ' Invoke waits for the UI thread, so the reader loop stalls while CheckMessege runs,
            ' including while any MsgBox is open.
            Me.Invoke(d, New Object() {[text]})

        Else

            CheckMessege([text])

        End If

    End Sub
    Private Sub CheckMessege(ByVal text As String)
        Dim CommandString() As String
        Dim text1 As String = text
        'What follows the first frame in the same read, handled at the end of this sub.
        Dim rest As String = ""
        If InStr(text1, "|=|") Then
            ' Only the first frame is handled here, and the zero padding of the receive buffer is dropped.
            rest = Mid(text1, InStr(text1, "|=|") + 3)
            text1 = Mid(text1, 1, InStr(text1, "|=|") - 1)
            'Split it apart based upon the Seperators
            CommandString = Split(text1, "|-|")
        ElseIf InStr(text1, "->") Then
            ReDim CommandString(1)
            ' Keeps the text up to and including the first "->", so "<-RCVD->" stays whole. Only
            ' element 0 is filled here; element 1 stays Nothing.
            CommandString(0) = Mid(text1, 1, InStr(text1, "->") + 1)
        Else
            ReDim CommandString(1)
            CommandString(0) = text1
        End If
        ' The parts follow the order SendMessage uses. For example, "Message:|-|hi|-|Bob|=|" gives
        ' (0) "Message:", (1) "hi" and (2) "Bob".
        Select Case CommandString(0)
            Case "Message:"
                'Messege
                TxtChat.Text = TxtChat.Text & CommandString(2) & ": " & CommandString(1) & vbCrLf
                ' Each handled Message, NewUser and Disconnect is answered with a bare "<-RCVD->"
                ' that has no separators.
                SendNotice("<-RCVD->")
            Case "NewUser:"
                'new user
                TxtUserList.Text = TxtUserList.Text & CommandString(2) & vbCrLf
                TxtChat.Text = TxtChat.Text & "User: " & CommandString(2) & " -Connected-" & vbCrLf
                SendNotice("<-RCVD->")
            Case "Disconnect:"
                'user disconnect 
                TxtUserList.Text = Mid(Replace(vbCrLf & TxtUserList.Text, vbCrLf & CommandString(2) & vbCrLf, vbCrLf), 3)
                TxtChat.Text = TxtChat.Text & "User: " & CommandString(2) & " -Disconnected-" & vbCrLf
                SendNotice("<-RCVD->")
                ' Only a Disconnect for this user ends this client's own connection.
                If CommandString(2) = TxtUserName.Text Then
                    MyDataStream.Close()
                    ' From here on, reads in CheckForData throw and are swallowed.
                    Client.Close()
                    ' The connection is gone, so FormClosing must not send Disconnect on it.
                    ClientStatus = 0
                End If
            Case "Connect:"
                'connect
                MsgBox("Connected")
            Case "<-Internal->"
                Select Case CommandString(1)
                    Case "USERDISCONNECT"
                    Case Else
                End Select

            Case "<-REPEAT->"
                'some message got lost, so just ignore

            Case "<-RCVD->"
                'notice of successful data exchange
            Case "<-ERR->"
                'Last bit of data sent was corrupted

                MsgBox("There was an error attempting to send the last peice of data.")
            Case Else
                'one can alway dream we never get here
                '...but dont worry, we will
                'what is this mystery data,
                'Oh well, even though it might not be, tell the
                'user we didnt get it so they might send it again
                MsgBox("WTF!!!" & vbCrLf & "---" & text & "---")
                ' Unknown text is answered with "<-ERR->" so the server can send it again.
                SendNotice("<-ERR->")
        End Select
        ' A read can hold more than one frame: what follows the first one, less the padding, is handled the same way.
        If rest.TrimEnd(vbNullChar) <> "" Then CheckMessege(rest)

    End Sub
    Private Sub SendNotice(ByVal MyNotice As String)

        'This sub accepts a simple command that tells the server how
        'we interpreted the last command sent.


        'turn the string into bytes
        Dim myByte() As Byte = System.Text.Encoding.ASCII.GetBytes(MyNotice)
        'send the data to the server
        MyDataStream.Write(myByte, 0, myByte.Length)
    End Sub
    ''' <summary>
    ''' Builds "command|-|message|-|user|=|". ASCII turns any non-ASCII character into "?".
    ''' </summary>
    Private Sub SendMessage(ByVal MyMessage As String, ByVal tmpUserName As String, ByVal tmpCommand As String)

        'This sub formats and sends an actual messege to the server
        'Vastly differt from the other sub


        'Add the seperators so that the server can split apart the 
        'commands and messages sent.
        Dim MyCommand As String = tmpCommand & "|-|" & MyMessage & "|-|" & tmpUserName & "|=|"
        'turn the string into bytes
        Dim myByte() As Byte = System.Text.Encoding.ASCII.GetBytes(MyCommand)

        'send the data to the server
        MyDataStream.Write(myByte, 0, myByte.Length)

    End Sub
    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        'check to see if we are connected...
        If Client.Connected Then
            'check to see if we can write
            If MyDataStream.CanWrite Then
                Try

                    'send the message...
                    SendMessage(TxtMessage.Text, TxtUserName.Text, "Message:")
                    'add the message to our outgoing message...
                    'then reset it so that we dont get duplicate text.
                    TxtChat.Text += TxtUserName.Text & ":" & TxtMessage.Text & vbCrLf
                    ' Cleared only after the write succeeded, so a failed send leaves the text for
                    ' another try.
                    TxtMessage.Text = ""
                Catch ex As System.Exception
                    MsgBox(Err.Description)
                End Try
            End If
        Else
            TxtChat.Text += "No Client is connected." & vbCrLf
        End If
    End Sub
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If ClientStatus = 2 Then
            SendMessage("", TxtUserName.Text, "Disconnect:")
        End If
        ' The reader is stopped before the stream closes. The Try blocks below also cover a stream
        ' that is still Nothing when no connection was made.
        thrCheckForData.Abort()

        Try
            MyDataStream.Close()
        Catch
        End Try

        Try
            Client.Close()
        Catch
        End Try

    End Sub
End Class
