Imports System.IO

' Runs Personify.exe, as a user does, in a folder of its own.
Public Module TestInstall

    Public ReadOnly BuildFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function NewFolder() As String
        ' The "N" format gives 32 hex digits without hyphens, so every call gets its own folder;
        ' folders are left in place afterwards.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "personify-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    Public Function CopyFromBuild(Folder As String, ParamArray FileNames() As String) As String
        For Each FileName As String In FileNames
            ' Overwrite is on, so an existing file of that name is replaced.
            File.Copy(Path.Combine(BuildFolder, FileName), Path.Combine(Folder, FileName), True)
        Next
        Return Folder
    End Function

    ' Starts mono Personify.exe and returns everything written to standard output, by it and by a restarted launcher.
    Public Function RunPersonify(Folder As String, WorkingDirectory As String, ParamArray Args() As String) As String
        ' The exe path is quoted so spaces in the temp path survive, but Args are joined unquoted,
        ' so no argument may contain a space.
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "Personify.exe") & """ " & String.Join(" ", Args))
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.WorkingDirectory = WorkingDirectory
        Using Launcher As Process = Process.Start(Info)
            ' Output is read before waiting so the child never blocks on a full pipe; the task
            ' ends only at end of stream, after every process still holding the pipe has closed
            ' it.
            Dim Output As Task(Of String) = Launcher.StandardOutput.ReadToEndAsync()
            ' After 60 seconds the launcher is killed and the test fails with the message.
            If Not Output.Wait(60000) Then
                Launcher.Kill()
                Assert.True(False, "Personify.exe did not finish; is a message box open?")
            End If
            Return Output.Result
        End Using
    End Function

End Module
