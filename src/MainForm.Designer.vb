Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  Do not modify it
    'using the code editor.
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents chPacket As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDirection As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSrcDest As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents btnReadFromFile As System.Windows.Forms.Button
    Friend WithEvents btnParseIncremental As System.Windows.Forms.Button
    Friend WithEvents btnSeekPosition As System.Windows.Forms.Button
    Friend WithEvents chTimeStamp As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewDebugSpew As System.Windows.Forms.MenuItem
    Friend WithEvents btnCloseFile As System.Windows.Forms.Button
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnFilter As System.Windows.Forms.Button
    Friend WithEvents btnRemoveFilter As System.Windows.Forms.Button
    Friend WithEvents statusBar As System.Windows.Forms.StatusBar
    Friend WithEvents lvwHeaders As System.Windows.Forms.ListView
    Friend WithEvents mnuLCAPIFormat As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtDetails = New System.Windows.Forms.TextBox
        Me.lvwHeaders = New System.Windows.Forms.ListView
        Me.chTimeStamp = New System.Windows.Forms.ColumnHeader
        Me.chPacket = New System.Windows.Forms.ColumnHeader
        Me.chDirection = New System.Windows.Forms.ColumnHeader
        Me.chSrcDest = New System.Windows.Forms.ColumnHeader
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewDebugSpew = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuAutoRefresh = New System.Windows.Forms.MenuItem
        Me.mnuLCAPIFormat = New System.Windows.Forms.MenuItem
        Me.btnReadFromFile = New System.Windows.Forms.Button
        Me.btnParseIncremental = New System.Windows.Forms.Button
        Me.btnSeekPosition = New System.Windows.Forms.Button
        Me.btnCloseFile = New System.Windows.Forms.Button
        Me.btnFind = New System.Windows.Forms.Button
        Me.btnFilter = New System.Windows.Forms.Button
        Me.btnRemoveFilter = New System.Windows.Forms.Button
        Me.statusBar = New System.Windows.Forms.StatusBar
        Me.SuspendLayout()
        '
        'txtDetails
        '
        Me.txtDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDetails.Location = New System.Drawing.Point(8, 232)
        Me.txtDetails.Multiline = True
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDetails.Size = New System.Drawing.Size(662, 336)
        Me.txtDetails.TabIndex = 2
        Me.txtDetails.Text = ""
        '
        'lvwHeaders
        '
        Me.lvwHeaders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwHeaders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chTimeStamp, Me.chPacket, Me.chDirection, Me.chSrcDest})
        Me.lvwHeaders.FullRowSelect = True
        Me.lvwHeaders.Location = New System.Drawing.Point(8, 40)
        Me.lvwHeaders.MultiSelect = False
        Me.lvwHeaders.Name = "lvwHeaders"
        Me.lvwHeaders.Size = New System.Drawing.Size(662, 184)
        Me.lvwHeaders.TabIndex = 3
        Me.lvwHeaders.View = System.Windows.Forms.View.Details
        '
        'chTimeStamp
        '
        Me.chTimeStamp.Text = "Time"
        Me.chTimeStamp.Width = 80
        '
        'chPacket
        '
        Me.chPacket.Text = "Packet"
        Me.chPacket.Width = 360
        '
        'chDirection
        '
        Me.chDirection.Text = "Direction"
        '
        'chSrcDest
        '
        Me.chSrcDest.Text = "Source/Destination"
        Me.chSrcDest.Width = 138
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuTools})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 0
        Me.mnuExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewDebugSpew})
        Me.mnuView.Text = "&View"
        '
        'mnuViewDebugSpew
        '
        Me.mnuViewDebugSpew.Index = 0
        Me.mnuViewDebugSpew.Text = "&Exceptions"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 2
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAutoRefresh, Me.mnuLCAPIFormat})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuAutoRefresh
        '
        Me.mnuAutoRefresh.Index = 0
        Me.mnuAutoRefresh.Text = "&Auto Refresh"
        '
        'mnuLCAPIFormat
        '
        Me.mnuLCAPIFormat.Checked = True
        Me.mnuLCAPIFormat.Index = 1
        Me.mnuLCAPIFormat.Text = "LCAPI Format"
        '
        'btnReadFromFile
        '
        Me.btnReadFromFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReadFromFile.Location = New System.Drawing.Point(8, 8)
        Me.btnReadFromFile.Name = "btnReadFromFile"
        Me.btnReadFromFile.Size = New System.Drawing.Size(80, 23)
        Me.btnReadFromFile.TabIndex = 4
        Me.btnReadFromFile.Text = "&Open File ..."
        '
        'btnParseIncremental
        '
        Me.btnParseIncremental.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnParseIncremental.Location = New System.Drawing.Point(96, 8)
        Me.btnParseIncremental.Name = "btnParseIncremental"
        Me.btnParseIncremental.Size = New System.Drawing.Size(88, 23)
        Me.btnParseIncremental.TabIndex = 5
        Me.btnParseIncremental.Text = "&Parse Packets"
        '
        'btnSeekPosition
        '
        Me.btnSeekPosition.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSeekPosition.Location = New System.Drawing.Point(432, 8)
        Me.btnSeekPosition.Name = "btnSeekPosition"
        Me.btnSeekPosition.Size = New System.Drawing.Size(120, 23)
        Me.btnSeekPosition.TabIndex = 6
        Me.btnSeekPosition.Text = "&Seek Current Position"
        '
        'btnCloseFile
        '
        Me.btnCloseFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCloseFile.Location = New System.Drawing.Point(560, 8)
        Me.btnCloseFile.Name = "btnCloseFile"
        Me.btnCloseFile.Size = New System.Drawing.Size(72, 23)
        Me.btnCloseFile.TabIndex = 7
        Me.btnCloseFile.Text = "&Close File"
        '
        'btnFind
        '
        Me.btnFind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFind.Location = New System.Drawing.Point(192, 8)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(64, 23)
        Me.btnFind.TabIndex = 8
        Me.btnFind.Text = "F&ind"
        '
        'btnFilter
        '
        Me.btnFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFilter.Location = New System.Drawing.Point(264, 8)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(64, 23)
        Me.btnFilter.TabIndex = 9
        Me.btnFilter.Text = "Filte&r"
        '
        'btnRemoveFilter
        '
        Me.btnRemoveFilter.Enabled = False
        Me.btnRemoveFilter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveFilter.Location = New System.Drawing.Point(336, 8)
        Me.btnRemoveFilter.Name = "btnRemoveFilter"
        Me.btnRemoveFilter.Size = New System.Drawing.Size(88, 23)
        Me.btnRemoveFilter.TabIndex = 10
        Me.btnRemoveFilter.Text = "&Remove Filter"
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 554)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(680, 22)
        Me.statusBar.TabIndex = 11
        '
        'MainForm
        '
        Me.AcceptButton = Me.btnParseIncremental
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(680, 576)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.btnRemoveFilter)
        Me.Controls.Add(Me.btnFilter)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.btnCloseFile)
        Me.Controls.Add(Me.btnSeekPosition)
        Me.Controls.Add(Me.btnParseIncremental)
        Me.Controls.Add(Me.btnReadFromFile)
        Me.Controls.Add(Me.lvwHeaders)
        Me.Controls.Add(Me.txtDetails)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Menu = Me.MainMenu1
        Me.Name = "MainForm"
        Me.Text = "RTC Packet Monitor"
        Me.ResumeLayout(False)

    End Sub

End Class
