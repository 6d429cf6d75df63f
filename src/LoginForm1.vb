Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class LoginForm1
    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private BackgroundProcess As Thread = Nothing

    'Delegate to set Text on form
    Delegate Sub SetCallback(ByVal [text] As String)

    ''' <summary>
    ''' Starts the worker only when the licence label reads as valid. The button text is left
    ''' unchanged here, because monitoring itself switches the button to its stop caption once it
    ''' runs.
    ''' </summary>
    Sub Monitor_START(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Call monitoring and Connection method.
        If ValidLicence.Text = "VALID LICENCE" Then
            BackgroundProcess = New Thread(New ThreadStart(AddressOf monitoring))
            BackgroundProcess.Start()
        End If
    End Sub

    'Finish Monitor process - terminate the thread
    Private Function Monitor_FINISH()
        ' The button caption acts as the running flag: "&Start Monitor" means no worker is active.
        ' Otherwise apprunning is set to 2, which ends the loops in monitoring and Connect, and
        ' then the thread is aborted. The DoEvents wait is needed because the worker's SetText and
        ' SetTextBTN calls use Invoke, which blocks until the UI thread runs them. Waiting on
        ' IsAlive without pumping messages could hang both threads.
        If OK.Text = "&Start Monitor" Then
        Else
            apprunning = 2
            BackgroundProcess.[Abort]()
            Do While BackgroundProcess.IsAlive : Application.DoEvents() : Loop
        End If

        ' Resets the caption and sets apprunning back to 1, so the next thread started by OK_Click
        ' or Monitor_START enters its loops.
        OK.Text = "&Start Monitor"
        apprunning = 1
    End Function

    'Set LiveData box
    Private Sub SetText(ByVal [text] As String)
        ' Any control on the form reports the same owning thread, so OK is used to decide whether
        ' to marshal. Invoke is synchronous, so the worker waits until the text is appended.
        If OK.InvokeRequired Then
            Dim d As New SetCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {[text]})
        Else

            Dim nLines() As String = LiveData.Lines
            ' Keeps the log bounded. Once Lines has more than 101 elements, it is rebuilt from
            ' elements 1 to upper-1, dropping the oldest line and the final element. Example:
            ' upper bound 101 keeps elements 1..100, then the new text is appended.
            If nLines.GetUpperBound(0) > 100 Then
                LiveData.Text = ""
                For j As Integer = 1 To nLines.GetUpperBound(0) - 1
                    LiveData.Text = LiveData.Text & nLines(j) & vbNewLine
                Next
            End If

            LiveData.Text = LiveData.Text & [text]
            ' Moving the caret to the end and scrolling keeps the newest journal line visible.
            LiveData.SelectionStart = LiveData.Text.Length
            LiveData.ScrollToCaret()

        End If
    End Sub
    ''' <summary>
    ''' Same marshalling as SetText, but DVRTXT is kept as a short rolling window that SendEvent
    ''' reads back to build each datagram.
    ''' </summary>
    Private Sub SetDVR(ByVal [text] As String)
        If OK.InvokeRequired Then
            Dim d As New SetCallback(AddressOf SetDVR)
            Me.Invoke(d, New Object() {[text]})
        Else

            Dim nLines() As String = DVRTXT.Lines
            ' With upper bound 4 (five elements), elements 1..3 are kept and the new line is
            ' appended. This caps how many 20-character blocks the UDP packet carries.
            If nLines.GetUpperBound(0) > 3 Then
                DVRTXT.Text = ""
                For j As Integer = 1 To nLines.GetUpperBound(0) - 1
                    DVRTXT.Text = DVRTXT.Text & nLines(j) & vbNewLine
                Next
            End If

            DVRTXT.Text = DVRTXT.Text & [text]
        End If
    End Sub

    ''' <summary>
    ''' The caption set here is read by Monitor_FINISH, OK_Click and the FormClosing handler as the
    ''' running state.
    ''' </summary>
    Private Sub SetTextBTN(ByVal [text] As String)
        If OK.InvokeRequired Then
            Dim d As New SetCallback(AddressOf SetTextBTN)
            Me.Invoke(d, New Object() {[text]})
        Else
            OK.Text = [text]
        End If
    End Sub
    Delegate Function setCallback2(ByVal [text] As String) As String
    ''' <summary>
    ''' Off the UI thread, this blocks until the UI thread has run it, but the Invoke result is not
    ''' passed back to the caller. monitoring ignores the return value.
    ''' </summary>
    Private Function GetTextBTN(ByVal [text] As String) As String
        If OK.InvokeRequired Then
            Dim d As New setCallback2(AddressOf GetTextBTN)
            Me.Invoke(d, New Object() {[text]})
        Else
            Return OK.Text
        End If
    End Function

    ''' <summary>
    ''' Checks the licence against the terminal before deciding whether to auto-start. If either DVR
    ''' field is empty, Exit Sub also skips minimising, so the form stays visible for setup.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        Call Check_Licences(True)

        'Don't want to show form on startup - minimised in taskbar instead
        If ValidLicence.Text = "VALID LICENCE" Then
            If DVR_IP.Text = "" Then Exit Sub
            If DVR_Port.Text = "" Then Exit Sub
            If OK.Text = "&Start Monitor" Then
                BackgroundProcess = New Thread(New ThreadStart(AddressOf monitoring))
                BackgroundProcess.Start()
            End If

            Me.WindowState = FormWindowState.Minimized
        End If

    End Sub
    Dim WithEvents backgroundWorker As Thread = Nothing
    ''' <summary>
    ''' Untyped field shared by the UI thread and the worker. 1 means keep running; Monitor_FINISH
    ''' sets 2, a password rejection in Connect sets 3, and Cancel sets 0. Any value other than 1
    ''' ends the loops in monitoring and Connect.
    ''' </summary>
    Dim apprunning = 1
    ''' <summary>
    ''' Runs on BackgroundProcess. Each Connect call blocks while the terminal keeps the journal
    ''' connection open, and returns when the peer closes, an error occurs, or apprunning changes.
    ''' The loop then reconnects with a 3.6 second pause on each side of the call.
    ''' </summary>
    Private Sub monitoring()
        'Show message on EPOS and connect
        SetTextBTN("&Stop Monitoring")
        Connect(EPOS_IP.Text, "data.xml?<GETJOURNAL>" & ControlChars.Lf & ControlChars.Cr)
        GetTextBTN("")

        'Monitor until stop signal
        While apprunning = 1
            ' The flag is rechecked before each sleep, so a stop signal set during Connect does
            ' not add an extra 3.6 second wait.
            If apprunning = 1 Then Thread.Sleep(3600)
            Connect(EPOS_IP.Text, "data.xml?<GETJOURNAL>" & ControlChars.Lf & ControlChars.Cr)
            If apprunning = 1 Then Thread.Sleep(3600)
        End While
    End Sub
    ''' <summary>
    ''' Opens TCP port 5559 and first sends either the password command or, when no password is set,
    ''' the request itself. It then reads the reply stream, splits it on LF and forwards long lines
    ''' to the live log and the DVR.
    ''' </summary>
    Private Sub Connect(ByVal server As [String], ByVal message As [String])
        Dim port As Int32 = 5559
        Dim stream As NetworkStream = Nothing
        Try

            ' passent True means the request goes out directly, with no password handshake.
            Dim passent As Boolean = False
            If TillPass.Text = "" Then passent = True
            Dim client As New TcpClient(server, port)
            Dim data As [Byte]()
            If passent = False Then
                ' The password command ends with CR only, unlike the journal request built in
                ' monitoring, which ends with LF then CR.
                Dim passmess As String = "data.xml?<SETPASSWORD>" + TillPass.Text + "<SETPASSWORD>" & ControlChars.Cr
                data = Encoding.ASCII.GetBytes(passmess)
            Else
                data = Encoding.ASCII.GetBytes(message)
            End If

            Try
                ' Get a stream object for reading and writing
                stream = client.GetStream()

                ' Send the message to the connected TcpServer.
                stream.Write(data, 0, data.Length)

                ' Receive the TcpServer.response.
                ' Buffer to store the response bytes.
                data = New [Byte](256) {}
                Dim responseData As [String] = [String].Empty
                ' Aggregate the response 'til a terminator is found.
                While (apprunning = 1)
                    ' Read blocks until data arrives. A return of 0 means the peer closed the
                    ' connection; the loop then exits and Finally closes both objects.
                    Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                    If bytes = 0 Then Exit While
                    ' The text is decoded with the system ANSI code page and accumulated, so a
                    ' line split across two reads is joined before it is parsed.
                    responseData = responseData & System.Text.Encoding.Default.GetString(data, 0, bytes)
                    responseData = responseData.Replace("œ", "£")

                    ' Find the first occurence of the terminator.
                    Dim index As Integer = responseData.IndexOf(ControlChars.Lf)

                    ' With no LF yet, index equals the length, so the inner loop is skipped and
                    ' the partial line waits for the next read.
                    If index < 0 Then
                        index = responseData.Length()
                    End If

                    ' Each pass removes one complete line. Example: buffer "ABC" CR LF "DE" gives
                    ' index 4 and tmpresp "ABC" once CR is removed, leaving "DE". The new index is
                    ' 2, which equals the length, so the loop ends and "DE" waits for more data.
                    Do While index < responseData.Length()

                        Dim tmpresp As [String] = responseData.Substring(0, index)

                        responseData = responseData.Substring(index + 1)

                        tmpresp = tmpresp.Replace(ControlChars.Cr, "")


                        ' The password was accepted, so the real request is now sent. The buffer
                        ' is replaced, not appended to, with one fresh read, and index is
                        ' recomputed for the same inner loop.
                        If (tmpresp.Contains("<RESPONSE>OK</RESPONSE>")) Then
                            data = Encoding.ASCII.GetBytes(message)
                            passent = True
                            stream.Write(data, 0, data.Length)

                            data = New [Byte](256) {}

                            bytes = stream.Read(data, 0, data.Length)
                            responseData = System.Text.Encoding.Default.GetString(data, 0, bytes)
                            responseData = responseData.Replace("œ", "£")
                            index = responseData.IndexOf(ControlChars.Lf)

                            If index < 0 Then
                                index = responseData.Length()
                            End If
                        Else
                            ' Setting apprunning to 3 ends this read loop and the monitoring loop.
                            ' The message box is shown on the worker thread, which stays blocked
                            ' until the box is dismissed.
                            If tmpresp.Contains("<FAILEDERROR error=""EPASSWORD"">") Then
                                apprunning = 3
                                SetText("ICR Terminal Requires a password." & vbNewLine)
                                MsgBox("ICR Terminal requires a password. Please enter correct password in password box", MsgBoxStyle.Critical, "Password Error on EPOS Terminal")
                                Exit Do
                            Else
                                ' Lines of 20 characters or fewer are neither logged nor sent to
                                ' the DVR.
                                If tmpresp.Length() > 20 Then
                                    SetText(tmpresp & ControlChars.Cr & ControlChars.Lf)
                                    If DVR_IP.Text <> "" AndAlso DVR_Port.Text <> "" Then
                                        ' Convert.ToInt32 throws FormatException for a non-numeric
                                        ' port. That exception is not caught by the inner
                                        ' handlers, so it reaches the outer catch-all.
                                        SendEvent(tmpresp, DVR_IP.Text, Convert.ToInt32(DVR_Port.Text), TraceBox4.Text)
                                    End If
                                End If

                                index = responseData.IndexOf(ControlChars.Lf)

                                If index < 0 Then
                                    index = responseData.Length()
                                End If
                            End If
                        End If

                    Loop
                End While

            Catch e As ArgumentNullException
                ' Only these two exception types report "Connection Lost". A socket failure during
                ' Read or Write surfaces from NetworkStream as IOException, which passes through
                ' Finally to the outer handler.
                SetText("Connection Lost" & ControlChars.Cr & ControlChars.Lf)
            Catch e As SocketException
                SetText("Connection Lost" & ControlChars.Cr & ControlChars.Lf)
            Finally
                ' Close the connection.
                stream.Close()
                client.Close()
            End Try

        Catch e As Exception
            ' Also catches a failure in the TcpClient constructor, such as an unreachable host,
            ' before any stream exists.
            SetText("Till Disconnection - Probably Turned OFF" & ControlChars.Cr & ControlChars.Lf)
        End Try

    End Sub
    ''' <summary>
    ''' Reshapes one journal line to fit a 20-character display field and appends it to the DVRTXT
    ''' window. It then sends the window as one UDP datagram, starting with ident followed by
    ''' 20-character blocks. Nothing is returned.
    ''' </summary>
    Private Function SendEvent(ByVal mydata As String, ByVal ipaddress As String, ByVal port As Integer, ByVal ident As String)

        Dim DVRDATA As String = StripENDspace(mydata)

        ' Removes every occurrence of the symbol, but only when the box is ticked and a symbol is
        ' set.
        If DitchCurrency.Checked = True AndAlso CurrSymbol.Text <> "" Then
            DVRDATA = DVRDATA.Replace(CurrSymbol.Text, "")
        End If

        If DVRDATA.Length > 20 Then

            ' Applies only when the day name starts the line. The day and months are shortened,
            ' then the last token is removed. The new last token is taken out and right-aligned to
            ' 20 characters, so the final token is dropped. Example: "MONDAY AA BB CC" gives "MON
            ' AA" plus 12 spaces plus "BB". Replace removes every occurrence of each token, not
            ' just the last one.
            If DVRDATA.IndexOf("MONDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("MONDAY", "MON")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("TUESDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("TUESDAY", "TUE")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("WEDNESDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("WEDNESDAY", "WED")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("THURSDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("THURSDAY", "THU")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("FRIDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("FRIDAY", "FRI")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("SATURDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("SATURDAY", "SAT")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If
            If DVRDATA.IndexOf("SUNDAY") = 0 Then
                DVRDATA = DVRDATA.Replace("SUNDAY", "SUN")
                DVRDATA = StripMonth(DVRDATA)
                Dim rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = DVRDATA.Replace(rem1, "")
                rem1 = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDjoin(StripENDspace(DVRDATA.Replace(rem1, "")), rem1)
            End If

            'Strip unwanted text and make const length
            If DVRDATA.IndexOf("SALE FINALISED") = 0 Then
                DVRDATA = "SALE FINALISED"
            End If

            If DVRDATA.IndexOf("       CHECK PICKUP COUNT:") = 0 Then
                ' Keeps only the last token, right-aligned after the short label, so the result is
                ' 20 characters when the token fits.
                DVRDATA = StripENDjoin("CHECK COUNT", StripGETendchrs(DVRDATA))
            End If

            If DVRDATA.IndexOf("       CURRENT CHECK TOTAL") = 0 Then
                DVRDATA = StripENDjoin("CHECK VAL", StripGETendchrs(DVRDATA))
            End If

            If DVRDATA.IndexOf("MODE CHANGE,") = 0 Then
                ' Drops the first 13 characters: the 12 of "MODE CHANGE," plus the character after
                ' them.
                DVRDATA = DVRDATA.Substring(13)
            End If

            'Create Description and Price - decide which to dump if necessary
            If DVRDATA.Length > 20 Then

                Dim TXDESC, TXPRICE, LINECOMB As String
                DVRDATA = StripSTARTspace(DVRDATA)
                TXDESC = StripGETfirst(DVRDATA)
                TXPRICE = StripGETendchrs(DVRDATA)
                DVRDATA = StripENDspace(DVRDATA.Replace(TXPRICE, ""))
                ' Mid is 1-based, so TXDESC.Length + 1 starts just after the first word.
                DVRDATA = StripSTARTspace(Mid(DVRDATA, TXDESC.Length + 1))
                LINECOMB = StripENDjoin(TXDESC + " " + DVRDATA, TXPRICE)
                ' Only the middle text is shortened, one character at a time. When PriceFavours is
                ' ticked, the price is left out of the result. Otherwise the price stays
                ' right-aligned. Example: "1", "LONG ITEM NAME HERE X" and "3.50" with the box
                ' unticked trims the middle to 14 characters, giving "1 LONG ITEM NAME3.50". The
                ' loops also stop when the middle is empty, so the result can stay longer than 20.
                If LINECOMB.Length > 20 Then
                    If PriceFavours.Checked = True Then
                        LINECOMB = TXDESC + " " + DVRDATA
                        Do While LINECOMB.Length > 20 AndAlso DVRDATA <> ""
                            DVRDATA = DVRDATA.Substring(0, DVRDATA.Length - 1)
                            LINECOMB = TXDESC + " " + DVRDATA
                        Loop
                    Else
                        Do While LINECOMB.Length > 20 AndAlso DVRDATA <> ""
                            DVRDATA = DVRDATA.Substring(0, DVRDATA.Length - 1)
                            LINECOMB = StripENDjoin(TXDESC + " " + DVRDATA, TXPRICE)
                        Loop
                    End If
                End If

                DVRDATA = LINECOMB
            End If
        End If

        ' StripFIXLEN only pads, so a line longer than 20 characters passes through here
        ' unshortened.
        DVRDATA = StripFIXLEN(DVRDATA) & ControlChars.Cr & ControlChars.Lf
        SetDVR(DVRDATA)

        Dim tmp As String = ""
        Dim DVRarray() As String
        Dim DVRstring As String

        ' The loop stops before the last element of Lines, which is the empty remainder after the
        ' trailing CRLF. Each line is cut or padded to exactly 20 characters.
        DVRarray = DVRTXT.Lines
        DVRstring = ident
        Dim i As Integer
        For i = 0 To DVRarray.GetUpperBound(0) - 1
            tmp = DVRarray(i)
            If tmp.Length > 20 Then tmp = tmp.Substring(0, 20)
            DVRstring = DVRstring & StripFIXLEN(tmp)
        Next

        ' After the For loop, i holds the last index plus one, so blank 20-space blocks are added
        ' until there are at least four. Example: two lines leave i at 2, so two blank blocks are
        ' added.
        While i < 4
            DVRstring = DVRstring + "                    "
            i = i + 1
        End While
        DVRstring = DVRstring & vbCrLf
        ' The ASCII encoder replaces characters outside 0-127, such as "£", with "?".
        Dim DVRbytes() As [Byte] = System.Text.Encoding.ASCII.GetBytes(DVRstring)
        ' Each event is sent as a single datagram from a new client, and no reply is awaited.
        Dim UDP As New UdpClient(ipaddress, port)
        UDP.Send(DVRbytes, DVRbytes.Length)
        UDP.Close()

    End Function

    ''' <summary>
    ''' Returns the first word after leading spaces, the whole string if it has no space, or "" for
    ''' an empty string.
    ''' </summary>
    Public Shared Function StripGETfirst(ByVal str As String) As String
        str = StripSTARTspace(str)
        Dim tmpstr As String = ""
        For i As Integer = 0 To str.Length - 1
            If str.Substring(i, 1) = " " Then
                Exit For
            Else
                tmpstr = tmpstr & str.Substring(i, 1)
            End If
        Next
        StripGETfirst = tmpstr
    End Function

    ''' <summary>
    ''' Removes only space characters, not tabs. An empty string is returned unchanged.
    ''' </summary>
    Public Shared Function StripSTARTspace(ByVal str As String) As String
        Dim tmplength As Integer = str.Length()

        Do While tmplength > 0
            If str.Substring(0, 1) = " " Then
                str = str.Substring(1)
                tmplength = str.Length()
            Else
                tmplength = 0
            End If
        Loop


        StripSTARTspace = str

    End Function
    ''' <summary>
    ''' Mirror of StripSTARTspace for trailing spaces.
    ''' </summary>
    Public Shared Function StripENDspace(ByVal str As String) As String
        Dim tmplength As Integer = str.Length()

        Do While tmplength > 0
            If str.Substring(str.Length - 1) = " " Then
                str = str.Substring(0, str.Length - 1)
                tmplength = str.Length()
            Else
                tmplength = 0
            End If
        Loop
        StripENDspace = str

    End Function
    ''' <summary>
    ''' Returns the last space-delimited token after trailing spaces are ignored. Example: "TOTAL
    ''' 12.50  " gives "12.50". A string with no spaces is returned whole.
    ''' </summary>
    Public Shared Function StripGETendchrs(ByVal str As String) As String
        Dim tmp As String = ""

        str = StripENDspace(str)
        Dim tmplength As Integer = str.Length()

        Do While tmplength > 0
            If str.Substring(str.Length - 1) = " " Then
                tmplength = 0
            Else
                tmp = str.Substring(str.Length - 1) + tmp
                str = str.Substring(0, str.Length - 1)
                tmplength = str.Length()
            End If
        Loop

        StripGETendchrs = tmp

    End Function

    ''' <summary>
    ''' Pads str1 so str2 ends at column 20. Example: "ABC" and "1.00" give "ABC", 13 spaces, then
    ''' "1.00". If the two already total 20 or more, they are joined with no separator.
    ''' </summary>
    Public Shared Function StripENDjoin(ByVal str1 As String, ByVal str2 As String) As String
        While str1.Length + str2.Length < 20
            str1 = str1 & " "
        End While

        StripENDjoin = str1 + str2

    End Function

    ''' <summary>
    ''' Shortens month names wherever they appear, including inside other words. A name already
    ''' three letters long needs no entry.
    ''' </summary>
    Public Shared Function StripMonth(ByVal str As String) As String
        str = str.Replace("JANUARY", "JAN")
        str = str.Replace("FEBRUARY", "FEB")
        str = str.Replace("MARCH", "MAR")
        str = str.Replace("APRIL", "APR")
        str = str.Replace("JUNE", "JUN")
        str = str.Replace("JULY", "JUL")
        str = str.Replace("AUGUST", "AUG")
        str = str.Replace("SEPTEMBER", "SEP")
        str = str.Replace("OCTOBER", "OCT")
        str = str.Replace("NOVEMBER", "NOV")
        str = str.Replace("DECEMBER", "DEC")

        StripMonth = str

    End Function

    ''' <summary>
    ''' Pads to at least 20 characters and never truncates.
    ''' </summary>
    Public Shared Function StripFIXLEN(ByVal str As String) As String

        While str.Length < 20
            str = str & " "
        End While

        StripFIXLEN = str

    End Function
    ''' <summary>
    ''' Returns the UTF-16 little-endian bytes, two per character.
    ''' </summary>
    Public Shared Function UnicodeStringToBytes(ByVal str As String) As Array
        Dim byteResult() As Byte = System.Text.Encoding.Unicode.GetBytes(str)
        UnicodeStringToBytes = byteResult
    End Function

    ''' <summary>
    ''' Reads settings from a per-user registry key named after the licence number. For a missing
    ''' value, Registry.GetValue returns the "" default; for a missing key, it returns Nothing,
    ''' which MessageReceived turns into "". Each text or check change raises that control's change
    ''' handler, which calls Writelicence. If ValidLicence still reads as valid, the form's current
    ''' values, including ones not yet reloaded, are written back.
    ''' </summary>
    Private Function ReadLicence(ByVal licno As String)
        Dim verportion As String = "HKEY_CURRENT_USER\Software\MineDex\Licences\" + licno
        Dim tmpstr As String

        tmpstr = CStr(Registry.GetValue(verportion, "Serial", ""))
        MessageReceived(1, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "TillPass", ""))
        MessageReceived(2, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "DVRIP", ""))
        MessageReceived(3, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "DVRport", ""))
        MessageReceived(4, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "CurrSymbol", ""))
        MessageReceived(5, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "HideCurrency", ""))
        MessageReceived(6, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "PriceFavours", ""))
        MessageReceived(7, tmpstr)

        tmpstr = CStr(Registry.GetValue(verportion, "TraceBox4", ""))
        MessageReceived(15, tmpstr)
    End Function

    ''' <summary>
    ''' The serial is always saved. The other settings are saved only while the licence label reads
    ''' as valid. Booleans are stored via ToString as "True" or "False", the text that CBool reads
    ''' back.
    ''' </summary>
    Private Function Writelicence()
        Dim verportion As String = "HKEY_CURRENT_USER\Software\MineDex\Licences\" + ICR_Licence.Text
        Registry.SetValue(verportion, "Serial", SerialNo.Text)
        If ValidLicence.Text = "VALID LICENCE" Then
            Registry.SetValue(verportion, "TillPass", TillPass.Text)
            Registry.SetValue(verportion, "DVRIP", DVR_IP.Text)
            Registry.SetValue(verportion, "DVRport", DVR_Port.Text)
            Registry.SetValue(verportion, "TraceBox4", TraceBox4.Text)
            Registry.SetValue(verportion, "CurrSymbol", CurrSymbol.Text)
            Registry.SetValue(verportion, "HideCurrency", DitchCurrency.Checked)
            Registry.SetValue(verportion, "PriceFavours", PriceFavours.Checked)
        End If
    End Function

    ''' <summary>
    ''' Routes a value to a control by field code; codes not listed are ignored.
    ''' </summary>
    Public Sub MessageReceived(ByVal field As Integer, ByVal value As String)
        ' In VB a string compared with Nothing is also equal when it is "", so an empty value
        ' leaves both check boxes unticked rather than reaching CBool. Any text other than a
        ' Boolean form makes CBool throw.
        If value = Nothing Then value = ""
        Select Case field
            Case 1
                SerialNo.Text = value
            Case 2
                TillPass.Text = value
            Case 3
                DVR_IP.Text = value
            Case 4
                DVR_Port.Text = value
            Case 5
                CurrSymbol.Text = value
            Case 6
                If value = Nothing Then
                    DitchCurrency.Checked = False
                Else
                    DitchCurrency.Checked = CBool(value)
                End If
            Case 7
                If value = Nothing Then
                    PriceFavours.Checked = False
                Else
                    PriceFavours.Checked = CBool(value)
                End If
            Case 15
                TraceBox4.Text = value
            Case 20
                LiveData.Text = LiveData.Text + value
            Case 21
                ConnStatus.Text = value
            Case 22
                ValidLicence.Text = value
        End Select
    End Sub


    'Licence keys
    Private Sub Check_Licences(ByVal autocon As Boolean)
        ' Fetches the licence number from the terminal, then loads the stored settings for it.
        ' "DEMO" is treated as valid without checking the serial. Any other number must pass
        ' ValidateLic.
        ConnStatus.Text = "DISCONNECTED"

        ICR_Licence.Text = GetLicenceNo(EPOS_IP.Text, 5559)

        If ICR_Licence.Text = "DEMO" Then
            ConnStatus.Text = "READY"
            ReadLicence(ICR_Licence.Text)
            ValidLicence.Text = "VALID LICENCE"
            Exit Sub
        End If

        ReadLicence(ICR_Licence.Text)
        ValidLicence.Text = ValidateLic(Convert.ToString(ICR_Licence.Text), Convert.ToString(SerialNo.Text))
        If ValidLicence.Text = "VALID LICENCE" Then
            ConnStatus.Text = "READY"
        Else
            ConnStatus.Text = "INVALID EPOS"
        End If

    End Sub

    ''' <summary>
    ''' Sends a version request and extracts the text between the licence number tags, where 15 is
    ''' the length of the opening tag. If the reply lacks "VERSIONINFO", only the first chunk is
    ''' parsed.
    ''' </summary>
    Private Function GetLicenceNo(ByVal server As [String], ByVal port As Integer) As String
        Dim stream As NetworkStream = Nothing

        Try

            Dim client As New TcpClient(server, port)
            Dim data As [Byte]() = Encoding.ASCII.GetBytes("data.xml?<GETVERSIONINFO>" + vbCrLf)
            Dim licenceno As [String] = [String].Empty
            Try
                ' The value is in milliseconds and affects only writes. No read timeout is set, so
                ' Read waits until data arrives or the peer closes.
                client.SendTimeout = 5
                ' Get a stream object for reading and writing
                stream = client.GetStream()

                ' Send the request to the connected TcpServer.
                stream.Write(data, 0, data.Length)

                ' Receive the TcpServer.response.
                ' Buffer to store the response bytes.
                data = New [Byte](256) {}

                ' Get the first buffer from stream and keep reading until the licence number has arrived

                Dim bytes As Int32 = stream.Read(data, 0, data.Length)
                licenceno = Encoding.ASCII.GetString(data, 0, bytes)

                If licenceno.Contains("VERSIONINFO") Then
                    Do Until licenceno.Contains("/LICENCENUMBER>")
                        bytes = stream.Read(data, 0, data.Length)
                        licenceno = licenceno + System.Text.Encoding.ASCII.GetString(data, 0, bytes)
                    Loop
                End If
                Dim endmark1 As Integer = licenceno.IndexOf("</LICENCENUMBER>")
                ' When the closing tag is absent, Substring throws before assignment, so the inner
                ' catch leaves licenceno holding the text received so far.
                licenceno = licenceno.Substring(0, endmark1)
                licenceno = licenceno.Substring(licenceno.IndexOf("<LICENCENUMBER>") + 15)

            Catch e As Exception
                'do nothing...just close!
            End Try
            stream.Close()
            client.Close()
            GetLicenceNo = licenceno
            Exit Function

        Catch e As Exception
            ' Reached when the connection cannot be opened. The function then returns Nothing,
            ' which becomes "" when assigned to a text box.
            MsgBox("Invalid IP Address or Terminal is OFF??", MsgBoxStyle.Critical, "Unable to Connect with ICR Touch Terminal")
        End Try
    End Function

    ''' <summary>
    ''' Derives the expected serial from the licence number and compares it with the stored one. The
    ''' number is scaled in Decimal arithmetic. The integer part is padded to eight digits and the
    ''' fractional part is cut or zero-padded to four. The 12 digits are then reordered and
    ''' remapped. Convert.ToDecimal throws for non-numeric licence text.
    ''' </summary>
    Private Function ValidateLic(ByVal licenceno As String, ByVal serialno As String)
        If serialno = "" Then
            Return "BAD LICENCE KEY"
        End If
        Dim tmpLic As Decimal = Convert.ToDecimal(licenceno)
        tmpLic = tmpLic * 3617
        tmpLic = tmpLic / 2014
        Dim secondchars As String = Convert.ToString(Int(tmpLic))
        Dim firstchars As String = Convert.ToString(tmpLic)
        Dim tmpinteger As Int32

        ' A value with no decimal point contributes "0000" as its fractional part.
        If firstchars.IndexOf(".") > 0 Then
            tmpinteger = firstchars.IndexOf(".") + 1
            firstchars = firstchars.Substring(tmpinteger)
        Else
            firstchars = "0000"
        End If

        If firstchars.Length = 0 Then
            firstchars = "0000"
        ElseIf firstchars.Length = 1 Then
            firstchars = firstchars + "000"
        ElseIf firstchars.Length = 2 Then
            firstchars = firstchars + "00"
        ElseIf firstchars.Length = 3 Then
            firstchars = firstchars + "0"
        Else
            firstchars = firstchars.Substring(0, 4)
        End If

        While secondchars.Length < 8
            secondchars = "0" + secondchars
        End While

        ' Each of the eight integer digits and four fractional digits is used exactly once, giving
        ' a 12-character candidate.
        Dim calserialno As String = firstchars.Substring(3, 1) + secondchars.Substring(7, 1) + secondchars.Substring(1, 1) + firstchars.Substring(1, 1) + secondchars.Substring(3, 3) + firstchars.Substring(0, 1) + secondchars.Substring(2, 1) + secondchars.Substring(6, 1) + firstchars.Substring(2, 1) + secondchars.Substring(0, 1)

        ' The chained replacements run in order, so no digit is mapped twice. 3 becomes H before 6
        ' becomes 3, 6 becomes 3 before 1 becomes 6, and 4 becomes J before 2 becomes 4.
        calserialno = calserialno.Replace("0", "A")
        calserialno = calserialno.Replace("3", "H")
        calserialno = calserialno.Replace("6", "3")
        calserialno = calserialno.Replace("7", "M")
        calserialno = calserialno.Replace("8", "T")
        calserialno = calserialno.Replace("9", "C")
        calserialno = calserialno.Replace("1", "6")
        calserialno = calserialno.Replace("4", "J")
        calserialno = calserialno.Replace("5", "K")
        calserialno = calserialno.Replace("2", "4")

        If serialno = calserialno Then
            Return "VALID LICENCE"
        Else
            Return "BAD LICENCE KEY"
        End If

    End Function


    'Input handling
    Private Sub Key_Press(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    End Sub

    ''' <summary>
    ''' Setting Handled suppresses the typed character, so the serial box accepts input only when
    ''' the licence number is not "DEMO", not empty and at most seven characters long.
    ''' </summary>
    Private Sub Key_OnlyifLic(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If ICR_Licence.Text = "DEMO" Then
            e.Handled = True
            Exit Sub
        End If
        If ICR_Licence.Text.Length > 7 Then
            e.Handled = True
            Exit Sub
        End If
        If ICR_Licence.Text.Length = 0 Then
            e.Handled = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Uses the caption as the toggle. The licence is re-checked before each start, so a changed
    ''' terminal or serial is picked up.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        If OK.Text = "&Start Monitor" Then
            Call Check_Licences(True)
            If ValidLicence.Text = "VALID LICENCE" Then
                BackgroundProcess = New Thread(New ThreadStart(AddressOf monitoring))
                BackgroundProcess.Start()
            End If
        Else

            Call Monitor_FINISH()
        End If

    End Sub

    ''' <summary>
    ''' Monitor_FINISH resets the caption first, so the FormClosing handler lets this close proceed
    ''' instead of minimising.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Call Monitor_FINISH()
        apprunning = 0
        Me.Close()
    End Sub

    Private Sub UsernameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsernameLabel.Click

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Writelicence()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call Check_Licences(False)

    End Sub
    ''' <summary>
    ''' The first space-separated command-line argument becomes the terminal address. With no
    ''' arguments Split yields one empty element, so the address falls back to the loopback default.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        AddHandler ICR_Licence.KeyPress, AddressOf Key_Press
        AddHandler SerialNo.KeyPress, AddressOf Key_OnlyifLic
        ' Add any initialization after the InitializeComponent() call.
        Dim cmdLine As String
        cmdLine = Command()
        Dim argarray() As String = cmdLine.Split(New Char() {" "c})
        If argarray.Length > 0 Then
            EPOS_IP.Text = argarray(0)

        End If

        If EPOS_IP.Text = "" Then
            EPOS_IP.Text = "127.0.0.1"
        End If

        ' The byte array is pinned while AddMemoryFont reads it through a raw pointer, so the
        ' garbage collector cannot move it during the call.
        Dim bytFont() As Byte = My.Resources.Erika_Type
        Dim fontCol As New System.Drawing.Text.PrivateFontCollection
        Dim pinnedFont = System.Runtime.InteropServices.GCHandle.Alloc(bytFont, System.Runtime.InteropServices.GCHandleType.Pinned)
        fontCol.AddMemoryFont(System.Runtime.InteropServices.Marshal.UnsafeAddrOfPinnedArrayElement(bytFont, 0), bytFont.Length)
        Dim MyFont = New System.Drawing.Font(fontCol.Families(0), 9, FontStyle.Regular, GraphicsUnit.Point)
        pinnedFont.Free()

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVR_Port.TextChanged
        Writelicence()
    End Sub

    ''' <summary>
    ''' Saves the current fields, then re-checks the licence with them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Writelicence()
        Call Check_Licences(False)
    End Sub

    Private Sub TillPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TillPass.TextChanged
        Writelicence()
    End Sub

    Private Sub DVR_IP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVR_IP.TextChanged
        Writelicence()
    End Sub

    Private Sub TraceBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraceBox4.TextChanged
        Writelicence()
    End Sub

    Private Sub TraceDetail1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Writelicence()
    End Sub

    Private Sub TraceDetail2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Writelicence()
    End Sub

    Private Sub TraceDetail3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Writelicence()
    End Sub

    Private Sub TraceDetail4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Writelicence()
    End Sub

    Private Sub LoginForm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' While a worker is running, closing the window minimises it instead, so monitoring continues.
    ''' Only Cancel, which stops the worker first, lets the form close.
    ''' </summary>
    Private Sub LoginForm1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If apprunning = 1 AndAlso OK.Text <> "&Start Monitor" Then
            Me.WindowState = FormWindowState.Minimized
            e.Cancel = True
        End If
    End Sub

    Private Sub LiveData_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LiveData.TextChanged

    End Sub

    ''' <summary>
    ''' Each settings control change persists all settings at once through Writelicence.
    ''' </summary>
    Private Sub DitchCurrency_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DitchCurrency.CheckedChanged
        Writelicence()
    End Sub

    Private Sub CurrSymbol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrSymbol.TextChanged
        Writelicence()
    End Sub

    Private Sub PriceFavours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriceFavours.CheckedChanged
        Writelicence()
    End Sub
End Class
