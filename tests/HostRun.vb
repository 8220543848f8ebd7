''' <summary>
''' Runs the built scripts the way a user does: the stand-in's host program started on the script
''' assembly in a new temporary folder, fed input lines, its printed output returned.
''' </summary>
Public MustInherit Class HostRun
    Implements IDisposable

    Protected ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName

    Protected Function Run(ParamArray lines() As String) As String
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(bin, "ScriptHost.exe") & """ """ & Path.Combine(bin, "TimeTravel.dll") & """") With {
            .WorkingDirectory = Folder, .UseShellExecute = False,
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        start.EnvironmentVariables("ALSA_CONFIG_PATH") = Path.Combine(bin, "alsa-null.conf")
        Using host As Process = Process.Start(start)
            Dim errors = host.StandardError.ReadToEndAsync()
            host.StandardInput.Write(String.Join(vbLf, lines) & vbLf)
            host.StandardInput.Close()
            Dim output As String = host.StandardOutput.ReadToEnd()
            host.WaitForExit()
            Assert.True(host.ExitCode = 0, errors.Result)
            Return output
        End Using
    End Function

    ''' <summary>
    ''' The keypad keys for a string of digits, one line each.
    ''' </summary>
    Protected Shared Function Keypad(digits As String) As String
        Return String.Join(vbLf, digits.Select(Function(digit) "NumPad" & digit))
    End Function

    ''' <summary>
    ''' Each printed frame, with the blinking colon left out unless asked for.
    ''' </summary>
    Protected Shared Function Frames(output As String, Optional withColon As Boolean = False) As String()
        Return output.Split({"frame" & vbLf}, StringSplitOptions.None).Skip(1).
            Select(Function(frame) String.Join(vbLf, frame.Split(CChar(vbLf)).TakeWhile(Function(line) line.StartsWith("  ")))).
            Select(Function(frame) If(withColon, frame, frame.Replace(" dp", ""))).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub
End Class
