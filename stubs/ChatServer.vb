' A stand-in for the chat server that the Client window (src/Form1.vb) is written for; that server
' is not in this repository. It is worked out from the client's own code: ASCII frames
' "command|-|message|-|user|=|" and the bare notices "<-RCVD->" and "<-ERR->".
' It listens on 127.0.0.1 only: mono ChatServer.exe [port], 45000 when no port is given.
Module ChatServer

    ''' <summary>One connected client.</summary>
    Private Class Member
        Public Stream As NetworkStream
        'What it sent that is not yet a whole frame or notice.
        Public Received As String = ""
        'The NewUser frame it joined with, or Nothing before it joined.
        Public Joined As String
        'Frames for it, sent one at a time: the next only after it answered the last.
        Public ReadOnly Waiting As New Queue(Of String)
        'The frame it has not answered yet, or Nothing.
        Public LastSent As String
    End Class

    'Every connected client. Each is read on its own thread, and all of them share this lock.
    Private ReadOnly Members As New List(Of Member)

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 45000)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Chat server stand-in listening on 127.0.0.1:" & port)
        While True
            Dim newMember As New Member With {.Stream = listener.AcceptTcpClient().GetStream()}
            SyncLock Members
                Members.Add(newMember)
            End SyncLock
            Dim reader As New System.Threading.Thread(Sub() Listen(newMember))
            reader.IsBackground = True
            reader.Start()
        End While
    End Sub

    Private Sub Listen(ByVal member As Member)
        Dim buffer(4095) As Byte
        Try
            Do
                Dim count As Integer = member.Stream.Read(buffer, 0, buffer.Length)
                If count = 0 Then Exit Do
                SyncLock Members
                    member.Received &= Encoding.ASCII.GetString(buffer, 0, count)
                    If Not HandleReceived(member) Then Exit Do
                End SyncLock
            Loop
        Catch ex As IOException
            'The connection ended.
        End Try
        SyncLock Members
            Members.Remove(member)
            member.Stream.Close()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Handles each whole notice and frame received, and leaves an incomplete one for the next read.
    ''' Returns False once the member has sent Disconnect.
    ''' </summary>
    Private Function HandleReceived(ByVal member As Member) As Boolean
        Do
            Dim notice As Boolean = member.Received.StartsWith("<-")
            Dim mark As String = If(notice, "->", "|=|")
            Dim at As Integer = member.Received.IndexOf(mark, If(notice, 2, 0))
            If at < 0 Then Return True
            Dim piece As String = member.Received.Substring(0, at + mark.Length)
            member.Received = member.Received.Substring(piece.Length)
            If notice Then
                If piece = "<-ERR->" AndAlso member.LastSent IsNot Nothing Then
                    'The last frame did not arrive whole: send it again.
                    Write(member, member.LastSent)
                Else
                    member.LastSent = Nothing
                    SendNext(member)
                End If
            Else
                Dim command As String = Split(piece, "|-|")(0)
                For Each other As Member In Members
                    If other IsNot member AndAlso other.Joined IsNot Nothing Then
                        'A newcomer is told of each user already there, with the frame that user joined with.
                        If command = "NewUser:" Then Queue(member, other.Joined)
                        Queue(other, piece)
                    End If
                Next
                If command = "NewUser:" Then member.Joined = piece
                If command = "Disconnect:" Then Return False
            End If
        Loop
    End Function

    Private Sub Queue(ByVal member As Member, ByVal frame As String)
        member.Waiting.Enqueue(frame)
        If member.LastSent Is Nothing Then SendNext(member)
    End Sub

    Private Sub SendNext(ByVal member As Member)
        If member.Waiting.Count > 0 Then
            member.LastSent = member.Waiting.Dequeue()
            Write(member, member.LastSent)
        End If
    End Sub

    Private Sub Write(ByVal member As Member, ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        Try
            member.Stream.Write(bytes, 0, bytes.Length)
        Catch ex As IOException
            'Its connection ended; its own reader drops it.
        End Try
    End Sub
End Module
