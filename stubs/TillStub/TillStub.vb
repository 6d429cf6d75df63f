'Stand-in for the EPOS till (the ICR terminal), a device this machine lacks.
'It listens on 127.0.0.1, port 5559, and answers the requests that DralaBex sends, found by their tags:
'GETVERSIONINFO with its licence number, SETPASSWORD with OK or the EPASSWORD failure, and GETJOURNAL
'with the EPASSWORD failure while a password is due, else every journal entry from then on.
'Run on its own, each line typed on its standard input is a journal entry; its argument is the till password.
Public Class TillStub
    Private Const Failed As String = "<FAILEDERROR error=""EPASSWORD"">Password required</FAILEDERROR>" & vbCrLf
    Private Const Requests As String = "<GETVERSIONINFO>|<SETPASSWORD>(.*?)<SETPASSWORD>|<GETJOURNAL>"
    Private ReadOnly LicenceNumber, Password As String
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 5559)
    Private ReadOnly Journals As New List(Of NetworkStream)

    Public Sub New(ByVal licenceNumber As String, ByVal password As String)
        Me.LicenceNumber = licenceNumber
        Me.Password = password
        Listener.Start()
        Dim accepter As New Thread(AddressOf AcceptClients)
        accepter.IsBackground = True
        accepter.Start()
    End Sub

    Private Sub AcceptClients()
        Try
            Do
                Dim stream As NetworkStream = Listener.AcceptTcpClient().GetStream()
                Dim answerer As New Thread(Sub() Answer(stream))
                answerer.IsBackground = True
                answerer.Start()
            Loop
        Catch e As Exception
            'the listener was stopped
        End Try
    End Sub

    'Reads the connection's requests until it closes, and answers each in turn
    Private Sub Answer(ByVal stream As NetworkStream)
        Dim received As String = ""
        Dim passwordGiven As Boolean = (Password = "")
        Dim data(255) As Byte
        Try
            Dim bytes As Integer = stream.Read(data, 0, data.Length)
            Do While bytes > 0
                received &= Encoding.ASCII.GetString(data, 0, bytes)
                Dim request As Match = Regex.Match(received, Requests, RegexOptions.Singleline)
                Do While request.Success
                    received = received.Substring(request.Index + request.Length)
                    If request.Value = "<GETVERSIONINFO>" Then
                        Send(stream, "<VERSIONINFO><LICENCENUMBER>" & LicenceNumber & "</LICENCENUMBER></VERSIONINFO>" & vbCrLf)
                    ElseIf request.Value <> "<GETJOURNAL>" Then
                        passwordGiven = (request.Groups(1).Value = Password)
                        Send(stream, If(passwordGiven, "<RESPONSE>OK</RESPONSE>" & vbLf, Failed))
                    ElseIf passwordGiven Then
                        SyncLock Journals
                            Journals.Add(stream)
                        End SyncLock
                    Else
                        Send(stream, Failed)
                    End If
                    request = Regex.Match(received, Requests, RegexOptions.Singleline)
                Loop
                bytes = stream.Read(data, 0, data.Length)
            Loop
        Catch e As Exception
            'the connection was broken
        End Try
        SyncLock Journals
            Journals.Remove(stream)
        End SyncLock
        stream.Close()
    End Sub

    Private Sub Send(ByVal stream As NetworkStream, ByVal text As String)
        Dim data As Byte() = Encoding.Default.GetBytes(text)
        stream.Write(data, 0, data.Length)
    End Sub

    'Sends a journal entry to every connection that asked for the journal, and tells how many did
    Public Function AddJournalLine(ByVal line As String) As Integer
        SyncLock Journals
            For Each stream As NetworkStream In Journals
                Try
                    Send(stream, line & vbCrLf)
                Catch e As Exception
                    'the connection was broken
                End Try
            Next
            Return Journals.Count
        End SyncLock
    End Function

    'Turns the till off: no more connections, and the open ones broken
    Public Sub [Stop]()
        Listener.Stop()
        SyncLock Journals
            For Each stream As NetworkStream In Journals
                stream.Close()
            Next
        End SyncLock
    End Sub

    Public Shared Sub Main(ByVal args As String())
        Dim till As New TillStub("1045832", If(args.Length > 0, args(0), ""))
        Console.WriteLine("Till stand-in on 127.0.0.1:5559, licence number 1045832. Type journal lines; Ctrl-D ends.")
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing
            If till.AddJournalLine(line) = 0 Then Console.WriteLine("(no journal connection: the line is lost)")
            line = Console.ReadLine()
        Loop
        till.Stop()
    End Sub
End Class
