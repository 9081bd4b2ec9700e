' Forwards API requests and relays service-side event notifications for this class. Picture
' lookup, certificate renewal, HTTP cache control and map view summaries go through
' _XPressEntryAPIInstance(False). The Async data-object queries go straight to
' _XPressEntryAPIClient, each with a CancellationTokenProxy. Every callback method does nothing
' but raise a matching event, so subscribers get the payload unchanged. No state is kept here;
' results, sErr text and exceptions all come from the object being called.
Imports System.ServiceModel
Imports XPressEntry
Imports Ralvaria.Models
Imports ServiceModel.Cancellation
Imports System.Windows.Forms
Imports System.Threading
Imports Ralvaria.Utilities
Imports System.Security.Principal

Partial Public Class cXPressEntryAPIServiceInterface
    Implements IXPressEntryAPI
    Implements IXPressEntryAPICallbacks
    Implements IXPressEntryEventsCallbacks
    Implements IRalvariaRFIDCallbacks
    Implements IDisposable


#Region "Methods"

    Public Function GetPictures(lstUserIds As List(Of Integer), lstPictureIds As List(Of Integer), bPicture As Boolean, bThumbnail As Boolean, bTiny As Boolean, ByRef sErr As String) As List(Of PictureData) Implements IXPressEntryAPI.GetPictures
        ' All arguments pass through unchanged, including the ByRef sErr, so any error text the
        ' instance writes reaches the caller directly.
        Return _XPressEntryAPIInstance(False).GetPictures(lstUserIds, lstPictureIds, bPicture, bThumbnail, bTiny, sErr)
    End Function

    Public Function CheckAndRenewLetsEncryptCertificate() As Task(Of Boolean) Implements IXPressEntryAPI.CheckAndRenewLetsEncryptCertificate
        ' The instance's Task is returned without awaiting it, so completion and any fault show up
        ' only when the caller awaits it.
        Return _XPressEntryAPIInstance(False).CheckAndRenewLetsEncryptCertificate()
    End Function

    Public Sub ReaderLocationUpdatedCallback(rLoc As ReaderLocationData) Implements IXPressEntryEventsCallbacks.ReaderLocationUpdatedCallback
        ' RaiseEvent does nothing when there are no subscribers; when there are, handlers run
        ' synchronously before this callback returns, so a slow handler delays the caller.
        RaiseEvent ReaderLocationUpdated(rLoc)
    End Sub

    Public Sub ActivityCreatedCallback(lst As List(Of ActivityData)) Implements IXPressEntryEventsCallbacks.ActivityCreatedCallback
        ' The list reference is handed on as is, so handlers see, and could alter, the same list
        ' the callback received.
        RaiseEvent ActivityCreated(lst)
    End Sub

    Public Sub AlarmCreatedCallback(alarmData As AlarmActivityData) Implements IXPressEntryEventsCallbacks.AlarmCreatedCallback
        RaiseEvent AlarmCreated(alarmData)
    End Sub

    Public Sub AlarmUpdatedCallback(lst As List(Of AlarmActivityData)) Implements IXPressEntryEventsCallbacks.AlarmUpdatedCallback
        RaiseEvent AlarmUpdated(lst)
    End Sub

    Public Sub DataObjectsChangedCallBack(lst As List(Of BaseData)) Implements IXPressEntryEventsCallbacks.DataObjectsChangedCallBack
        ' Changed and deleted objects arrive on separate callbacks, so subscribers must handle
        ' both events to track the full set of changes.
        RaiseEvent DataObjectsChanged(lst)
    End Sub

    Public Sub DataObjectsDeletedCallBack(lst As List(Of BaseData)) Implements IXPressEntryEventsCallbacks.DataObjectsDeletedCallBack
        RaiseEvent DataObjectsDeleted(lst)
    End Sub

    Public Sub SettingsSaved(settings As cSettingsVariables) Implements IXPressEntryEventsCallbacks.SettingsSaved
        ' The settings object is relayed as received, with no copy or validation.
        RaiseEvent OnSettingsSaved(settings)
    End Sub

    Public Sub UDFsUpdated(lUDFs As List(Of UDFData)) Implements IXPressEntryEventsCallbacks.UDFsUpdated
        RaiseEvent OnUDFsUpdated(lUDFs)
    End Sub

    Public Sub NewQuestionnaireActivity() Implements IXPressEntryEventsCallbacks.NewQuestionnaireActivity
        RaiseEvent OnNewQuestionnaireActivity()
    End Sub

    Public Sub ClearHTTPServiceCache() Implements IXPressEntryAPI.ClearHTTPServiceCache
        ' This cache operation and the two below return nothing, so the caller gets no report of
        ' success here.
        _XPressEntryAPIInstance(False).ClearHTTPServiceCache()
    End Sub

    Public Sub DumpHTTPServiceCache(sTable As String) Implements IXPressEntryAPI.DumpHTTPServiceCache
        _XPressEntryAPIInstance(False).DumpHTTPServiceCache(sTable)
    End Sub

    Public Sub SetDebugHTTPCacheForTable(sTable As String, iLevel As Integer, bEnabled As Boolean) Implements IXPressEntryAPI.SetDebugHTTPCacheForTable
        _XPressEntryAPIInstance(False).SetDebugHTTPCacheForTable(sTable, iLevel, bEnabled)
    End Sub

    Public Sub OnUserHistoryClicked(filterString As String)
        ' This and OnShowErrorMessage are not interface members; they let local code raise these
        ' events through this class.
        RaiseEvent OnUserHistoryClickedEvent(filterString)
    End Sub

    Public Sub OnShowErrorMessage(smsg As String)
        RaiseEvent OnShowErrorMessageEvent(smsg)
    End Sub

    Public Function GetMapViewSummary(ByRef mvd As MapViewSummaryData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.GetMapViewSummary
        ' Because mvd is ByRef, the instance may fill it in or replace it, and the caller sees
        ' that change after the call.
        Return _XPressEntryAPIInstance(False).GetMapViewSummary(mvd, sErr)
    End Function

    Public Function GetMapViewSummaries(iMapViewID As Integer, ByRef sErr As String) As List(Of MapViewSummaryData) Implements IXPressEntryAPI.GetMapViewSummaries
        Return _XPressEntryAPIInstance(False).GetMapViewSummaries(iMapViewID, sErr)
    End Function

    Public Function AsyncFindDataObjects(tName As modXPEModelDataTypes.ApplicationDataTypes, sFilters As String, iLimit As Integer, iOffset As Integer, sOrder As String, cancellationToken As CancellationTokenProxy) As Task(Of List(Of BaseData)) Implements IXPressEntryAPI.AsyncFindDataObjects
        ' The async queries bypass the instance and use the client; the token proxy goes through
        ' unchanged, so cancellation depends on how the client honours it.
        Return _XPressEntryAPIClient.AsyncFindDataObjects(tName, sFilters, iLimit, iOffset, sOrder, cancellationToken)
    End Function

    Public Function AsyncGetDataObject(XPEType As modXPEModelDataTypes.ApplicationDataTypes, iXPressEntryID As Integer, cancellationToken As CancellationTokenProxy) As Task(Of BaseData) Implements IXPressEntryAPI.AsyncGetDataObject
        Return _XPressEntryAPIClient.AsyncGetDataObject(XPEType, iXPressEntryID, cancellationToken)
    End Function

    Public Function AsyncGetDataObjectCount(tName As modXPEModelDataTypes.ApplicationDataTypes, sField As String, sFilters As String, cancellationToken As CancellationTokenProxy) As Task(Of Integer) Implements IXPressEntryAPI.AsyncGetDataObjectCount
        Return _XPressEntryAPIClient.AsyncGetDataObjectCount(tName, sField, sFilters, cancellationToken)
    End Function

    Public Function AsyncGetDataObjectAndDepedencies(XPEType As modXPEModelDataTypes.ApplicationDataTypes, bGetDeleted As Boolean, bGetDeletedDependencies As Boolean, iRecordID As Integer, cancellationToken As CancellationTokenProxy) As Task(Of BaseData) Implements IXPressEntryAPI.AsyncGetDataObjectAndDepedencies
        ' The two deleted flags and the record ID pass through untouched; which deleted records
        ' are included is decided by the client.
        Return _XPressEntryAPIClient.AsyncGetDataObjectAndDepedencies(XPEType, bGetDeleted, bGetDeletedDependencies, iRecordID, cancellationToken)
    End Function

#End Region

End Class
