''' <summary>
''' Drives the Client window as the program builds it. A TcpListener on 127.0.0.1 plays the server.
''' </summary>
Public Class ClientTests
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system pick a free port, which the constructor reads back from LocalEndpoint
    ''' and types into TxtPort.
    ''' </summary>
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly Window As New TCP___Client_2.Form1
    ''' <summary>
    ''' Nothing until Connect accepts the client's connection, so Send and Expect may be used only
    ''' after Connect.
    ''' </summary>
    Private Server As NetworkStream

    Public Sub New()
        Listener.Start()
        Window.Show()
        Window.Controls("TxtIp").Text = "127.0.0.1"
        Window.Controls("TxtPort").Text = CStr(CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Window.Controls("TxtUserName").Text = "Ann"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that has already closed the window leaves it disposed, so it is not closed twice.
        If Not Window.IsDisposed Then Window.Close()
        Listener.Stop()
    End Sub

    Private Sub Click(ByVal name As String)
        ' PerformClick runs the button's Click handler as a user's click would.
        CType(Window.Controls(name), Button).PerformClick()
    End Sub

    Private Function Text(ByVal name As String) As String
        Return Window.Controls(name).Text
    End Function

    ''' <summary>Reads what the client sends until it is the expected text, letting the window run meanwhile.</summary>
    Private Sub Expect(ByVal expected As String)
        Dim got As String = ""
        Dim deadline As Date = Now.AddSeconds(10)
        ' Reading stops once at least as many characters as expected have arrived, or after 10
        ' seconds; the exact comparison after it then fails on extra bytes in the same read or on
        ' a shortfall. Example: for "<-RCVD-><-RCVD->" (16 characters), two reads of 8 end the
        ' loop.
        While got.Length < expected.Length AndAlso Now < deadline
            ' The window lives on this thread, so its messages must be pumped here for its
            ' handlers to run while waiting.
            Application.DoEvents()
            If Server.DataAvailable Then
                Dim buffer(1023) As Byte
                ' Only the count that Read returns is decoded, not the whole buffer.
                got &= System.Text.Encoding.ASCII.GetString(buffer, 0, Server.Read(buffer, 0, buffer.Length))
            Else
                System.Threading.Thread.Sleep(10)
            End If
        End While
        Assert.Equal(expected, got)
    End Sub

    Private Sub Send(ByVal frame As String)
        Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(frame)
        Server.Write(bytes, 0, bytes.Length)
    End Sub

    Private Sub Connect()
        Click("BtnConnect")
        Server = Listener.AcceptTcpClient().GetStream()
        ' On connecting, the client announces itself with "Empty" in the message place and the
        ' name typed into TxtUserName.
        Expect("NewUser:|-|Empty|-|Ann|=|")
    End Sub

    <Fact>
    Public Sub Start_OpensTheClientWindowAndKeepsRunning()
        ' The window the constructor built is closed first, and Dispose then skips it.
        Window.Close()
        Application.DoEvents()
        ' The built program runs under mono with its standard error captured, so a crash's output
        ' becomes the assertion message.
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TCPClient2.exe") & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using program As Process = Process.Start(start)
            Dim shown As Boolean = False
            Dim deadline As Date = Now.AddSeconds(30)
            ' The X window tree is polled every half second, for up to 30 seconds, for a window
            ' titled "Client"; the wait ends early if the program exits.
            While Not shown AndAlso Not program.HasExited AndAlso Now < deadline
                System.Threading.Thread.Sleep(500)
                Using windows As Process = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    shown = windows.StandardOutput.ReadToEnd().Contains("""Client""")
                End Using
            End While
            ' The extra second checks that the program stays up after showing its window.
            System.Threading.Thread.Sleep(1000)
            Dim running As Boolean = Not program.HasExited
            If running Then program.Kill()
            Assert.True(shown AndAlso running, program.StandardError.ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub Connect_AnnouncesTheUser()
        Connect()
    End Sub

    <Fact>
    Public Sub Send_WritesTheMessageAndShowsIt()
        Click("BtnSend")
        ' With no connection, a click on Send only writes a notice to TxtChat.
        Assert.Equal("No Client is connected." & vbCrLf, Text("TxtChat"))

        Connect()
        Window.Controls("TxtMessage").Text = "hi"
        Click("BtnSend")
        Expect("Message:|-|hi|-|Ann|=|")
        Assert.EndsWith(vbCrLf & "Ann:hi" & vbCrLf, Text("TxtChat"))
        Assert.Equal("", Text("TxtMessage"))
    End Sub

    <Fact>
    Public Sub Receive_ShowsUsersAndMessagesAndAnswersEach()
        Connect()
        Send("NewUser:|-|Empty|-|Bob|=|")
        ' The client answers each whole frame with "<-RCVD->".
        Expect("<-RCVD->")
        Assert.Equal("Bob" & vbCrLf, Text("TxtUserList"))
        Assert.Equal("User: Bob -Connected-" & vbCrLf, Text("TxtChat"))

        'Two frames that arrive in one read.
        Send("Message:|-|hello|-|Bob|=|Message:|-|again|-|Bob|=|")
        ' Two frames in one read are each handled and each answered.
        Expect("<-RCVD-><-RCVD->")
        Assert.EndsWith(vbCrLf & "Bob: hello" & vbCrLf & "Bob: again" & vbCrLf, Text("TxtChat"))

        Send("Disconnect:|-||-|Bob|=|")
        Expect("<-RCVD->")
        Assert.Equal("", Text("TxtUserList"))
        Assert.EndsWith(vbCrLf & "User: Bob -Disconnected-" & vbCrLf, Text("TxtChat"))

        'Another user's leaving keeps this client connected.
        Send("Message:|-|bye|-|Cy|=|")
        ' Once Bob has gone, a frame from another user is still answered, so the client kept its
        ' connection.
        Expect("<-RCVD->")
    End Sub

    <Fact>
    Public Sub Leave_TellsTheServer()
        Connect()
        Window.Close()
        ' Closing the window sends a Disconnect frame with an empty message.
        Expect("Disconnect:|-||-|Ann|=|")
    End Sub

    <Fact>
    Public Sub Leave_AfterTheServersDisconnect_ClosesWithoutWriting()
        Connect()
        Send("Disconnect:|-||-|Ann|=|")
        Expect("<-RCVD->")
        Window.Close()
        ' A read of 0 bytes means the client closed the connection without writing anything after
        ' the Disconnect for its own user.
        Assert.Equal(0, Server.Read(New Byte(0) {}, 0, 1))
    End Sub
End Class
