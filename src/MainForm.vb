Option Explicit On 

Imports Microsoft.Win32

Public Class MainForm

#Region "Members"

    ' Flag to indicate whether or not the File is opened using the FileOpen dialog
    '  If that is the case, then all subsequent operation(s) on the file should be
    '  confined to the manually selected file (rather than assuming that the user
    '  would want to work on the most recent file, which is the normal case)
    Dim m_fileName As String
    Dim m_isOpenedManually As Boolean

    ' Public members
    Public Const SENDING_PACKET As String = "INFO  :: Sending Packet - "
    ''' <summary>
    ''' These markers are matched as substrings after column 0 of a line, including the two spaces
    ''' after INFO.
    ''' </summary>
    Public Const DATA_RECEIVED As String = "INFO  :: Data Received - "
    Public Const END_OF_SENDPACKET As String = "INFO  :: End of Sending Packet - "
    Public Const END_OF_RECVPACKET As String = "INFO  :: End of Data Received - "
    Public Const TITLE_BAR As String = "RTC Packet Monitor"

    Public m_szLogFilePrefix As String
    Public m_szFileDirectory As String
    Public m_lMaxFiles As Long
    Public m_pFileMarker As FileMarker
    Public m_fstream As System.IO.FileStream
    Public m_sreader As System.IO.StreamReader
    ''' <summary>
    ''' Packets in read order; list view row i always shows entry i.
    ''' </summary>
    Public m_qSipPackets As System.Collections.Queue
    Public m_Exception As System.Exception
    Public m_ExDialog As ExceptionDialog
    Public m_ToolTip As ToolTip
    Public m_fsw As System.IO.FileSystemWatcher
    Public m_fAutoRefresh As Boolean
    Public m_FindDialog As Find
    Public m_Filter As Filter
    Public m_szFilterBy As String
    Public m_IsFiltered As Boolean
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Complex Types "
    ' Complex type to store the SIP packet header contents
    Public Structure SipPacket
        ''' <summary>
        ''' fOutgoing is True for "Sending Packet" blocks. szDestination is the text after the
        ''' marker, and szTimeStamp the text before the first space of the marker line.
        ''' </summary>
        Public fOutgoing As Boolean
        Public szHeader As String
        Public szBody As String
        Public szDestination As String
        Public szTimeStamp As String
    End Structure

    ''' <summary>
    ''' Records which numbered log file was read last and its first line. A different first line at
    ''' that index means the file was replaced.
    ''' </summary>
    Public Structure FileMarker
        Dim lIndex As Long
        Dim szFirstLine As String
    End Structure
#End Region

#Region " Form Events "

    ' Form load handler - reads the registry for defaults and creates instances of various
    '						objects which we will be using to display information in this form
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Initialize
            m_qSipPackets = New System.Collections.Queue()
            m_pFileMarker = New FileMarker()

            ' Get the user's settings from the registry
            ReadSettingsFromRegistry()
            ' Must follow ReadSettingsFromRegistry, because the tracing key name and the watched
            ' file names depend on m_szLogFilePrefix.
            GetTracingInfoFromRegistry()

            ' Initialize
            m_ExDialog = New ExceptionDialog
            m_ToolTip = New System.Windows.Forms.ToolTip
            m_ToolTip.ShowAlways = True
            m_ToolTip.SetToolTip(btnParseIncremental, "Will incrementally parse the log file")
            m_ToolTip.SetToolTip(btnReadFromFile, "Will parse the sip packets from the specified file")
            m_ToolTip.SetToolTip(btnSeekPosition, "Re-positions the file marker to the end of the last log file")

            ' Check to see if autorefresh is enabled or not
            '  If autorefresh is enabled, then we will ideally have already parsed 
            '	the file (through the incremental strategy). We should look for
            '	and process *only the incremental changes*
            ' Start the open file watcher
            m_fsw = New System.IO.FileSystemWatcher
            m_fsw.Path = m_szFileDirectory
            m_fsw.NotifyFilter = System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.Size
            ' Matches the names built from the same prefix and index, for example prefix "lcapi"
            ' and index 2 give lcapi2.log.
            m_fsw.Filter = m_szLogFilePrefix & "*.log"
            ' Both appends (Changed) and newly created log files (Created) run an incremental
            ' pass on this form's thread. No events are raised until auto refresh turns them on.
            m_fsw.SynchronizingObject = Me
            AddHandler m_fsw.Changed, New System.IO.FileSystemEventHandler(AddressOf OnChanged)
            AddHandler m_fsw.Created, New System.IO.FileSystemEventHandler(AddressOf OnChanged)

            ' Initialize the filter and find dialogs
            m_FindDialog = New Find(Me)
            ' These are created last, so an exception earlier in this block leaves them unset.
            m_Filter = New Filter(Me)
        Catch e1 As Exception
            m_Exception = e1
            ViewDebugSpew()
        End Try
    End Sub

    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves only the log format choice; nothing else is written.
        WriteSettingsToRegistry()
    End Sub

    Private Sub OnChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        ' Reuses the button handler, so each file event runs the same incremental pass.
        btnParseIncremental_Click(source, e)
    End Sub

    ' Handler for selection changes in the list of packets
    Private Sub lvwHeaders_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwHeaders.SelectedIndexChanged
        On Error Resume Next

        Dim bFound As Boolean
        Dim lSelectedIndex As Integer = lvwHeaders.SelectedIndices.Item(0)
        ' Get the aggregated text for this SIP packet
        Dim packet As SipPacket
        Dim nextOne As System.Collections.IEnumerator
        Dim nCounter As Integer
        ' Row i of the list is entry i of the queue. Queue has no indexer, so the entry is reached
        ' by walking the enumerator.
        nextOne = m_qSipPackets.GetEnumerator

        Do While nCounter < m_qSipPackets.Count And Not bFound
            nextOne.MoveNext()
            If nCounter = lSelectedIndex Then
                packet = CType(nextOne.Current, SipPacket)
                bFound = True
                txtDetails.Text = packet.szBody
            End If
            nCounter += 1
        Loop
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuExit.Click
        ' Exits the application
        Me.Close()
    End Sub

    Private Sub mnuAutoRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles mnuAutoRefresh.Click
        ' Turning auto refresh on disables the manual parse button, since passes are then started
        ' by file events.
        If (mnuAutoRefresh.Checked = True) Then
            mnuAutoRefresh.Checked = False
            m_fAutoRefresh = False
            m_fsw.EnableRaisingEvents = False
            btnParseIncremental.Enabled = True
        Else
            mnuAutoRefresh.Checked = True
            m_fAutoRefresh = True
            m_fsw.EnableRaisingEvents = True
            btnParseIncremental.Enabled = False
        End If
    End Sub

    ' Reads the SIP packets, one by one, from a log file
    Private Sub btnReadFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadFromFile.Click
        Try

            Dim openFileDialog1 As New OpenFileDialog()

            openFileDialog1.Filter = "Log files (*.log)|*.log|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so 2 preselects "All files (*.*)".
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = DialogResult.OK _
            Then
                Dim szFileName As String = openFileDialog1.FileName
                If System.IO.File.Exists(szFileName) = False Then Exit Sub
                btnSeekPosition.Enabled = True
                m_qSipPackets.Clear()
                lvwHeaders.Items.Clear()
                txtDetails.Text = ""
                m_IsFiltered = False
                btnRemoveFilter.Enabled = False
                statusBar.Text = ""

                If Not m_fstream Is Nothing Then
                    m_fstream.Close()
                    m_sreader.Close()
                End If
                ' Create instances of the underlying fstream and TextStream
                m_fstream = New System.IO.FileStream(szFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                ' The stream above shares ReadWrite, so the logging process can keep writing while
                ' the file is read.
                m_sreader = New System.IO.StreamReader(m_fstream)

                ' Parse the SIP packet and add them to a Queue
                ReadSIPPacketsFromLogFile()
                ' Update the member variables for File Marker
                m_pFileMarker.szFirstLine = "<Error>"
                Try
                    m_pFileMarker.szFirstLine = GetFirstLine(szFileName)
                    Dim arrFileName() As String = szFileName.Split("\"c)
                    Dim szName As String = arrFileName(arrFileName.Length - 1)
                    ' The bare file name is split on capital L and on dots, so "RTCDLL3.log" gives
                    ' {"RTCD", "", "3", "log"} and index 3. The split is case-sensitive, so a name
                    ' without that shape makes arr(2) fail or not convert, and the Catch sets
                    ' index 0.
                    Dim arr() As String = szName.Split(New Char() {"L"c, "."c})
                    m_pFileMarker.lIndex = CLng(arr(2))
                Catch
                    m_pFileMarker.lIndex = 0
                End Try

                ' Populate the List View
                UpdateListView()
                ' Set after reading so that later passes, seeks and filter removal reuse this
                ' file, recorded by UpdateFileName, instead of the numbered logs.
                m_isOpenedManually = True
                UpdateFileName(False)
            End If
        Catch e1 As Exception
            m_Exception = e1
            ViewDebugSpew()
        End Try
    End Sub

    ' Parses the RTC .log file and extracts the SIP packets
    ' This asssumes that the RTC .log files are a "ring buffer" type of arrangement
    ' I can't think of a way to know which file is the most recent file modified.
    ' I will just check the registry for the highest numbered file updated.
    Private Sub btnParseIncremental_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParseIncremental.Click
        Try


            ' In auto refresh the queue and rows are kept, so UpdateListView appends only the
            ' packets read in this pass.
            If m_fAutoRefresh = False Then
                ' as part of incremental parsing, auto-parsing bit etc. has already been done.
                ' we do not want to read these again !!
                btnSeekPosition.Enabled = True
                m_qSipPackets.Clear()
                lvwHeaders.Items.Clear()
                txtDetails.Text = ""
            End If
            Dim i As Long
            Dim szFileName As String
            ' With no open stream, every numbered file from 0 upward is read in turn, so the
            ' marker ends on the highest existing index. In manual mode only the chosen file is
            ' read, once.
            If m_fstream Is Nothing Then
                ' Iterate over all the files and add the packets 
                For i = 0 To m_lMaxFiles - 1
                    If (m_isOpenedManually = True) Then
                        szFileName = m_fileName
                    Else
                        szFileName = m_szFileDirectory & "\" & m_szLogFilePrefix & i & ".log"
                    End If
                    If System.IO.File.Exists(szFileName) = True Then
                        ' Create instances of the underlying fstream and TextStream
                        If Not m_fstream Is Nothing Then
                            m_fstream.Close()
                            m_sreader.Close()
                        End If
                        m_fstream = New System.IO.FileStream(szFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                        m_sreader = New System.IO.StreamReader(m_fstream)

                        ' Parse the SIP packet and add them to a Queue
                        ReadSIPPacketsFromLogFile()

                        ' Update the member variables for the FileMarker structure
                        m_pFileMarker.lIndex = i
                        m_pFileMarker.szFirstLine = GetFirstLine(szFileName)
                    End If

                    If (m_isOpenedManually = True) Then
                        Exit Try
                    End If
                Next
                ' Exit Try skips the first-line check below, but UpdateListView after End Try
                ' still runs.
                Exit Try
            Else
                If (m_isOpenedManually = True) Then
                    szFileName = m_fileName
                Else
                    szFileName = m_szFileDirectory & "\" & m_szLogFilePrefix & m_pFileMarker.lIndex & ".log"
                End If
            End If

            ' Check if the last seen file contains the same first line
            ' m_pFileMarker.lIndex must have been initialized at this point
            Dim szFirstLine As String = GetFirstLine(szFileName)
            ' The same first line means the open reader still points into the same file, so
            ' reading continues from where the last pass stopped.
            If szFirstLine.Equals(m_pFileMarker.szFirstLine) = True Then
                ' This is the case where we were able to "seek" till the last read line
                ReadSIPPacketsFromLogFile()
            Else
                ' This is the case where we were unable to find the last read line
                '	This can happen when
                '	1)	RTC File rotation mechanism has overrided the previously seen file
                '	2)	RTC Logging is restarted, causing a new "RTCDLLxxxx.log" file to be created
                If m_fAutoRefresh = False Then
                    ' In auto refresh this runs from file events, so no message box is shown.
                    MsgBox("Could not find the last saved position. " + _
                    "Contents of the latest file will be read.", MsgBoxStyle.Exclamation, "RTCMon")
                End If
                ' Close currently open fstream and TextStream
                ' Start parsing from the most recently seen file
                If Not m_fstream Is Nothing Then
                    m_fstream.Close()
                    m_sreader.Close()
                End If
                ' The highest existing index is taken as the most recent file. Its index and first
                ' line become the new marker.
                i = m_lMaxFiles - 1
                Dim bRet As Boolean = False

                ' Look for the most recently seen file
                Do While bRet = False
                    If (m_isOpenedManually = True) Then
                        szFileName = m_fileName
                    Else
                        szFileName = m_szFileDirectory & "\" & m_szLogFilePrefix & i & ".log"
                    End If
                    If System.IO.File.Exists(szFileName) = True Then
                        ' Create instances of the underlying fstream and TextStream
                        ' No need to close the already open fstream and TextStream
                        '	because this *has been closed* in the If() block above.
                        m_fstream = New System.IO.FileStream(szFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                        m_sreader = New System.IO.StreamReader(m_fstream)

                        ' Parse the SIP packet and add them to a Queue
                        ReadSIPPacketsFromLogFile()

                        ' Update the member variables for the FileMarker structure
                        m_pFileMarker.lIndex = i
                        m_pFileMarker.szFirstLine = GetFirstLine(szFileName)

                        bRet = True
                    End If
                    i = i - 1
                    If (i < 0) Or (m_isOpenedManually = True) Then
                        bRet = True
                    End If
                Loop
            End If
        Catch e1 As Exception
            m_Exception = e1
            ViewDebugSpew()
        End Try

        ' Finally, parse the remaining lines in the file
        ' Update it's contents against the ListView control

        UpdateListView()
    End Sub

    ' Re-positions the File Marker to the end of the file
    Private Sub btnSeekPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeekPosition.Click
        Try

            If Not m_fstream Is Nothing Then
                m_fstream.Close()
                m_sreader.Close()
            End If

            Dim i As Long = m_lMaxFiles - 1
            Dim bRet As Boolean = False
            Dim szFileName As String

            ' Look for the most recently seen file
            Do While bRet = False
                If (m_isOpenedManually = True) Then
                    szFileName = m_fileName
                Else
                    szFileName = m_szFileDirectory & "\" & m_szLogFilePrefix & i & ".log"
                End If
                If System.IO.File.Exists(szFileName) = True Then
                    ' Create instances of the underlying fstream and TextStream
                    ' No need to close the already open fstream and TextStream
                    '	because this *has been closed* in the If() block above.
                    m_fstream = New System.IO.FileStream(szFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                    m_sreader = New System.IO.StreamReader(m_fstream)

                    ' Update the member variables for the FileMarker structure
                    m_pFileMarker.lIndex = i
                    ' The first line is kept as the marker so a later pass can tell whether this
                    ' index still holds the same file. The seek then skips everything already in
                    ' the file, so only lines written afterwards are read.
                    m_pFileMarker.szFirstLine = m_sreader.ReadLine()

                    ' Set the current position to this large value, and drop what the reader
                    ' had already buffered past the first line
                    m_sreader.BaseStream.Seek(0, System.IO.SeekOrigin.End)
                    m_sreader.DiscardBufferedData()

                    bRet = True
                End If
                i = i - 1
                If (i < 0) Or (m_isOpenedManually = True) Then
                    bRet = True
                End If
            Loop
        Catch e1 As Exception
            m_Exception = e1
            ViewDebugSpew()
        End Try
        ' Stays disabled until opening a file or a parse outside auto refresh enables it again.
        btnSeekPosition.Enabled = False
    End Sub

    ' Closes the currently opened log file
    Private Sub btnCloseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseFile.Click
        ' Resume Next lets the resets below run even when no file is open.
        On Error Resume Next
        m_fstream.Close()
        m_sreader.Close()
        m_fstream = Nothing
        m_sreader = Nothing
        m_isOpenedManually = False
        UpdateFileName(True)
    End Sub

#End Region

#Region " Filter and Find Dialog events "

    ' Find the first occurance of a token in the text
    '	Move the cursor to the line
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        On Error Resume Next
        If (m_FindDialog.Visible = False) Then
            m_FindDialog.Show()
        End If
        m_FindDialog.Focus()
    End Sub

    ' Filter based on directionality and other tokens
    Private Sub btnFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFilter.Click
        On Error Resume Next
        If (m_Filter.Visible = False) Then
            m_Filter.Show()
        End If
        m_Filter.Focus()
    End Sub

    ' End the filter operation. Restore the SIP Packets queue
    '	This is becoming increasing more complex to write, if I add in the autorefresh, 
    '	filter and the find options. I have to take care of the next() case also.
    Private Sub btnRemoveFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFilter.Click
        On Error Resume Next

        ' Restore SIP  Packets
        If m_IsFiltered = False Then Exit Sub
        ' Cleared before the re-read below so that ReadSIPPacketsFromLogFile enqueues every
        ' packet.
        m_IsFiltered = False
        btnRemoveFilter.Enabled = False
        statusBar.Text = ""

        ' Clear the current queue and the current list view
        m_qSipPackets.Clear()
        lvwHeaders.Items.Clear()
        txtDetails.Text = ""
        ' Filtering dropped packets from the queue, so they are restored by re-reading. The file
        ' name is kept for manual mode, and clearing m_fstream makes the parse start over from the
        ' first file.
        m_fileName = m_fstream.Name
        ' Close Currently open fstream and TextStream
        If Not m_fstream Is Nothing Then
            m_fstream.Close()
            m_sreader.Close()
            m_fstream = Nothing
        End If

        ' Start "parsing incremental again"
        btnParseIncremental_Click(sender, e)
    End Sub

#End Region

#Region " Utility and supporting functions "

    ' For displaying infrequent exceptions to the designer
    ' Show the dialog is it is not already shown. If the dialog is shown,
    '   then set the focus on it.
    Public Function ViewDebugSpew() As Object
        On Error Resume Next

        If (m_ExDialog.Visible = False) Then
            m_ExDialog.Show()
        End If
        m_ExDialog.Focus()
        ' We display an architected form separator lest the designer
        '	miss out the demarcation between consecutive exceptions.
        Dim szSeparator As New String("+"c, 116)

        ' Update the Text Box
        m_ExDialog.txtDebugOutput.Text = m_ExDialog.txtDebugOutput.Text & m_Exception.ToString & vbNewLine & szSeparator & vbNewLine
    End Function

    ' Views the Debug Spew
    Private Sub mnuViewDebugSpew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDebugSpew.Click
        On Error Resume Next
        ViewDebugSpew()
    End Sub

    Private Sub mnuLCAPIFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLCAPIFormat.Click
        On Error Resume Next
        ' Only the menu check changes here. It is written to the registry on close and read as the
        ' log prefix at the next start.
        If (mnuLCAPIFormat.Checked = True) Then
            mnuLCAPIFormat.Checked = False
        Else
            mnuLCAPIFormat.Checked = True
        End If
        MsgBox("These changes won't take effect until you restart the application", MsgBoxStyle.OKOnly, "RTCMon")
    End Sub

    ' Looks for the specified line in a log file
    '	Returns true if the line is found; false otherwise.
    '	The cursor of the TextStream is placed at the line at the end of this function
    Private Function FindInFile(ByVal szFileName As String, ByVal szMarkedLine As String, _
    ByRef lPosition As Long) As Boolean

        Dim bFound As Boolean
        Dim fResult As Boolean
        Dim fstream As System.IO.FileStream
        Dim sreader As System.IO.StreamReader

        Try
            ' Create instances of the underlying FileStream and TextStream
            fstream = New System.IO.FileStream(szFileName, IO.FileMode.Open, _
            System.IO.FileAccess.Read, IO.FileShare.ReadWrite)
            sreader = New System.IO.StreamReader(fstream)
        Catch e1 As Exception
            ' Cannot find the file, szFileName.
            Exit Function
        End Try

        Dim szLineRead As String
        Dim i As Long
        Try

            ' Read the lines until you reach the EOF, or until you match the supplied line
            Do While (bFound = False)
                szLineRead = sreader.ReadLine()
                ' Lines are counted from 1, so a match on the third line sets lPosition to 3.
                ' Without a match lPosition is left unchanged and False is returned; end of file
                ' is detected by the thrown exception.
                i = i + 1
                If szLineRead Is Nothing Then Throw New System.Exception("Reached the end of the file")
                If szLineRead = szMarkedLine Then
                    bFound = True
                    fResult = True
                    lPosition = i
                End If
            Loop
        Catch
            ' Reached the end of the file
        End Try

        Try
            sreader.Close()
            fstream.Close()
        Catch

        End Try
        Return fResult
    End Function

    ' Accepts the fully qualified file name, opens the file, 
    '	reads the first line and returns the string
    Private Function GetFirstLine(ByVal szFileName As String) As String

        Dim szFirstLine As String
        Dim fstream As System.IO.FileStream
        Dim sreader As System.IO.StreamReader

        ' Opened as a separate stream with shared read/write, so the main reader's position is not
        ' disturbed and the logger can keep writing.
        fstream = New System.IO.FileStream(szFileName, IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        sreader = New System.IO.StreamReader(fstream)
        szFirstLine = sreader.ReadLine()
        ' Close the FileStream
        fstream.Close()
        sreader.Close()

        ' Return the line read from the file
        Return szFirstLine
    End Function

    ' Reads the log file path and get the max # of files for the LCAPI/TAPI logging scenario
    ' Also, initializes the name and max # of files
    '	The current user's settings are used; the machine-wide settings are
    '	read only if the current user's settings cannot be read.
    Private Function GetTracingInfoFromRegistry() As Integer
        Dim lErr As Integer
        Dim eventKey As RegistryKey
        Try
            ' OpenSubKey returns Nothing for a missing key, so GetValue throws and the
            ' machine-wide key is tried next. If both fail, the directory and file count keep
            ' whatever was already assigned and Err.Number is returned.
            eventKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Tracing\" & m_szLogFilePrefix, False)
            m_szFileDirectory = CStr(eventKey.GetValue("FileDirectory"))
            m_lMaxFiles = CType(eventKey.GetValue("MaxFiles"), Long)
        Catch e1 As Exception
            Try
                eventKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Tracing\" & m_szLogFilePrefix, False)
                m_szFileDirectory = CStr(eventKey.GetValue("FileDirectory"))
                m_lMaxFiles = CType(eventKey.GetValue("MaxFiles"), Long)
            Catch e2 As Exception
                lErr = Err.Number
            End Try
        End Try
        Return lErr
    End Function

    ' Reads the SIP packets from a log file and enqueues all unread SIP packets 
    '	to the queue
    Private Function ReadSIPPacketsFromLogFile() As Integer
        Try
            Dim szLine As String
            Dim nSendingPacketIndex As Integer
            Dim nReceivedPacketIndex As Integer
            Dim nPacketHeaderIndex As Integer
            Dim bFound As Boolean
            Dim packet As SipPacket
            Dim nEndOfPacketIndex As Integer
            Dim lCount As Long
            Dim szLineToFind As String
            Dim szFilterString As String
            Dim fIsSkipLine As Boolean

            ' Display the status
            statusBar.Text = "Scanning. Please wait ..."
            If (m_IsFiltered = True) Then
                szFilterString = m_szFilterBy.ToUpper()
            End If

            Do While True
                szLine = m_sreader.ReadLine()
                ' At end of file ReadLine returns Nothing and IndexOf throws. The outer Catch is
                ' how this loop ends, and it leaves the reader at end of file so the next
                ' incremental pass reads only what was appended.
                nSendingPacketIndex = szLine.IndexOf(SENDING_PACKET)
                nReceivedPacketIndex = szLine.IndexOf(DATA_RECEIVED)

                ' A marker must start after column 0 of the line; the text before it holds the
                ' timestamp.
                If (nSendingPacketIndex > 0 Or nReceivedPacketIndex > 0) Then
                    ' Create a new SipPacket instance
                    packet = New SipPacket()
                    ' Example Contents of a line in the file :
                    ' " 11:42:51.33  2916  3388  OE  INFO  :: Data Received - <address>:<port>"
                    If nSendingPacketIndex > 0 Then
                        packet.fOutgoing = True
                        packet.szDestination = szLine.Substring(nSendingPacketIndex + SENDING_PACKET.Length)
                        szLineToFind = END_OF_SENDPACKET
                    Else
                        packet.fOutgoing = False
                        packet.szDestination = szLine.Substring(nReceivedPacketIndex + DATA_RECEIVED.Length)
                        szLineToFind = END_OF_RECVPACKET
                    End If
                    nPacketHeaderIndex = szLine.IndexOf(" ")
                    ' The timestamp is the text before the first space of the marker line.
                    packet.szTimeStamp = szLine.Substring(0, nPacketHeaderIndex)
                    bFound = False
                    lCount = 0
                    fIsSkipLine = False

                    Try
                        ' If the file ends in the middle of a packet, the inner Catch ends this
                        ' loop and the partial packet is still enqueued below.
                        Do While bFound = False
                            ' Read all the lines and add them to the szBody attribute of the SipPacket structure
                            szLine = m_sreader.ReadLine()
                            '  Since RTC tends to add additional whitespace from the Header-string
                            If lCount = 0 Then
                                ' We are dealing with the Header contents
                                nPacketHeaderIndex = szLine.IndexOf(":: ")
                                ' Only the first line after the marker becomes szHeader: the text
                                ' after ":: ", or the whole line when it has no such prefix.
                                If nPacketHeaderIndex > 0 Then
                                    packet.szHeader = szLine.Substring(nPacketHeaderIndex + 3)
                                Else
                                    ' We have whitespace, for some reason RTC
                                    '	logged an empty string
                                    ' We need to skip that log entry in the body.
                                    If szLine.Length = 0 Then
                                        ' An empty first line does not advance lCount, so the line
                                        ' after it is taken as the header instead.
                                        fIsSkipLine = True
                                    Else
                                        ' We are dealing with LCAPI logs
                                        ' no need to strip the beginning and ending dates.
                                        packet.szHeader = szLine
                                    End If
                                End If
                            End If

                            ' Start enqueueing the remaining lines into the szBody part
                            ' Lines are of the format :
                            'INFO  :: Data Received - <address>:<port>
                            '***		REGISTER sip:<host> SIP/2.0
                            'CSeq: 518 REGISTER
                            'Call-ID: <call id>
                            'To: <sip:<host>>
                            'From: <sip:<user>>;tag=<tag>
                            'Expires: 0
                            'Content-Length: 0

                            'INFO  :: End of Data Received - <address>:<port>

                            ' 	We will attempt to match the line to the following token:
                            '		i)   "INFO  :............" and will break when we found the start
                            '			 of the next SIP packet
                            ' 	We will also need to strip off NULL values from the string and place them in the
                            ' 	szBody member variable of the SipPacket structure member variable packet

                            ' Start enqueueing the remaining lines into the szBody part
                            nEndOfPacketIndex = szLine.IndexOf(szLineToFind)
                            ' The end marker line itself is never added to the body.
                            If nEndOfPacketIndex > 0 Then
                                bFound = True
                            Else
                                If szLine <> "" Then
                                    ' For the first line the header is added instead of szLine, so
                                    ' the body starts without the log prefix that was stripped
                                    ' from it.
                                    If lCount = 0 Then
                                        ' This is a case of the whitespace bug in the logs		
                                        packet.szBody = packet.szBody & packet.szHeader & vbNewLine
                                    Else
                                        ' This is the most standard of cases (of the line just being read
                                        '	added to the packet body.
                                        packet.szBody = packet.szBody & szLine & vbNewLine
                                    End If
                                End If
                            End If

                            ' We do not want to tokenize our parsing upon spotting "End of SendPacket"
                            '	RTC does keep coming back and sending white space(s) at regular intervals.
                            ' We need to keep eating up the logs until we reach "end of sendpacket"
                            nEndOfPacketIndex = szLine.IndexOf("==== WHITESPACE SENT ====")
                            ' This line has already been appended to the body above; finding it
                            ' only stops the loop.
                            If nEndOfPacketIndex > 0 Then
                                ' This is to bail the Do-Loop
                                bFound = True
                            End If

                            If fIsSkipLine Then
                                fIsSkipLine = Not fIsSkipLine
                            Else
                                lCount = lCount + 1
                            End If
                        Loop
                    Catch e2 As Exception
                        ' Reached the end of the file
                    End Try

                    ' The final task is to enqueue the SipPacket to the queue
                    ' Enqueue only those packets that we need to, depending on whether the user
                    '	has initiated a filter by command.
                    ' Otherwise, enqueue like normal
                    If (m_IsFiltered = True) Then
                        ' InStr returns positions, and Or of two positions is nonzero when either
                        ' string matched, so this is a match on header or body. Applying the
                        ' filter here keeps packets read after a filter in line with the filtered
                        ' list.
                        If (InStr(packet.szHeader.ToUpper, szFilterString) Or InStr(packet.szBody.ToUpper, szFilterString)) Then
                            m_qSipPackets.Enqueue(packet)
                        End If
                    Else
                        m_qSipPackets.Enqueue(packet)
                    End If

                    statusBar.Text = "Scanning. Please wait ... " + packet.szHeader

                Else
                    ' Must be junk - Do nothing let us continue parsing this file
                End If
            Loop

        Catch e1 As Exception
            ' Reached the end of the file
        End Try

    End Function

    ' Updates the Queue by placing the unread SIP packets in the ListView control
    '	The ListView Control Refresh leads to a flicker in the UI, hence we need to 
    '	half-hearted optimize the usage of the ListView Control.
    '	Since the AutoRefresh option has the flickering problem, we would add the 
    '	SipPacket objects only for the unread packet(s) (which was the design when
    '	this function was called during AutoRefresh)
    Private Function UpdateListView() As Integer
        Dim packet As SipPacket
        Dim nextOne As System.Collections.IEnumerator
        nextOne = m_qSipPackets.GetEnumerator()
        Dim lCounter As Long

        ' Check to see if we are calling this function as part of
        ' the Auto-Refresh case or the refresh case
        ' We want to update **only** the newly read SIP packets, if
        ' the function was called as part of an Auto-Refresh
        ' Otherwise, parse all the other packets to get the ultimate state of
        ' the entire queue
        If m_fAutoRefresh = True Then
            ' Only in auto refresh is the queue kept between passes, so its first Items.Count
            ' entries already have rows. Example: with 10 rows shown and 13 packets queued, 3 rows
            ' are added.
            Dim nItemsInListView As Long = lvwHeaders.Items.Count
            For lCounter = 0 To nItemsInListView - 1
                nextOne.MoveNext()
            Next
        End If
        Dim lvItem As ListViewItem
        Do While lCounter < m_qSipPackets.Count
            nextOne.MoveNext()
            packet = CType(nextOne.Current, SipPacket)
            lCounter += 1
            ' lCounter reaches 1 only for the first packet of the queue, so the details box is set
            ' only when the list started empty.
            If lCounter = 1 Then
                txtDetails.Text = packet.szBody
            End If

            lvItem = New ListViewItem(packet.szTimeStamp)
            lvItem.SubItems.Add(packet.szHeader)
            If packet.fOutgoing = True Then
                lvItem.SubItems.Add("Outgoing")
            Else
                lvItem.SubItems.Add("Incoming")
            End If
            lvItem.SubItems.Add(packet.szDestination)
            lvwHeaders.Items.Add(lvItem)
        Loop

        If m_fAutoRefresh = True Then
            ' The newest row is selected and scrolled into view so the list follows the log during
            ' auto refresh. An empty list has no row to select.
            If lvwHeaders.Items.Count > 0 Then
                lvItem = lvwHeaders.Items(lvwHeaders.Items.Count - 1)
                lvItem.Selected = True
                lvItem.EnsureVisible()
            End If
        End If

        If (m_IsFiltered = True) Then
            statusBar.Text = "Filtered on : {" + m_szFilterBy + "}"
        Else
            statusBar.Text = "Ready"
        End If
    End Function

    ' Look through the current SIP packet queue to see if "szStringToSearch" is 
    '	contained in the Packet's Headers or Body as a substring
    ' Upon finding a match,
    '	-	highlight the item in the ListView
    ' 	-	also, display the appropriate packet contents in the txtDetails Textbox contents
    Private nLastMatch As Integer = -1
    Public Function LViewSearch(ByVal szStringToSearch As String)
        Try
            Dim bFound As Boolean
            Dim nCounter As Integer
            Dim nCursor As Integer
            Try
                ' With nothing selected, the search starts at the first packet.
                nCursor = lvwHeaders.SelectedIndices.Item(0)
            Catch e1 As Exception
                ' The selected indices is empty, so no previous match counts
                nLastMatch = -1
            End Try

            Dim nextOne As System.Collections.IEnumerator
            nextOne = m_qSipPackets.GetEnumerator

            ' Move the nextOne pointer to this item in Queue
            ' In the enum, "m_qSipPackets", if the marker for the selected/highlighted
            '	item in the ListView is 2, MoveNext() to the second SIP Packet. This is
            '	so that we skip searching for the selected/highlighted item in the 
            '	ListView again.
            Do While nCounter < m_qSipPackets.Count And bFound = False
                nextOne.MoveNext()
                If (nCounter = nCursor) Then
                    bFound = True
                    ' When the selected row is the previous match, the search starts one row
                    ' further on, so repeated Find steps through the matches. Example: with row 4
                    ' both selected and last matched, the search starts at row 5.
                    If (nCursor = nLastMatch) Then
                        nextOne.MoveNext()
                        nCounter += 1
                    End If
                Else
                    nCounter += 1
                End If
            Loop

            ' Search line-by-line for the first instance of szStringToSearch in szHeader + szBody
            bFound = False
            szStringToSearch = szStringToSearch.ToUpper()
            ' The search does not wrap. Reaching the end of the queue leaves the selection
            ' unchanged.
            While nCounter < m_qSipPackets.Count And bFound = False

                ' Extract the next SIP packet object from the Queue
                Dim packet As SipPacket = CType(nextOne.Current, SipPacket)

                ' Start looking for a match on the string from the attributed szHeader/szBody members of the sip Packet
                If (InStr(packet.szHeader.ToUpper, szStringToSearch) Or InStr(packet.szBody.ToUpper, szStringToSearch)) Then
                    '
                    ' A match was found. Select the approrpriate ListViewItem
                    '	and display the appropriate message in the textbox
                    '

                    ' Signal the loop to exit
                    bFound = True
                    ' Brings this form to the front so the selected row can be seen.
                    Me.Activate()
                    Dim lvItem As ListViewItem = lvwHeaders.Items(nCounter)
                    lvItem.Selected = True
                    lvItem.EnsureVisible()
                    nLastMatch = nCounter

                Else
                    nextOne.MoveNext()
                    nCounter += 1
                End If
            End While

        Catch e1 As Exception
            'error
            m_Exception = e1
            ViewDebugSpew()
        End Try

    End Function

    ' Look through the current SIP packet queue to see if "szFilterBy" is 
    '	contained in the Packet's Headers or Body as a substring
    ' Upon finding a match,
    '	-	insert the item in the ListView
    Public Function LViewFilter(ByVal szFilterBy As String)
        Try
            ' Clear the ListView
            lvwHeaders.Items.Clear()
            txtDetails.Text = ""
            ' The original text is kept for the status bar and for filtering packets read later;
            ' matching uses the upper-cased copy.
            m_szFilterBy = szFilterBy
            szFilterBy = szFilterBy.ToUpper()
            ' Loop over the queue and display the right information in
            '	the txtDetails Textbox
            Dim nextOne As System.Collections.IEnumerator
            Dim packet As SipPacket
            Dim qFilteredPackets As New System.Collections.Queue
            Dim lCounter As Long
            nextOne = m_qSipPackets.GetEnumerator
            Do While lCounter < m_qSipPackets.Count
                nextOne.MoveNext()
                packet = CType(nextOne.Current, SipPacket)
                lCounter += 1

                ' Start looking for a match on the string from the attributed szHeader/szBody members of the sip Packet
                If (InStr(packet.szHeader.ToUpper, szFilterBy) Or InStr(packet.szBody.ToUpper, szFilterBy)) Then
                    '
                    ' A match was found. Enqueue to a temporary queue
                    qFilteredPackets.Enqueue(packet)
                End If
            Loop

            ' Empty the master queue, now that we have all the information in the temp queue
            m_qSipPackets.Clear()
            ' Move the Temp Q contents to the Master Q
            nextOne = qFilteredPackets.GetEnumerator
            ' The master queue object is refilled in order instead of being replaced, so row i
            ' still matches entry i.
            lCounter = 0
            Do While lCounter < qFilteredPackets.Count
                nextOne.MoveNext()
                packet = CType(nextOne.Current, SipPacket)
                lCounter += 1
                m_qSipPackets.Enqueue(packet)
            Loop

            ' Insert the appropriate items in the ListView
            UpdateListView()

            ' Finally, empty the temporary queue.
            ' Set the Filter flags so that the regular SIP parse routine can resume
            '   from the next line of the log file.
            qFilteredPackets.Clear()

            ' Modify member variables which help in processing future Auto-refresh instances
            m_IsFiltered = True
            btnRemoveFilter.Enabled = True
            ' Set again here because UpdateListView ran before m_IsFiltered was set and may have
            ' written "Ready".
            statusBar.Text = "Filtered on : {" + m_szFilterBy + "}"
        Catch e1 As Exception
            'error
            m_Exception = e1
            ViewDebugSpew()
        End Try
    End Function

#End Region

#Region " Reading and Writing settings from the Registry "

    ' Gets the user's settings from the registry
    Private Sub ReadSettingsFromRegistry()
        Try
            Dim eventKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\RTCMon", False)
            m_szLogFilePrefix = CStr(eventKey.GetValue("LogfilePreFix"))
        Catch
            m_szLogFilePrefix = "lcapi"
        End Try

        ' Switch the View-Menu option based upon the logfileprefix
        If LCase(m_szLogFilePrefix) = "lcapi" Then
            mnuLCAPIFormat.Checked = True
        ElseIf LCase(m_szLogFilePrefix) = "rtcdll" Then
            mnuLCAPIFormat.Checked = False
        Else
            ' Should never come here
            m_szLogFilePrefix = "lcapi"
            mnuLCAPIFormat.Checked = True
        End If
    End Sub

    ' Writes user's settings to the registry
    Private Sub WriteSettingsToRegistry()
        On Error Resume Next
        ' CreateSubKey opens the key if it already exists, so this overwrites an earlier setting.
        Dim eventKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\RTCMon")
        Dim szLogfilePreFix As Object
        If (mnuLCAPIFormat.Checked = True) Then
            szLogfilePreFix = "lcapi"
        Else
            szLogfilePreFix = "rtcdll"
        End If
        eventKey.SetValue("LogfilePreFix", szLogfilePreFix)
    End Sub

#End Region

    Private Sub statusBar_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles statusBar.PanelClick

    End Sub

    ' Update the title bar with the appropriate title
    Private Sub UpdateFileName(ByVal clearTitle As Boolean)
        On Error Resume Next
        If (clearTitle = True) Then
            m_fileName = ""
            Me.Text = TITLE_BAR
        Else
            ' m_fileName is the file that manual mode reopens on later passes.
            m_fileName = m_fstream.Name
            Me.Text = TITLE_BAR + " (" + m_fstream.Name + ")"
        End If
    End Sub

    '
    ' The VB. Net application will start from here
    '
    <System.STAThread()> _
    Public Shared Sub Main()
        ' Windows Forms needs the single-threaded apartment set on Main.
        Application.Run(New MainForm)
    End Sub

End Class
