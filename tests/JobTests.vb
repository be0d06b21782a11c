' One test a job of the monitor, through a shown MainForm and its own buttons, menus and dialogs.
Public Class JobTests

    Shared ReadOnly Register As String = Packet("12:00:01.100", True, "REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER")
    Shared ReadOnly Unauthorized As String = Packet("12:00:01.200", False, "SIP/2.0 401 Unauthorized", "CSeq: 1 REGISTER")
    Shared ReadOnly Invite As String = Packet("12:00:02.100", True, "INVITE sip:bob@example.test SIP/2.0", "CSeq: 2 INVITE")
    Shared ReadOnly Ok As String = Packet("12:00:02.200", False, "SIP/2.0 200 OK", "CSeq: 2 INVITE")
    Shared ReadOnly Bye As String = Packet("12:00:03.100", True, "BYE sip:bob@example.test SIP/2.0", "CSeq: 3 BYE")
    Const RegisterRow As String = "12:00:01.100|REGISTER sip:example.test SIP/2.0|Outgoing|peer.test:5061"
    Const UnauthorizedRow As String = "12:00:01.200|SIP/2.0 401 Unauthorized|Incoming|peer.test:5061"
    Const InviteRow As String = "12:00:02.100|INVITE sip:bob@example.test SIP/2.0|Outgoing|peer.test:5061"
    Const ByeRow As String = "12:00:03.100|BYE sip:bob@example.test SIP/2.0|Outgoing|peer.test:5061"

    <Fact>
    Public Sub StartTakesTheSavedPrefixAndItsTracingKey()
        Dim folder As String = NewLogFolder()
        Using form As MainForm = Start(folder, prefix:="rtcdll")
            Assert.False(form.mnuLCAPIFormat.Checked)
            Assert.Equal(folder, form.m_fsw.Path)
            Assert.Equal("rtcdll*.log", form.m_fsw.Filter)
        End Using
        Using form As MainForm = Start(folder, prefix:=Nothing)
            Assert.True(form.mnuLCAPIFormat.Checked)
            Assert.Equal("lcapi*.log", form.m_fsw.Filter)
        End Using
    End Sub

    <Fact>
    Public Sub ParseListsEveryLogThenOnlyWhatWasAppended()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register)
        AddToLog(folder, 1, Unauthorized)
        Using form As MainForm = Start(folder)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({RegisterRow, UnauthorizedRow}, Rows(form))
            Assert.Equal(Body("REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER"), form.txtDetails.Text)

            AddToLog(folder, 1, Invite)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({InviteRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub SeekSkipsWhatIsAlreadyInTheNewestLog()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Invite, Ok)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.btnSeekPosition.PerformClick()
            Assert.False(form.btnSeekPosition.Enabled)

            AddToLog(folder, 0, Bye)
            form.btnParseIncremental.PerformClick()
            Assert.Equal({ByeRow}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub FindNextStepsFromTheFirstPacketThroughTheMatchesWithoutWrapping()
        Dim folder As String = NewLogFolder()
        AddToLog(folder, 0, Register, Unauthorized, Invite)
        Using form As MainForm = Start(folder, 1)
            form.btnParseIncremental.PerformClick()
            form.btnFind.PerformClick()
            form.m_FindDialog.txtStringToSearch.Text = "register"

            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({0}, Selected(form))
            Assert.Equal(Body("REGISTER sip:example.test SIP/2.0", "CSeq: 1 REGISTER"), form.txtDetails.Text)
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({1}, Selected(form))
            form.m_FindDialog.btnFind.PerformClick()
            Assert.Equal({1}, Selected(form))
        End Using
    End Sub

End Class
