' Starts the monitor as its users do, on logs that a test writes, and answers its modal dialogs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Harness

    ' A packet block in the tracing log's format: the marker line, the header and body lines, the end line.
    Function Packet(ByVal time As String, ByVal outgoing As Boolean, ByVal ParamArray lines() As String) As String
        Dim kind As String = If(outgoing, "Sending Packet", "Data Received")
        Dim prefix As String = time & " 1234 5678 OE INFO  :: "
        Return prefix & kind & " - peer.test:5061" & vbLf & String.Join(vbLf, lines) & vbLf &
            prefix & "End of " & kind & " - peer.test:5061" & vbLf
    End Function

    ' A packet's body as the details box shows it.
    Function Body(ByVal ParamArray lines() As String) As String
        Return String.Join(vbNewLine, lines) & vbNewLine
    End Function

    Function NewLogFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rtcmon-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Function LogFile(ByVal folder As String, ByVal index As Integer) As String
        Return Path.Combine(folder, "lcapi" & index & ".log")
    End Function

    Sub AddToLog(ByVal folder As String, ByVal index As Integer, ByVal ParamArray packets() As String)
        File.AppendAllText(LogFile(folder, index), String.Concat(packets))
    End Sub

    ' Points the prefix's tracing key at the folder, saves the prefix (removes it when Nothing)
    ' and shows a new MainForm.
    Function Start(ByVal folder As String, Optional ByVal maxFiles As Integer = 2, Optional ByVal prefix As String = "lcapi") As MainForm
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Tracing\" & If(prefix, "lcapi"))
            key.SetValue("FileDirectory", folder)
            key.SetValue("MaxFiles", maxFiles)
        End Using
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\RTCMon")
            If prefix Is Nothing Then key.DeleteValue("LogfilePreFix", False) Else key.SetValue("LogfilePreFix", prefix)
        End Using
        Dim form As New MainForm
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Function Rows(ByVal form As MainForm) As String()
        Return form.lvwHeaders.Items.Cast(Of ListViewItem)().Select(
            Function(item) String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Function Selected(ByVal form As MainForm) As Integer()
        Return form.lvwHeaders.SelectedIndices.Cast(Of Integer)().ToArray()
    End Function

    ' Clicks, answers the modal dialog that the click opens, and returns that dialog's title.
    Function Answering(ByVal answer As Action(Of Form), ByVal click As Action) As String
        Dim title As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   title = dialog.Text
                                   answer(dialog)
                               End Sub
        timer.Start()
        click()
        timer.Dispose()
        Return title
    End Function

    Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Sub Press(ByVal dialog As Form, ByVal text As String)
        AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    Sub OpenFile(ByVal form As MainForm, ByVal fileName As String)
        Answering(Sub(dialog)
                      AllControls(dialog).OfType(Of ComboBox)().First(Function(box) box.Text = "").Text = fileName
                      Press(dialog, "Open")
                  End Sub, AddressOf form.btnReadFromFile.PerformClick)
    End Sub

    Sub FilterOn(ByVal form As MainForm, ByVal text As String)
        form.btnFilter.PerformClick()
        form.m_Filter.txtFilterBy.Text = text
        form.m_Filter.btnFilter.PerformClick()
    End Sub

    ' Pumps the message loop until the condition holds or ten seconds have passed.
    Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(10)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return condition()
    End Function

End Module
