Imports XPressEntry

' Starts the library the way a caller does: connects to the service named on the command line,
' prints its status reports and a few of its notifications, makes one call, then shuts down.
Module Program

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.WriteLine("Usage: mono Example.exe HOST USER PASSWORD")
            Return 1
        End If

        Dim api As New cXPressEntryAPIServiceInterface(args(0), args(1), args(2), "Example", False, "XPressEntryService")
        AddHandler api.OnServiceStatusChanged, Sub(bConnected, iStatus, sMsg) Console.WriteLine("Service status: {0} {1}: {2}", If(bConnected, "available", "unavailable"), iStatus, sMsg)
        AddHandler api.OnMessageToClients, Sub(sMsg) Console.WriteLine("Message to clients: " & sMsg)
        AddHandler api.ActivityCreated, Sub(lst) Console.WriteLine("Activities created: " & lst.Count)
        AddHandler api.OnAlertEvents, Sub(lst, iQueueCount) Console.WriteLine("Alerts: {0}, {1} queued", lst.Count, iQueueCount)
        AddHandler api.OnShowErrorMessageEvent, Sub(sMsg) Console.WriteLine("Error message: " & sMsg)

        Dim sErr As String = ""
        Dim status = api.CheckServiceConnection(True, sErr)
        Console.WriteLine("CheckServiceConnection: {0}: {1}", status, sErr)

        Try
            Dim role = api.GetLoggedInRole()
            Console.WriteLine("GetLoggedInRole: " & If(role Is Nothing, "none", role.ToString()))
        Catch ex As Exception
            Console.WriteLine("GetLoggedInRole failed: {0}: {1}", ex.GetType().Name, ex.Message)
        End Try

        ' Gives the availability check time to report.
        System.Threading.Thread.Sleep(5000)
        api.StopRunningCheck()
        api.Dispose()
        Return 0
    End Function

End Module
