' Stand-in for Personify.AutomaticUpdates.dll, the main application that Personify.exe starts.
' The real one is a whole program outside this project; this one only says that it was started.
Public Class AutomaticUpdates

    Public Sub Start(args As String())
        Console.WriteLine("Personify.AutomaticUpdates stand-in {0} started with [{1}]", GetType(AutomaticUpdates).Assembly.GetName().Version, String.Join(" ", args))
    End Sub

End Class
