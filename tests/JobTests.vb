' One test a job of the monitor, through a shown MainForm and its own buttons, menus and dialogs.
Public Class JobTests

    ''' <summary>
    ''' Each shared packet is a full marker, body and end block from Harness.Packet, timed apart so
    ''' that list order can be checked; the direction flag chooses between "Sending Packet" and
    ''' "Data Received".
    ''' </summary>
    Shared ReadOnly Register As String = Packet("12:00:01.100", True, "REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER")
    Shared ReadOnly Unauthorized As String = Packet("12:00:01.200", False, "SIP/2.0 401 Unauthorized", "CSeq: 1 REGISTER")
    Shared ReadOnly Invite As String = Packet("12:00:02.100", True, "INVITE sip:bob@example.test SIP/2.0", "CSeq: 2 INVITE")
    Shared ReadOnly Ok As String = Packet("12:00:02.200", False, "SIP/2.0 200 OK", "CSeq: 2 INVITE")
    Shared ReadOnly Bye As String = Packet("12:00:03.100", True, "BYE sip:bob@example.test SIP/2.0", "CSeq: 3 BYE")
    ''' <summary>
    ''' Rows joins a row's subitems with "|", so each expected row reads time, first body line,
    ''' direction and the peer taken from the marker line. Register, for example, is sent at
    ''' 12:00:01.100 and so becomes RegisterRow.
    ''' </summary>
    Const RegisterRow As String = "12:00:01.100|REGISTER sip:example.test SIP/2.0|Outgoing|peer.test:5061"
    Const UnauthorizedRow As String = "12:00:01.200|SIP/2.0 401 Unauthorized|Incoming|peer.test:5061"
    Const InviteRow As String = "12:00:02.100|INVITE sip:bob@example.test SIP/2.0|Outgoing|peer.test:5061"
    Const ByeRow As String = "12:00:03.100|BYE sip:bob@example.test SIP/2.0|Outgoing|peer.test:5061"

    <Fact>
    Public Sub StartTakesTheSavedPrefixAndItsTracingKey()
        Dim folder As String = NewLogFolder()
        ' Start writes the rtcdll tracing key and saves "rtcdll" as the prefix, so the watcher
        ' should look in that folder for rtcdll*.log with the LCAPI format unchecked.
        Using form As MainForm = Start(folder, prefix:="rtcdll")
            Assert.False(form.mnuLCAPIFormat.Checked)
            Assert.Equal(folder, form.m_fsw.Path)
            Assert.Equal("rtcdll*.log", form.m_fsw.Filter)
        End Using
        ' A Nothing prefix deletes the saved value while Start still points the lcapi key at the
        ' folder, and the form is expected to fall back to lcapi and check the menu.
        Using form As MainForm = Start(folder, prefix:=Nothing)
            Assert.True(form.mnuLCAPIFormat.Checked)
            Assert.Equal("lcapi*.log", form.m_fsw.Filter)
        End Using
    End Sub

    <Fact>
    Public Sub ParseListsEveryLogThenOnlyWhatWasAppended()
        Dim folder As String = NewLogFolder()
        ' With the default of two files, logs 0 and 1 each hold one packet, and the first parse
        ' lists both in that order.
        AddToLog(folder, 0, Register)
        AddToLog(folder, 1, Unauthorized)
        Using form As MainForm = Start(folder)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({RegisterRow, UnauthorizedRow}, Rows(form))
            Assert.Equal(Body("REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER"), form.txtDetails.Text)

            ' Only the appended Invite is listed on the second parse, so each parse replaces the
            ' list with what it has newly read rather than adding to it.
            AddToLog(folder, 1, Invite)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({InviteRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub SeekSkipsWhatIsAlreadyInTheNewestLog()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Invite, Ok)
        ' A max of one file means that only lcapi0.log is in play.
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.btnSeekPosition.PerformClick()
            ' The test expects Seek to disable its own button once it has been used.
            Assert.False(form.btnSeekPosition.Enabled)

            AddToLog(folder, 0, Bye)
            form.btnParseIncremental.PerformClick()
            ' Invite and Ok were read before the seek, so only the appended Bye may show.
            Assert.Equal({ByeRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub FindNextStepsFromTheFirstPacketThroughTheMatchesWithoutWrapping()
        Dim folder As String = NewLogFolder()
        ' "register" is in Register's request line and in the CSeq line of Unauthorized but not in
        ' Invite, so rows 0 and 1 match. The lower-case search text expects the match to ignore
        ' case.
        AddToLog(folder, 0, Register, Unauthorized, Invite)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.btnFind.PerformClick()
            form.m_FindDialog.txtStringToSearch.Text = "register"

            form.lvwHeaders.Items(0).Selected = True
            ' With row 0 already selected, the first Find is expected to leave row 0 selected.
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({0}, Selected(form))
            ' With nothing selected, Find is expected to start from the first packet and so land
            ' on row 0 again.
            form.lvwHeaders.SelectedItems.Clear()
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({0}, Selected(form))
            Assert.Equal(Body("REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER"), form.txtDetails.Text)
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({1}, Selected(form))
            ' Row 1 is the last match, so a further Find keeps it selected instead of wrapping
            ' back to row 0.
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({1}, Selected(form))
        End Using
    End Sub

    <Fact>
    Public Sub SelectingARowShowsItsBody()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register, Unauthorized)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.lvwHeaders.Items(1).Selected = True
            ' The log lines end in vbLf, but Body joins with vbNewLine, so the details box is
            ' expected to hold CRLF line ends.
            Assert.Equal(Body("SIP/2.0 401 Unauthorized", "CSeq: 1 REGISTER"), form.txtDetails.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpenFileListsThatFileAndNamesItInTheTitle()
        ' The capture sits in a folder of its own, apart from the watched logs, so every row
        ' listed must come from the opened file.
        Dim fileName As String = Path.Combine(NewLogFolder(), "capture.log")
        File.WriteAllText(fileName, Register & Unauthorized)
        Using form As MainForm = Start(NewLogFolder())
            ' OpenFile types the path into the dialog's empty combo box and presses Open.
            OpenFile(form, fileName)
            Assert.Equal({RegisterRow, UnauthorizedRow}, Rows(form))
            Assert.Equal(Body("REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER"), form.txtDetails.Text)
            Assert.Equal("RTC Packet Monitor (" & fileName & ")", form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CloseFileGoesBackToTheNumberedLogs()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Invite)
        Dim fileName As String = Path.Combine(NewLogFolder(), "capture.log")
        File.WriteAllText(fileName, Register)
        Using form As MainForm = Start(folder, 1)
            OpenFile(form, fileName)
            ' Closing the file drops the path from the title, and the next parse reads numbered
            ' log 0, which yields Invite and not the capture's Register.
            form.btnCloseFile.PerformClick()
            Assert.Equal("RTC Packet Monitor", form.Text)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({InviteRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub FilterKeepsOnlyMatchingPacketsAlsoAmongThoseReadLater()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register, Unauthorized, Invite)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            FilterOn(form, "register")
            ' Unauthorized passes the filter through its "CSeq: 1 REGISTER" line.
            Assert.Equal({RegisterRow, UnauthorizedRow}, Rows(form))
            Assert.Equal("Filtered on : {register}", form.statusBar.Text)
            Assert.True(form.btnRemoveFilter.Enabled)

            ' Ok carries "CSeq: 2 INVITE" and so fails the filter, while the second Unauthorized
            ' passes. The filter therefore still applies to packets read after it was set.
            AddToLog(folder, 0, Ok, Unauthorized)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({UnauthorizedRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveFilterRereadsAllPackets()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register, Invite)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            FilterOn(form, "INVITE")
            ' Removing the filter is expected to list both packets again, reset the status to
            ' Ready and disable its own button.
            form.btnRemoveFilter.PerformClick()
            Assert.Equal({RegisterRow, InviteRow}, Rows(form))
            Assert.Equal("Ready", form.statusBar.Text)
            Assert.False(form.btnRemoveFilter.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AutoRefreshListsAppendedPacketsByItself()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register)
        ' With this set, any touch of a control from another thread throws, so the background
        ' refresh must reach the list on the UI thread for the test to pass.
        Control.CheckForIllegalCrossThreadCalls = True
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.mnuAutoRefresh.PerformClick()
            Assert.False(form.btnParseIncremental.Enabled)

            AddToLog(folder, 0, Invite)
            ' WaitFor pumps messages for up to ten seconds. Unlike a manual parse, the refresh
            ' keeps Register and adds Invite, selecting the newest row.
            Assert.True(WaitFor(Function() Selected(form).SequenceEqual({1})))
            Assert.Equal({RegisterRow, InviteRow}, Rows(form))
            form.mnuAutoRefresh.PerformClick()
            Assert.True(form.btnParseIncremental.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AutoRefreshPassWithAnEmptyListKeepsTheStatus()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            ' BYE matches neither Register nor Invite, so the refresh pass reads Invite and ends
            ' with an empty list.
            FilterOn(form, "BYE")
            form.mnuAutoRefresh.PerformClick()

            AddToLog(folder, 0, Invite)
            ' The read position reaching the log's length shows that the appended Invite has been
            ' consumed.
            Assert.True(WaitFor(Function() form.m_fstream.Position = New FileInfo(LogFile(folder, 0)).Length))
            Assert.Empty(Rows(form))
            Assert.Equal("Filtered on : {BYE}", form.statusBar.Text)
        End Using
    End Sub

    <Fact>
    Public Sub LcapiFormatIsSavedWhenTheWindowExits()
        ' There is no Using here because Exit disposes the form itself. Start saves "lcapi", so
        ' unchecking the menu should make "rtcdll" the value written on exit.
        Dim form As MainForm = Start(NewLogFolder())
        ' The click opens a modal box titled "RTCMon", which Answering closes with OK.
        Assert.Equal("RTCMon", Answering(Sub(box) Press(box, "OK"), AddressOf form.mnuLCAPIFormat.PerformClick))
        Assert.False(form.mnuLCAPIFormat.Checked)
        form.mnuExit.PerformClick()
        Assert.True(form.IsDisposed)
        Assert.Equal("rtcdll", Registry.CurrentUser.OpenSubKey("Software\Microsoft\RTCMon").GetValue("LogfilePreFix"))
    End Sub

    <Fact>
    Public Sub ExceptionsShowsTheFailuresCaughtSoFar()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            ' Once log 0 is deleted, the second parse fails, and the exceptions dialog is expected
            ' to open; it is closed here so that the menu has to reopen it.
            File.Delete(LogFile(folder, 0))
            form.btnParseIncremental.PerformClick()
            form.m_ExDialog.Close()

            form.mnuViewDebugSpew.PerformClick()
            Assert.True(form.m_ExDialog.Visible)
            Assert.Contains("FileNotFoundException", form.m_ExDialog.txtDebugOutput.Text)
            ' The dialog's text is expected to contain a run of 116 plus signs as well as the
            ' exception name.
            Assert.Contains(New String("+"c, 116), form.m_ExDialog.txtDebugOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReaderFollowsTheLogFormat()
        Dim folder As String = NewLogFolder()
        ' Junk lines and a marker with nothing before "INFO" give no row. The blank line after
        ' b.test's marker is left out of its body. The c.test block ends at the next marker rather
        ' than at an end line, and d.test ends at the end of the file.
        File.WriteAllText(LogFile(folder, 0), String.Join(vbLf,
            "junk before the packets",
            "INFO  :: Sending Packet - column0.test",
            "12:00:01.100 1 2 OE INFO  :: Sending Packet - a.test",
            "12:00:01.100 1 2 OE INFO  :: OPTIONS sip:a.test SIP/2.0",
            "CSeq: 1 OPTIONS",
            "12:00:01.101 1 2 OE INFO  :: End of Sending Packet - a.test",
            "junk between the packets",
            "12:00:02.100 1 2 OE INFO  :: Data Received - b.test",
            "",
            "SIP/2.0 200 OK",
            "12:00:02.101 1 2 OE INFO  :: End of Data Received - b.test",
            "12:00:03.100 1 2 OE INFO  :: Sending Packet - c.test",
            "KEEPALIVE",
            "  ==== WHITESPACE SENT ====",
            "12:00:04.100 1 2 OE INFO  :: Sending Packet - d.test",
            "BYE sip:d.test SIP/2.0",
            "CSeq: 9 BYE"))
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({"12:00:01.100|OPTIONS sip:a.test SIP/2.0|Outgoing|a.test",
                          "12:00:02.100|SIP/2.0 200 OK|Incoming|b.test",
                          "12:00:03.100|KEEPALIVE|Outgoing|c.test",
                          "12:00:04.100|BYE sip:d.test SIP/2.0|Outgoing|d.test"}, Rows(form))
            ' The bodies kept in m_qSipPackets follow list order; the whitespace line stays in
            ' c.test's body while only KEEPALIVE appears in its row.
            Assert.Equal({Body("OPTIONS sip:a.test SIP/2.0", "CSeq: 1 OPTIONS"), Body("SIP/2.0 200 OK"),
                          Body("KEEPALIVE", "  ==== WHITESPACE SENT ===="), Body("BYE sip:d.test SIP/2.0", "CSeq: 9 BYE")},
                         form.m_qSipPackets.Cast(Of MainForm.SipPacket)().Select(Function(p) p.szBody))
        End Using
    End Sub

    <Fact>
    Public Sub RotatedLogIsReportedAndTheNewestFileRead()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register)
        Using form As MainForm = Start(folder)
            form.btnParseIncremental.PerformClick()
            ' Log 0 is rewritten with another packet and log 1 gains Bye.
            File.WriteAllText(LogFile(folder, 0), Invite)
            AddToLog(folder, 1, Bye)
            ' The next parse reports the change in a modal "RTCMon" box and then lists only Bye
            ' from the newest file, log 1.
            Assert.Equal("RTCMon", Answering(Sub(box) Press(box, "OK"), AddressOf form.btnParseIncremental.PerformClick))
            Assert.Equal({ByeRow}, Rows(form))
        End Using
    End Sub

End Class
