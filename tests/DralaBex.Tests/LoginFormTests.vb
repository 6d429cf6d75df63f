'Tests of LoginForm1's jobs against the till stand-in. Run them with their own HOME (README),
'as each test ends by deleting the settings that it left in the registry.
Public Class LoginFormTests
    Implements IDisposable

    ''' <summary>
    ''' Each licence's settings sit under this key plus its number, e.g. Key &amp; "1045832";
    ''' Dispose deletes the whole tree above it, so every test starts with no saved settings.
    ''' </summary>
    Private Const Key As String = "HKEY_CURRENT_USER\Software\MineDex\Licences\"
    Private Till As TillStub.TillStub
    Private Form As DralaBex.LoginForm1
    Private ReadOnly Captions As New List(Of String)
    ''' <summary>
    ''' A Tick handler means a Windows Forms timer, which fires only while messages are pumped on
    ''' this thread: in WaitFor's DoEvents or inside a modal box's own loop, so a box shown during
    ''' PerformClick is closed and the click returns.
    ''' </summary>
    Private WithEvents Closer As New Timer() With {.Interval = 100, .Enabled = True}

    'Closes every message box, keeping its caption
    Private Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        ' The open forms are copied first because closing one changes Application.OpenForms; Close
        ' is posted with BeginInvoke rather than called inside the loop.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not TypeOf box Is DralaBex.LoginForm1 Then
                Captions.Add(box.Text)
                box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
            End If
        Next
    End Sub

    'The window on this machine's till: the test runner's own argument is no till's IP
    Private Sub Show()
        ' The constructor fills EPOS_IP from the first command-line argument (see
        ' StartShowsLogoTextAndTillIP), so the text is replaced after construction.
        Form = New DralaBex.LoginForm1()
        Form.EPOS_IP.Text = "127.0.0.1"
        Form.Show()
    End Sub

    Private Sub Start(ByVal licence As String, Optional ByVal password As String = "")
        ' The stub must listen on port 5559 before the window opens, because the window asks the
        ' till for its licence number as it starts.
        Till = New TillStub.TillStub(licence, password)
        Show()
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        ' Ten seconds from now; the assert fails the test once the deadline passes, and DoEvents
        ' lets the form's handlers and Closer run meanwhile.
        Dim until As Date = Now.AddSeconds(10)
        Do Until condition()
            Assert.True(Now < until, "Timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    'The till sends the journal only once monitoring has asked for it
    Private Sub Feed(ByVal line As String)
        ' AddJournalLine sends nothing and returns 0 until a connection has sent GETJOURNAL, so
        ' the line is retried until it reaches each journal connection once.
        WaitFor(Function() Till.AddJournalLine(line) > 0)
    End Sub

    Private Sub StartMonitoring()
        Form.OK.PerformClick()
        ' A marker line proves the journal connection is live before a test feeds its own lines.
        Feed("JOURNAL CONNECTED FOR THE TEST")
        WaitFor(Function() Form.LiveData.Text.Contains("JOURNAL CONNECTED FOR THE TEST"))
    End Sub

    Private Function Dvr() As UdpClient
        ' Port 0 lets the system choose a free port, which is then read back into DVR_Port.
        Dim listener As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
        Form.DVR_IP.Text = "127.0.0.1"
        Form.DVR_Port.Text = CType(listener.Client.LocalEndPoint, IPEndPoint).Port.ToString()
        ' This text prefixes each datagram sent to the DVR.
        Form.TraceBox4.Text = "TILL1"
        Return listener
    End Function

    'Raises a control's event as Windows Forms does, whether the window shows or not
    Private Shared Sub Raise(ByVal control As Control, ByVal handler As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {e})
    End Sub

    Private Sub KeyAccepted(ByVal accepted As Boolean)
        ' The form refuses a key by setting Handled, so an accepted key leaves it False.
        Dim press As New KeyPressEventArgs("A"c)
        Raise(Form.SerialNo, "OnKeyPress", press)
        Assert.Equal(accepted, Not press.Handled)
    End Sub

    Private Function Monitor() As Threading.Thread
        ' The private field holds the monitoring thread; tests check IsAlive to see that
        ' monitoring ended.
        Return GetType(DralaBex.LoginForm1).GetField("BackgroundProcess", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form)
    End Function

    'Exits as the user does, whether the window shows or not
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Skipped when the test already closed the window through Cancel.
        If Not Form.IsDisposed Then Raise(Form.Cancel, "OnClick", EventArgs.Empty)
        Form.Dispose()
        ' Stopping the stub frees port 5559 for the next test; tests with their own listener leave
        ' Till as Nothing.
        If Till IsNot Nothing Then Till.Stop()
        Closer.Dispose()
        ' The False argument means no exception when the tree is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\MineDex", False)
    End Sub

    <Fact>
    Public Sub StartShowsLogoTextAndTillIP()
        Form = New DralaBex.LoginForm1()
        Assert.Equal(New Drawing.Size(195, 84), Form.LogoPictureBox.Image.Size)
        Assert.Contains("journal", Form.Label13.Text)
        ' Under a test runner the first argument belongs to the runner, which is why Show
        ' overrides EPOS_IP.
        Assert.Equal(Environment.GetCommandLineArgs()(1), Form.EPOS_IP.Text)

        'Started without an argument, the window asks the till at 127.0.0.1 for its licence number
        Dim listener As New TcpListener(IPAddress.Loopback, 5559)
        listener.Start()
        ' The test plays the till itself on port 5559, and the quotes keep a path with spaces
        ' whole.
        Dim program As Process = Process.Start("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DralaBex.exe") & """")
        Try
            Dim accepting = listener.AcceptTcpClientAsync()
            Assert.True(accepting.Wait(30000))
            Dim request(255) As Byte
            ' One read is expected to hold the whole request.
            Dim bytes As Integer = accepting.Result.GetStream().Read(request, 0, request.Length)
            Assert.Contains("<GETVERSIONINFO>", Encoding.ASCII.GetString(request, 0, bytes))
            accepting.Result.Close()
        Finally
            ' Kill in Finally keeps the program from outliving the test when an assert fails.
            program.Kill()
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LicenceNumberAndStatusComeFromTheTill()
        Start("1045832")
        ' Read straight after Start with no WaitFor, so the form has its answer before Show
        ' returns.
        Assert.Equal("1045832", Form.ICR_Licence.Text)
        Assert.Equal("BAD LICENCE KEY", Form.ValidLicence.Text)
        Assert.Equal("INVALID EPOS", Form.ConnStatus.Text)
    End Sub

    <Fact>
    Public Sub DemoTillIsAcceptedAndATillThatIsOffIsReported()
        Start("DEMO")
        Assert.Equal("VALID LICENCE", Form.ValidLicence.Text)
        Assert.Equal("READY", Form.ConnStatus.Text)
        Till.Stop()
        ' With the stub stopped, the connection fails and Closer records the box's caption.
        Form.Button1.PerformClick()
        Assert.Contains("Unable to Connect with ICR Touch Terminal", Captions)
    End Sub

    <Fact>
    Public Sub LicenceNumberMayComeInSeveralReads()
        Dim listener As New TcpListener(IPAddress.Loopback, 5559)
        listener.Start()
        Dim answer = Task.Run(
            Sub()
                Using client As TcpClient = listener.AcceptTcpClient()
                    Dim stream As NetworkStream = client.GetStream()
                    stream.Read(New Byte(255) {}, 0, 256)
                    ' The first part ends inside a tag, and the pause between parts makes the form
                    ' receive separate reads that it must join before the licence number can be
                    ' found.
                    For Each part As String In {"<VERSIONINFO><LICENCENU", "MBER>2046</LICENCENUMBER></VERSIONINFO>" & vbCrLf}
                        ' ASCII gives one byte per character, so part.Length is the byte count.
                        stream.Write(Encoding.ASCII.GetBytes(part), 0, part.Length)
                        Threading.Thread.Sleep(300)
                    Next
                End Using
            End Sub)
        Show()
        answer.Wait()
        listener.Stop()
        Assert.Equal("2046", Form.ICR_Licence.Text)
    End Sub

    <Fact>
    Public Sub WrongSerialIsSavedAndRefused()
        Start("1045832")
        Form.SerialNo.Text = "ABCDEFGHIJK"
        Form.Button2.PerformClick()
        ' A wrong serial is still written under the licence's key.
        Assert.Equal("ABCDEFGHIJK", Registry.GetValue(Key & "1045832", "Serial", ""))
        Assert.Equal("ABCDEFGHIJK", Form.SerialNo.Text)
        Assert.Equal("BAD LICENCE KEY", Form.ValidLicence.Text)
        'Without a valid licence no other setting is saved
        Form.DVR_IP.Text = "127.0.0.1"
        Assert.Null(Registry.GetValue(Key & "1045832", "DVRIP", Nothing))
    End Sub

    <Fact>
    Public Sub SerialIsTypedOnlyForAShortLicenceNumberThatIsNotDemo()
        Start("1045832")
        KeyAccepted(True)
        ' A 7-character number takes keys; an empty one, DEMO, and an 8-character one do not.
        For Each licence As String In {"", "DEMO", "12345678"}
            Form.ICR_Licence.Text = licence
            KeyAccepted(False)
        Next
    End Sub

    <Fact>
    Public Sub SettingsAreKeptPerLicence()
        Start("DEMO")
        Form.TillPass.Text = "secret"
        Form.DVR_IP.Text = "127.0.0.1"
        Form.TraceBox4.Text = "TILL1"
        Form.CurrSymbol.Text = "$"
        Form.DitchCurrency.Checked = True
        Form.PriceFavours.Checked = True
        ' Cancel exits, and the next Show builds a fresh form that reads the settings back;
        ' DVR_Port was never typed and returns empty.
        Form.Cancel.PerformClick()
        Show()
        Assert.Equal({"secret", "127.0.0.1", "", "TILL1", "$"}, {Form.TillPass.Text, Form.DVR_IP.Text, Form.DVR_Port.Text, Form.TraceBox4.Text, Form.CurrSymbol.Text})
        Assert.True(Form.DitchCurrency.Checked AndAlso Form.PriceFavours.Checked)
    End Sub

    <Fact>
    Public Sub MonitoringStartsByItselfWhenTheDvrIsSet()
        ' With the DVR already saved for DEMO, the form minimises and starts monitoring with no
        ' click.
        Registry.SetValue(Key & "DEMO", "DVRIP", "127.0.0.1")
        Registry.SetValue(Key & "DEMO", "DVRport", "9")
        Start("DEMO")
        WaitFor(Function() Form.WindowState = FormWindowState.Minimized)
        WaitFor(Function() Form.OK.Text = "&Stop Monitoring")
        Feed("MONITORING STARTED BY ITSELF")
        WaitFor(Function() Form.LiveData.Text.Contains("MONITORING STARTED BY ITSELF"))
    End Sub

    <Fact>
    Public Sub MonitoringShowsLongJournalLinesReconnectsAndStops()
        ' The stub now wants "secret", and the typed password matches it.
        Start("DEMO", "secret")
        Form.TillPass.Text = "secret"
        StartMonitoring()
        Feed("SHORT LINE")
        Feed("1 COLA                1.50")
        WaitFor(Function() Form.LiveData.Text.Contains("1 COLA                1.50"))
        ' Both lines travel on the same stream, so once the second shows, the first has had its
        ' chance and was left out.
        Assert.DoesNotContain("SHORT LINE", Form.LiveData.Text)
        'A line longer than a read arrives in several reads, and shows whole
        Dim longLine As String = String.Concat(Enumerable.Repeat("1 COLA 1.50 ", 30))
        Feed(longLine)
        WaitFor(Function() Form.LiveData.Text.Contains(longLine & vbCrLf))

        Till.Stop()
        ' The new stub listens on the same port, and Feed succeeds only once the form has
        ' reconnected and asked for the journal again.
        Till = New TillStub.TillStub("DEMO", "secret")
        Feed("1 TEA                 1.20")
        WaitFor(Function() Form.LiveData.Text.Contains("1 TEA                 1.20"))

        Form.OK.PerformClick()
        Assert.Equal("&Start Monitor", Form.OK.Text)
        ' Checked without waiting, so the thread has ended by the time the click returns.
        Assert.False(Monitor().IsAlive)
    End Sub

    <Fact>
    Public Sub WrongOrMissingTillPasswordIsReported()
        Start("DEMO", "secret")
        ' An empty password gets the stub's EPASSWORD failure just as a wrong one does, because
        ' "secret" is due.
        For Each password As String In {"", "wrong"}
            Form.TillPass.Text = password
            ' Cleared each round so the asserts see only this round's output.
            Form.LiveData.Text = ""
            Captions.Clear()
            Form.OK.PerformClick()
            WaitFor(Function() Captions.Contains("Password Error on EPOS Terminal") AndAlso Not Monitor().IsAlive)
            Assert.Equal("ICR Terminal Requires a password." & vbCrLf, Form.LiveData.Text)
            Form.OK.PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub JournalLinesReachTheDvr()
        Start("DEMO")
        StartMonitoring()
        Using listener As UdpClient = Dvr()
            Feed("1 COLA                1.50")
            WaitFor(Function() listener.Available > 0)
            ' After the prefix a datagram holds 80 characters: here one 20-character DVR line and
            ' 60 spaces of padding.
            Assert.Equal("TILL1" & "1 COLA          1.50" & Space(60) & vbCrLf, Encoding.ASCII.GetString(listener.Receive(Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub DvrLinesAreCutBySendEventsRules()
        Start("DEMO")
        StartMonitoring()
        Using listener As UdpClient = Dvr()
            ' Each expected DVR line is exactly 20 characters, e.g. "TUE 15 DEC" padded to 16
            ' before "2026".
            Dim expect = Sub(line As String, dvrLine As String)
                             Feed(line)
                             WaitFor(Function() Form.DVRTXT.Text.EndsWith(dvrLine & vbCrLf))
                         End Sub
            'Hide Currency Symbol with no symbol hides nothing, and a line of one long word keeps the journal going
            Form.DitchCurrency.Checked = True
            ' The symbol is still empty here, so hiding it changes nothing.
            expect("TUESDAY 15 DECEMBER 2026 14:05", "TUE 15 DEC      2026")
            ' A single 24-dash word with no expected output; the later lines and the absent "Till
            ' Disconnection" show the journal kept going.
            Feed(StrDup(24, "-"c))
            Form.DitchCurrency.Checked = False
            Form.CurrSymbol.Text = "$"
            expect("SALE FINALISED        14:07  #0042", "SALE FINALISED      ")
            expect("       CHECK PICKUP COUNT:        3", "CHECK COUNT        3")
            expect("MODE CHANGE, MANAGER MODE ON", "MANAGER MODE ON     ")
            ' With PriceFavours off, the name is cut to leave room for the price; with it on, the
            ' line is simply its first 20 characters.
            expect("1 CHEESE BURGER DELUXE MEAL      5.99", "1 CHEESE BURGER 5.99")
            Form.PriceFavours.Checked = True
            expect("1 CHEESE BURGER DELUXE MEAL      5.99", "1 CHEESE BURGER DELU")
            expect("       CURRENT CHECK TOTAL      $12.50", "CHECK VAL     $12.50")
            Form.DitchCurrency.Checked = True
            ' Hiding "$" leaves the price right-aligned, with a space in its place.
            expect("       CURRENT CHECK TOTAL      $12.50", "CHECK VAL      12.50")

            Dim datagram As String = ""
            ' Reads every waiting datagram and keeps the last, whose four 20-character slots hold
            ' the last four DVR lines in order.
            WaitFor(Function()
                        Do While listener.Available > 0
                            datagram = Encoding.ASCII.GetString(listener.Receive(Nothing))
                        Loop
                        Return datagram.EndsWith("CHECK VAL      12.50" & vbCrLf)
                    End Function)
            Assert.Equal("TILL1" & "1 CHEESE BURGER 5.99" & "1 CHEESE BURGER DELU" & "CHECK VAL     $12.50" & "CHECK VAL      12.50" & vbCrLf, datagram)
            Assert.DoesNotContain("Till Disconnection", Form.LiveData.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExitStopsMonitoringAndClosesTheWindow()
        Start("DEMO")
        StartMonitoring()
        'Closing the window while monitoring only minimises it
        Form.Close()
        Assert.False(Form.IsDisposed)
        WaitFor(Function() Form.WindowState = FormWindowState.Minimized)
        Form.Cancel.PerformClick()
        Assert.True(Form.IsDisposed)
        Assert.False(Monitor().IsAlive)
    End Sub
End Class
