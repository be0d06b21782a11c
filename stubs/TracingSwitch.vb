' Stand-in for the communications client's tracing switch, which cannot be had here. Turning its
' tracing on records where the numbered logs go; this writes the same two values, and nothing else
' of the client is rebuilt: the logs are plain text that a user writes or copies into the folder.
' Usage: TracingSwitch <prefix> <folder> <max files>
Imports Microsoft.Win32

Module TracingSwitch

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 3 Then
            Console.Error.WriteLine("Usage: TracingSwitch <prefix> <folder> <max files>")
            Return 1
        End If
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Tracing\" & args(0))
        key.SetValue("FileDirectory", args(1))
        key.SetValue("MaxFiles", CInt(args(2)), RegistryValueKind.DWord)
        key.Close()
        Return 0
    End Function

End Module
