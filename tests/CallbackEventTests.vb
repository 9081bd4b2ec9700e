Imports Ralvaria.Models
Imports Ralvaria.Utilities.Logging
Imports XPressEntry

''' <summary>
''' seen records what every handler receives, in the order the events fire. The assert comes
''' straight after the calls, so it expects each event to be raised before its call returns.
''' </summary>
Public Class CallbackEventTests

    <Fact>
    Public Sub ServiceCallbacksRaiseTheMatchingEventsWithTheSameArguments()
        Dim svc As New cXPressEntryAPIServiceInterface("localhost", "user", "pass", "Tests", False, "XPressEntryService", False)
        Dim seen As New List(Of Object)
        ' This same list instance goes to ActivityCreatedCallback and into the expected array.
        Dim activities As New List(Of ActivityData)
        AddHandler svc.OnMessageToClients, Sub(sMsg) seen.Add(sMsg)
        ' Only the count is recorded, so the empty alert list passed below is not checked.
        AddHandler svc.OnAlertEvents, Sub(lst, iCount) seen.Add(iCount)
        AddHandler svc.ActivityCreated, Sub(lst) seen.Add(lst)
        AddHandler svc.OnEventModified, Sub(iEventID) seen.Add(iEventID)
        ' Joining the IP and the reader number checks that the third and fifth arguments arrive
        ' unchanged. The level, message and type are not checked.
        AddHandler svc.OnRFIDMessage, Sub(lvl, sMsg, sIP, iType, iReader) seen.Add(sIP & "/" & iReader)
        AddHandler svc.OnShowErrorMessageEvent, Sub(sMsg) seen.Add(sMsg)
        AddHandler svc.OnUserHistoryClickedEvent, Sub(sFilter) seen.Add(sFilter)

        ' Called through the callback interfaces, as the service's duplex channel calls them.
        CType(svc, IXPressEntryAPICallbacks).MessageToClients("hello")
        CType(svc, IXPressEntryAPICallbacks).AlertEvents(New List(Of AlertData), 3)
        CType(svc, IXPressEntryEventsCallbacks).ActivityCreatedCallback(activities)
        CType(svc, IXPressEntryEventsCallbacks).EventModified(42)
        CType(svc, IRalvariaRFIDCallbacks).RFIDMessage(LOG_TYPE.Info, "tag", "reader1:5084", 2, 9)
        CType(svc, IXPressEntryAPICallbacks).ShowErrorMessage("boom")
        ' The class's own relays, which make no server call.
        svc.OnUserHistoryClicked("UserID = 7")
        ' This raises the same OnShowErrorMessageEvent as ShowErrorMessage did, so "local" follows
        ' "boom".
        svc.OnShowErrorMessage("local")

        ' There are eight expected entries for the eight calls, in call order.
        Assert.Equal(New Object() {"hello", 3, activities, 42, "reader1:5084/9", "boom", "UserID = 7", "local"}, seen.ToArray())
    End Sub

End Class
