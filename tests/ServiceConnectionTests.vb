Imports System.Collections.Concurrent
Imports System.Threading
Imports XPressEntry

' No service listens here, so every check ends in a report that the service is unavailable.
Public Class ServiceConnectionTests

    ''' <summary>
    ''' With bUseTimer True the check starts on construction, since the Dispose test gets reports
    ''' without calling StartRunningCheck.
    ''' </summary>
    Private Shared Function NewClient(bUseTimer As Boolean) As cXPressEntryAPIServiceInterface
        Return New cXPressEntryAPIServiceInterface("localhost", "user", "pass", "Tests", False, "XPressEntryService", bUseTimer)
    End Function

    <Fact>
    Public Sub CheckServiceConnectionReportsNoServiceWithAMessage()
        Dim sErr As String = ""
        Dim status = NewClient(False).CheckServiceConnection(True, sErr)
        ' Any status other than Connected passes, but the error text must be filled in.
        Assert.NotEqual(modXPEDataTypes.CONNECTION_STATUS.Connected, status)
        Assert.False(String.IsNullOrEmpty(sErr))
    End Sub

    <Fact>
    Public Sub UnsubscribeWithoutAChannelReportsDisconnected()
        Dim svc = NewClient(False)
        Dim reports As New List(Of String)
        ' The handler flattens the three arguments into one string. The Boolean becomes "False"
        ' and the enum gives its member name.
        AddHandler svc.OnServiceStatusChanged, Sub(bConnected, iStatus, sMsg) reports.Add(bConnected & " " & iStatus.ToString() & " " & sMsg)
        svc.UnsubscribeClient()
        ' Exactly one report is expected.
        Assert.Equal({"False Disconnected Service Disconnected"}, reports.ToArray())
        Assert.False(svc.Subscribed)
    End Sub

    <Fact>
    Public Sub AvailabilityCheckReportsUnavailableUntilStopped()
        Dim svc = NewClient(False)
        svc.StartRunningCheck()
        ' The stop method is passed as an Action, so the helper can end the check by either
        ' StopRunningCheck or Dispose.
        AssertReportsUnavailableUntil(svc, AddressOf svc.StopRunningCheck)
    End Sub

    <Fact>
    Public Sub DisposeStopsTheAvailabilityCheck()
        Dim svc = NewClient(True)
        AssertReportsUnavailableUntil(svc, AddressOf svc.Dispose)
    End Sub

    ' The check's first pass comes 500 ms after it starts, so the handler is attached in time.
    Private Shared Sub AssertReportsUnavailableUntil(svc As cXPressEntryAPIServiceInterface, stopCheck As Action)
        Dim reports As New ConcurrentQueue(Of Boolean)
        AddHandler svc.OnServiceStatusChanged,
            Sub(bConnected, iStatus, sMsg) reports.Enqueue(Not bConnected AndAlso iStatus <> modXPEDataTypes.CONNECTION_STATUS.CONNECTION_OK AndAlso sMsg <> "")
        Dim deadline = Date.UtcNow.AddSeconds(5)
        ' The loop polls every 50 ms for up to 5 s until the first report arrives.
        While reports.IsEmpty AndAlso Date.UtcNow < deadline
            Thread.Sleep(50)
        End While
        Assert.False(reports.IsEmpty, "no report within 5 s")
        Assert.DoesNotContain(False, reports)
        stopCheck()
        ' The count is taken right after stopping. Any later pass would add a report during the
        ' 2600 ms wait and change the count.
        Dim reported = reports.Count
        Thread.Sleep(2600)
        Assert.Equal(reported, reports.Count)
    End Sub

End Class
