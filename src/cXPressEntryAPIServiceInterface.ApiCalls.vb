' Exposes the XPressEntry API, muster, RFID-reader and callback interfaces on one object by
' passing nearly every call, with its arguments in the same order, to the object returned by
' _XPressEntryAPIInstance and handing back that object's result as is. ByRef arguments such as
' sErr are passed straight through, so anything the callee writes to them reaches the original
' caller. RFIDMessage, ShowErrorMessage and EventModified instead raise events on this class,
' whose handlers run synchronously on the calling thread. SilentPing is the only forwarder that
' passes True to _XPressEntryAPIInstance; all others pass False. Dispose tears down in a fixed
' order: it calls StopRunning on m_cCheckIfServiceIsAvailable, unsubscribes from the service while
' the channel is open, then closes or aborts _XPressEntryAPIClient and clears it.
Option Explicit On

Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports XPressEntry
Imports Ralvaria.Models
Imports System.Windows.Forms
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Utilities

Partial Public Class cXPressEntryAPIServiceInterface
    Implements IXPressEntryAPI
    Implements IXPressEntryAPICallbacks
    Implements IXPressEntryEventsCallbacks
    Implements IRalvariaRFIDCallbacks
    Implements IDisposable



    ''' <summary>
    ''' Raised locally instead of being forwarded. Handlers run synchronously on whatever thread
    ''' invoked this method, so a handler that updates a form must marshal to the UI thread itself.
    ''' If no handler is attached, the call does nothing.
    ''' </summary>
    Public Sub RFIDMessage(logLevel As LOG_TYPE, sMsg As String, sIPAndPort As String, iRFIDType As Integer, iReaderID As Integer) Implements IRalvariaRFIDCallbacks.RFIDMessage
        RaiseEvent OnRFIDMessage(logLevel, sMsg, sIPAndPort, iRFIDType, iReaderID)
    End Sub


    'Clean up Start
#Region " IDisposable Support "
    ''' <summary>
    ''' Does the real teardown for both entry points: disposing is True when called from Dispose().
    ''' When it is False, all managed cleanup is skipped and the object is only marked disposed. A
    ''' derived override should call this base version so the channel teardown still happens.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Once a Dispose has completed, disposedValue is True and later calls fall straight
        ' through. This means StopRunning, UnsubscribeClient and Close do not run a second time.
        If Not Me.disposedValue Then
            ' Everything inside touches other managed objects (the checker and the WCF channel),
            ' so it runs only on the disposing = True path.
            If disposing Then

                ' Stopped first, before the channel is unsubscribed or closed. The field may be
                ' Nothing, in which case there is nothing to stop.
                If m_cCheckIfServiceIsAvailable IsNot Nothing Then m_cCheckIfServiceIsAvailable.StopRunning()

                ' UnsubscribeClient is itself a call over the channel, so it has to come before
                ' Close: WCF rejects calls on a closed channel. It is attempted only while the
                ' channel is Opened, and skipped when this client never subscribed. A service
                ' that has gone away makes it fail; the channel is still closed or aborted below.
                If m_bSubscribed AndAlso _XPressEntryAPIClient IsNot Nothing AndAlso _XPressEntryAPIClient.State = System.ServiceModel.CommunicationState.Opened Then
                    ' The filter swallows only CommunicationException and TimeoutException. Any
                    ' other exception leaves Dispose at this point, so the channel is not closed
                    ' and disposedValue stays False.
                    Try
                        ' Sent while the channel is still Opened, as the guard above requires.
                        ' m_bSubscribed is not reset here; the channel is dropped below instead.
                        _XPressEntryAPIClient.UnsubscribeClient()
                    Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException
                    End Try
                End If

                'Close
                If _XPressEntryAPIClient IsNot Nothing Then
                    ' An Opened channel is closed; a channel in any other state, or one whose
                    ' Close fails, is aborted. The field is cleared either way.
                    Try
                        ' Close is a graceful shutdown and is valid only from Opened. A channel
                        ' that is Faulted, Created or already Closing goes to Abort, which tears
                        ' it down immediately.
                        If _XPressEntryAPIClient.State = System.ServiceModel.CommunicationState.Opened Then
                            ' If Close throws one of the filtered exceptions, control jumps to the
                            ' Catch and the channel is aborted instead. Other exception types
                            ' escape Dispose before the field is cleared.
                            _XPressEntryAPIClient.Close()
                        Else
                            ' Abort does not wait for the other side. This is what lets Dispose
                            ' finish quickly on a faulted channel.
                            _XPressEntryAPIClient.Abort()
                        End If
                    Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException
                        ' A Close that failed part-way can leave the channel unusable. Abort
                        ' forces it into the Closed state so no half-open connection remains.
                        _XPressEntryAPIClient.Abort()
                    End Try
                    ' Clearing the field means any later code that checks _XPressEntryAPIClient
                    ' for Nothing treats the client as gone.
                    _XPressEntryAPIClient = Nothing
                End If
            End If
        End If
        ' Set outside the disposing check so the disposing = False path also marks the object as
        ' disposed. It is reached only when nothing above threw an unfiltered exception.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Passing True runs the full managed teardown in Dispose(Boolean).
        Dispose(True)
        ' Tells the runtime that finalization is no longer needed for this object, because cleanup
        ' has already run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    'Clean up End

#Region "IXPressEntryAPI Implementation"

    '********
    'Enrollment Handheld
    Function IsBadgeNumberInUse(sBadge As String, sUserID As String, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.IsBadgeNumberInUse
        ' The Boolean answer and any sErr text come straight from the callee; sUserID is passed
        ' through as a string without conversion.
        Return (_XPressEntryAPIInstance(False).IsBadgeNumberInUse(sBadge, sUserID, sErr))
    End Function
    ''' <summary>
    ''' sErr is Optional ByRef. A caller that omits it gets a temporary in its place, so any error
    ''' text the callee writes is discarded.
    ''' </summary>
    Function DeleteBadge(iID As Integer, Optional ByRef sErr As String = "") As Boolean Implements IXPressEntryAPI.DeleteBadge
        ' iID is forwarded unchanged. Whether the ID exists is not checked here.
        Return (_XPressEntryAPIInstance(False).DeleteBadge(iID, sErr))
    End Function
    ''' <summary>
    ''' Returns the callee's list reference as is; sErr is ByRef and carries back any error text.
    ''' </summary>
    Function GetAllReaders(ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPI.GetAllReaders
        Return (_XPressEntryAPIInstance(False).GetAllReaders(sErr))
    End Function
    ''' <summary>
    ''' iReaderID defaults to -1 when omitted, and that -1 is forwarded literally; what it selects
    ''' is decided by the callee.
    ''' </summary>
    Function GetIDScanReaderCount(ByRef sErr As String, Optional iReaderID As Integer = -1) As Integer Implements IXPressEntryAPI.GetIDScanReaderCount
        Return _XPressEntryAPIInstance(False).GetIDScanReaderCount(sErr, iReaderID)
    End Function
    Function GetIDScanLicense(ByRef sErr As String) As String Implements IXPressEntryAPI.GetIDScanLicense
        ' Returns the callee's string unchanged; sErr carries back any error text.
        Return _XPressEntryAPIInstance(False).GetIDScanLicense(sErr)
    End Function

    ''' <summary>
    ''' Same shape as GetIDScanLicense, but calls the callee's GetIDScanMRZLicense.
    ''' </summary>
    Function GetIDScanMRZLicense(ByRef sErr As String) As String Implements IXPressEntryAPI.GetIDScanMRZLicense
        Return _XPressEntryAPIInstance(False).GetIDScanMRZLicense(sErr)
    End Function

    ''' <summary>
    ''' Returns the callee's integer count; sErr is ByRef so failures can be reported alongside the
    ''' number.
    ''' </summary>
    Function GetIDScanLicenseCount(ByRef sErr As String) As Integer Implements IXPressEntryAPI.GetIDScanLicenseCount
        Return _XPressEntryAPIInstance(False).GetIDScanLicenseCount(sErr)
    End Function
    ''' <summary>
    ''' Both flags are forwarded as given. With both False, the callee receives no filter request
    ''' from this layer.
    ''' </summary>
    Function GetFilteredReaders(bRFIDOnly As Boolean,
                                bEnabledOnly As Boolean,
                                Optional ByRef sErr As String = "") As List(Of ReaderData) Implements IXPressEntryAPI.GetFilteredReaders
        ' sErr is Optional ByRef, so callers that omit it lose any error text.
        Return (_XPressEntryAPIInstance(False).GetFilteredReaders(bRFIDOnly, bEnabledOnly, sErr))
    End Function
    '***********
    'Badge Managment Table
    Public Function GetBadges(iLimit As Integer, iOffset As Integer, iID As Integer, Optional ByRef sErr As String = "") As List(Of BadgeData) Implements IXPressEntryAPI.GetBadges
        ' iLimit, iOffset and iID are passed without any bounds or sign checks here. Paging rules
        ' belong to the callee.
        Return _XPressEntryAPIInstance(False).GetBadges(iLimit, iOffset, iID, sErr)
    End Function
    ''' <summary>
    ''' Several Optional ByRef parameters exist here. When iTotalAvailable is omitted, a temporary
    ''' starting at -1 is used and the total the callee reports is lost to the caller.
    ''' </summary>
    Function GetUsers(iLimit As Integer, iOffset As Integer, Optional iID As Integer = -1, Optional ByRef sErr As String = "", Optional sFilter As String = "", Optional ByRef iTotalAvailable As Integer = -1, Optional bLoadUDFs As Boolean = False) As List(Of UserData) Implements IXPressEntryAPI.GetUsers
        Return (_XPressEntryAPIInstance(False).GetUsers(iLimit, iOffset, iID, sErr, sFilter, iTotalAvailable, bLoadUDFs))
    End Function
    ''' <summary>
    ''' iPage and iTotal are ByRef, so the page number and total the callee assigns flow back to the
    ''' caller. A caller can feed the returned iPage into the next call to continue paging.
    ''' </summary>
    Function GetUsersWithIncrement(iUserID As Integer, iLImit As Integer, ByRef iPage As Integer, sFilter As String, ByRef iTotal As Integer, Optional ByRef sErr As String = "") As List(Of UserData) Implements IXPressEntryAPI.GetUsersWithIncrement
        Return (_XPressEntryAPIInstance(False).GetUsersWithIncrement(iUserID, iLImit, iPage, sFilter, iTotal, sErr))
    End Function
    ''' <summary>
    ''' This overload takes only paging arguments. The overload further down with a filter type and
    ''' date is a separate method chosen by its parameter list.
    ''' </summary>
    Public Function GetBadgeActivity(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of ActivityData) Implements IXPressEntryAPI.GetBadgeActivity
        Return (_XPressEntryAPIInstance(False).GetBadgeActivity(iLimit, iOffset, sErr))
    End Function
    ''' <summary>
    ''' lUDFs defaults to Nothing and is forwarded as Nothing when omitted.
    ''' </summary>
    Function GetBadgeActivityDataTable(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "", Optional lUDFs As List(Of UDFData) = Nothing) As DataTable Implements IXPressEntryAPI.GetBadgeActivityDataTable
        Return (_XPressEntryAPIInstance(False).GetBadgeActivityDataTable(iLimit, iOffset, sErr, lUDFs))
    End Function
    ''' <summary>
    ''' iLimit and iOffset pass straight through; sErr is Optional ByRef.
    ''' </summary>
    Function GetAlerts(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of AlertData) Implements IXPressEntryAPI.GetAlerts
        Return (_XPressEntryAPIInstance(False).GetAlerts(iLimit, iOffset, sErr))
    End Function
    ''' <summary>
    ''' searchFilter is forwarded as the same object the caller passed in.
    ''' </summary>
    Function GetAlarms(searchFilter As SearchFilterData,
                       Optional ByRef sErr As String = "") As List(Of AlarmActivityData) Implements IXPressEntryAPI.GetAlarms
        Return (_XPressEntryAPIInstance(False).GetAlarms(searchFilter, sErr))
    End Function
    ''' <summary>
    ''' bTotal is passed through as given; the returned count is the callee's integer unchanged.
    ''' </summary>
    Function GetAlarmsCount(bTotal As Boolean, searchFilter As SearchFilterData, Optional ByRef sErr As String = "") As Integer Implements IXPressEntryAPI.GetAlarmsCount
        Return (_XPressEntryAPIInstance(False).GetAlarmsCount(bTotal, searchFilter, sErr))
    End Function
    ''' <summary>
    ''' No error channel exists on this call; failure is visible only through the False result.
    ''' </summary>
    Function UpdateAlarms(bAcknowledge As Boolean, lstAlarmIDs As List(Of Integer)) As Boolean Implements IXPressEntryAPI.UpdateAlarms
        Return (_XPressEntryAPIInstance(False).UpdateAlarms(bAcknowledge, lstAlarmIDs))
    End Function
    ''' <summary>
    ''' bDeleteBadge defaults to False. iBadgeId is ByRef starting at -1, so the ID the callee
    ''' assigns reaches the caller only when an argument is supplied.
    ''' </summary>
    Function SaveOrUpdateBadge(bd As BadgeData,
                               Optional ByRef sErr As String = "",
                               Optional bDeleteBadge As Boolean = False,
                               Optional ByRef iBadgeId As Integer = -1) As Boolean Implements IXPressEntryAPI.SaveOrUpdateBadge
        Return (_XPressEntryAPIInstance(False).SaveOrUpdateBadge(bd, sErr, bDeleteBadge, iBadgeId))
    End Function
    ''' <summary>
    ''' With no arguments, this forwards bAcknowledge = True and iID = -1.
    ''' </summary>
    Function UpdateAlerts(Optional bAcknowledge As Boolean = True, Optional iID As Integer = -1) As Boolean Implements IXPressEntryAPI.UpdateAlerts
        Return (_XPressEntryAPIInstance(False).UpdateAlerts(bAcknowledge, iID))
    End Function
    '********
    'LoggedIn User
    Function GetLoggedInRole() As LoggedInUserRoleData Implements IXPressEntryAPI.GetLoggedInRole
        ' The callee's GetLoggedInRole is called without parentheses. VB still invokes it, since
        ' it is a parameterless member.
        Return (_XPressEntryAPIInstance(False).GetLoggedInRole)
    End Function
    Public Function GetSettingsData() As SettingsData Implements IXPressEntryAPI.GetSettingsData
        ' Settings are fetched from the callee on every call; nothing is cached in this class.
        Return _XPressEntryAPIInstance(False).GetSettingsData()
    End Function
    ''' <summary>
    ''' sReaderName is ByRef, so the name the callee settles on comes back to the caller. The
    ''' Integer result is the callee's value unchanged.
    ''' </summary>
    Function FindOrCreateClientReader(sComputerName As String, sGuid As String, ByRef sReaderName As String) As Integer Implements IXPressEntryAPI.FindOrCreateClientReader
        Return (Me._XPressEntryAPIInstance(False).FindOrCreateClientReader(sComputerName, sGuid, sReaderName))
    End Function
    Function GetBadgePrintingDatatable(ByVal iUserID As Integer, ByVal iBadgeID As Integer, ByRef sErr As String) As DataTable Implements IXPressEntryAPI.GetBadgePrintingDatatable
        ' iUserID and iBadgeID are declared ByVal explicitly, so only sErr can return a value to
        ' the caller.
        Return Me._XPressEntryAPIInstance(False).GetBadgePrintingDatatable(iUserID, iBadgeID, sErr)
    End Function

#End Region

#Region "IRalvariaRFIDReaders Implementation"

    ''' <summary>
    ''' The reader state is the callee's integer. sIP is ByRef and can return the reader's address
    ''' string.
    ''' </summary>
    Function RFID_GetReaderState(iReaderID As Integer, ByRef sIP As String) As Integer Implements IRalvariaRFIDReaders.RFID_GetReaderState
        Return _XPressEntryAPIInstance(False).RFID_GetReaderState(iReaderID, sIP)
    End Function

    Sub RFID_NotifyReaderActuateRelay(bOpenGate As Boolean, iReaderID As Integer, iAntennaId As Integer, iSeconds As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReaderActuateRelay
        ' All four arguments are forwarded unchanged; iSeconds is not range-checked here.
        _XPressEntryAPIInstance(False).RFID_NotifyReaderActuateRelay(bOpenGate, iReaderID, iAntennaId, iSeconds)
    End Sub
    ''' <summary>
    ''' Notifies a reader (or all readers if ReaderID = -1) when then need to disconnect i.e when the reader details have been updated.
    ''' </summary>
    Sub RFID_NotifyReadersDisconnect(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersDisconnect
        ' The -1 "all readers" case described above is not special-cased here; -1 is forwarded
        ' like any other ID.
        _XPressEntryAPIInstance(False).RFID_NotifyReadersDisconnect(iReaderID)
    End Sub

    ''' <summary>
    ''' Notifies a reader (or all readers if ReaderID = -1) when it has been removed from the database
    ''' so that it can remove itself from the list of current readers
    ''' </summary>
    Sub RFID_NotifyReadersRemoval(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersRemoval
        ' Forwards the ID as is, including -1.
        _XPressEntryAPIInstance(False).RFID_NotifyReadersRemoval(iReaderID)
    End Sub

    ''' <summary>
    ''' Both lists default to Nothing. A call with no arguments forwards two Nothing values, and the
    ''' callee decides what that means.
    ''' </summary>
    Sub RFID_NotifyReadersToUpdatePersonel(Optional lsBadgeNo As List(Of BadgeData) = Nothing,
                                       Optional lsBadgesToDelete As List(Of String) = Nothing) Implements IRalvariaRFIDReaders.RFID_NotifyReadersToUpdatePersonel
        Me._XPressEntryAPIInstance(False).RFID_NotifyReadersToUpdatePersonel(lsBadgeNo, lsBadgesToDelete)
    End Sub

    Sub RFID_NotifyReadersToDeleteActivities(ByVal iReaderId As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersToDeleteActivities
        ' iReaderId is declared ByVal explicitly and forwarded unchanged.
        _XPressEntryAPIInstance(False).RFID_NotifyReadersToDeleteActivities(iReaderId)
    End Sub

    ''' <summary>
    ''' When called without an argument, this forwards -1 rather than a specific reader ID.
    ''' </summary>
    Sub RFID_UpdateOrCreateReaderThreadsFromDatabase(Optional iReaderID As Integer = -1) Implements IRalvariaRFIDReaders.RFID_UpdateOrCreateReaderThreadsFromDatabase
        _XPressEntryAPIInstance(False).RFID_UpdateOrCreateReaderThreadsFromDatabase(iReaderID)
    End Sub

    Sub RFID_NotifyReaderToRestoreFactoryDefaults(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReaderToRestoreFactoryDefaults
        ' Forwards the ID with no confirmation step at this layer.
        _XPressEntryAPIInstance(False).RFID_NotifyReaderToRestoreFactoryDefaults(iReaderID)
    End Sub
#End Region

#Region "IXPressEntryAPIControls Implementation"

    Sub DataManagerRestartAll() Implements IXPressEntryDataManagerControls.DataManagerRestartAll
        ' Takes no arguments and returns nothing; any failure surfaces only as an exception from
        ' the callee.
        _XPressEntryAPIInstance(False).DataManagerRestartAll()
    End Sub

    Sub DataManagerSettingsUpdated(DMGuid As Guid, htSettings As Hashtable) Implements IXPressEntryDataManagerControls.DataManagerSettingsUpdated
        ' DMGuid and the htSettings Hashtable reference are passed through together.
        _XPressEntryAPIInstance(False).DataManagerSettingsUpdated(DMGuid, htSettings)
    End Sub

    Sub DataManagerTableStateChanged(DMGuid As Guid, sKey As String, sValue As String) Implements IXPressEntryDataManagerControls.DataManagerTableStateChanged
        ' sKey and sValue are forwarded as raw strings with no parsing.
        _XPressEntryAPIInstance(False).DataManagerTableStateChanged(DMGuid, sKey, sValue)
    End Sub

    Sub DataManagerRunSync(DMGuid As Guid, st As modXPEModelDataTypes.SyncType) Implements IXPressEntryDataManagerControls.DataManagerRunSync
        ' The sync type value is forwarded as the enum the caller gave.
        _XPressEntryAPIInstance(False).DataManagerRunSync(DMGuid, st)
    End Sub

#End Region

#Region "IXPressEntryAPICallBackImplementation"

    Sub XPESettingsUpdated(settings As cSettingsVariables) Implements IXPressEntryAPICallbacks.XPESettingsUpdated
        ' The callee is given the settings object before its change tracking is reset.
        _XPressEntryAPIInstance(False).XPESettingsUpdated(settings)
        ' ClearChanges runs only after the callee has returned. If the two lines were swapped, the
        ' callee would see a settings object whose changes were already cleared. If the callee
        ' throws, this line is skipped and the changes stay recorded.
        settings.ClearChanges()
    End Sub

    Sub ServerActivityData(lActivityData As List(Of ActivityData)) Implements IXPressEntryAPICallbacks.ServerActivityData
        ' The activity list is forwarded as the caller's reference.
        _XPressEntryAPIInstance(False).ServerActivityData(lActivityData)
    End Sub

    Sub XPEUDFsUpdated(lUDFs As List(Of UDFData)) Implements IXPressEntryAPICallbacks.XPEUDFsUpdated
        ' Forwards the UDF list unchanged.
        _XPressEntryAPIInstance(False).XPEUDFsUpdated(lUDFs)
    End Sub
    Public Sub UsersHistoryClicked(sfilter As String) Implements IXPressEntryAPICallbacks.UsersHistoryClicked
        ' The filter string is forwarded without inspection.
        _XPressEntryAPIInstance(False).UsersHistoryClicked(sfilter)
    End Sub

    Public Sub ShowErrorMessage(sMsg As String) Implements IXPressEntryAPICallbacks.ShowErrorMessage
        ' Not forwarded. The message is raised to local OnShowErrorMessageEvent handlers only,
        ' synchronously on the calling thread.
        RaiseEvent OnShowErrorMessageEvent(sMsg)
    End Sub
    Sub UpdateCachedVersionsResponse() Implements IXPressEntryAPICallbacks.UpdateCachedVersionsResponse
        ' Takes no arguments and returns nothing; it only triggers the callee's method.
        _XPressEntryAPIInstance(False).UpdateCachedVersionsResponse()
    End Sub

    Sub RunStartupImportIfRequired() Implements IXPressEntryAPICallbacks.RunStartupImportIfRequired
        ' Whether an import is needed is decided entirely by the callee.
        _XPressEntryAPIInstance(False).RunStartupImportIfRequired()
    End Sub

    Function GetConnectedReaderStreams() As List(Of ReaderData) Implements IXPressEntryAPI.GetConnectedReaderStreams
        ' The only error channel is an exception, since there is no sErr parameter.
        Return (_XPressEntryAPIInstance(False).GetConnectedReaderStreams())
    End Function

    Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPI.GetAllHandhelds
        ' sErr is ByRef and required here, unlike the Optional sErr on several other methods.
        Return (_XPressEntryAPIInstance(False).GetAllHandhelds(sErr))
    End Function

    Function GetExternalReadersForPanel(iPanelID As Integer, ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPI.GetExternalReadersForPanel
        ' iPanelID is forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).GetExternalReadersForPanel(iPanelID, sErr))
    End Function

    Function GetAllDoors(ByRef sErr As String) As List(Of DoorData) Implements IXPressEntryAPI.GetAllDoors
        ' Returns the callee's door list as is.
        Return (_XPressEntryAPIInstance(False).GetAllDoors(sErr))
    End Function

#End Region

#Region "IXPressEntryMusterAPI Implementation"
    Function CancelMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.CancelMuster
        ' The Boolean result and sErr both come from the callee.
        Return (_XPressEntryAPIInstance(False).CancelMuster(iMusterSiteID, sErr))
    End Function
    Function FinishMuster(iMusterSiteID As Integer,
                          iExistingMusterID As Integer,
                          sMusterName As String,
                          sMusterDescription As String,
                          bExisting As Boolean,
                          ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.FinishMuster
        ' bExisting and iExistingMusterID are passed together so the callee can choose between the
        ' existing muster and the new name and description.
        Return (_XPressEntryAPIInstance(False).FinishMuster(iMusterSiteID, iExistingMusterID, sMusterName, sMusterDescription, bExisting, sErr))
    End Function
    Function GetMissingMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData) Implements IXPressEntryMusterAPI.GetMissingMusterUsers
        ' sFilter and iLimit are forwarded without checks.
        Return (_XPressEntryAPIInstance(False).GetMissingMusterUsers(iMusterSiteID, sFilter, iLimit, sErr))
    End Function
    Function GetMusterActivity(dMoreRecentThan As Date,
                               iMusterSite As Integer,
                               Optional sWhere As String = "",
                               Optional iRecordLimit As Integer = 200,
                               Optional bShowImages As Boolean = False) As DataTable Implements IXPressEntryMusterAPI.GetMusterActivity
        ' With the defaults, this forwards sWhere = "", iRecordLimit = 200 and bShowImages =
        ' False. There is no sErr, so failures arrive only as exceptions.
        Return (_XPressEntryAPIInstance(False).GetMusterActivity(dMoreRecentThan, iMusterSite, sWhere, iRecordLimit, bShowImages))
    End Function
    Function GetMusterSites(ByRef sErr As String) As List(Of MusterSiteData) Implements IXPressEntryMusterAPI.GetMusterSites
        ' sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).GetMusterSites(sErr))
    End Function
    Function GetScannedMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData) Implements IXPressEntryMusterAPI.GetScannedMusterUsers
        ' Returns MusterActivityData rather than UserData, unlike GetMissingMusterUsers above.
        Return (_XPressEntryAPIInstance(False).GetScannedMusterUsers(iMusterSiteID, sFilter, iLimit, sErr))
    End Function
    Function MusterUser(iMusterSiteID As Integer,
                        iStartZoneID As Integer,
                        iMusterZoneID As Integer,
                        dtTime As Date,
                        iUserID As Integer,
                        sUsername As String,
                        iBadgeID As Integer,
                        sBadgeNo As String,
                        iReaderID As Integer,
                        ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.MusterUser
        ' The ten arguments are passed positionally in exactly the declared order. Adding or
        ' reordering a parameter must be mirrored here, or values land in the wrong slots.
        Return (_XPressEntryAPIInstance(False).MusterUser(iMusterSiteID,
                                                   iStartZoneID,
                                                   iMusterZoneID,
                                                   dtTime,
                                                   iUserID,
                                                   sUsername,
                                                   iBadgeID,
                                                   sBadgeNo,
                                                   iReaderID,
                                                   sErr))
    End Function
    Function MusterUsers(lMusterActivities As List(Of MusterActivityData), ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.MusterUsers
        ' The whole activity list is handed over in one call.
        Return (_XPressEntryAPIInstance(False).MusterUsers(lMusterActivities, sErr))
    End Function
    Public Function ResetMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.ResetMuster
        ' Forwards the site ID unchanged.
        Return (_XPressEntryAPIInstance(False).ResetMuster(iMusterSiteID, sErr))
    End Function
#End Region

#Region "IXPressEntryEvents"
    Function SendHandheldControlMessage(lstReaderIDs As List(Of Integer), iControlMessage As Integer, ByVal iUserID As Integer,
                                        ByVal sMsg As String) As Boolean Implements IXPressEntryAPI.SendHandheldControlMessage
        ' iUserID and sMsg are ByVal. Only the Boolean result reports the outcome.
        Return _XPressEntryAPIInstance(False).SendHandheldControlMessage(lstReaderIDs, iControlMessage, iUserID, sMsg)
    End Function
    Function DeleteEvent(iEventID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteEvent
        ' sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).DeleteEvent(iEventID, sErr))
    End Function
    Function ListEvents(sSearchVal As String, bIncludeArchived As Boolean, bOnlyUpcomingEvents As Boolean, ByRef sErr As String) As List(Of EventData) Implements IXPressEntryAPI.ListEvents
        ' The two flags and the search text are forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).ListEvents(sSearchVal, bIncludeArchived, bOnlyUpcomingEvents, sErr))
    End Function
    Function LoadEvent(iEventID As Integer, ByRef sErr As String) As EventData Implements IXPressEntryAPI.LoadEvent
        ' Returns the callee's EventData, which may be whatever the callee returns on failure;
        ' sErr carries the reason.
        Return (_XPressEntryAPIInstance(False).LoadEvent(iEventID, sErr))
    End Function

    ''' <summary>
    ''' Ev is ByRef, so if the callee replaces the EventData, the caller's variable points to the
    ''' replacement afterwards.
    ''' </summary>
    Function SaveEvent(ByRef Ev As EventData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.SaveEvent
        Return (_XPressEntryAPIInstance(False).SaveEvent(Ev, sErr))
    End Function
    Function GetCompanies(ByRef sErr As String) As List(Of CompanyData) Implements IXPressEntryAPI.GetCompanies
        ' Forwards to the callee and returns its list.
        Return (_XPressEntryAPIInstance(False).GetCompanies(sErr))
    End Function
    Function GetGroups(ByRef sErr As String) As List(Of GroupData) Implements IXPressEntryAPI.GetGroups
        ' Forwards to the callee and returns its list.
        Return (_XPressEntryAPIInstance(False).GetGroups(sErr))
    End Function
    Function GetUsersForGroups(lstGroupIDs As List(Of Integer), ByRef serr As String) As List(Of UserData) Implements IXPressEntryAPI.GetUsersForGroups
        ' The error parameter is spelled serr here but works the same way as sErr elsewhere.
        Return (_XPressEntryAPIInstance(False).GetUsersForGroups(lstGroupIDs, serr))
    End Function
    Function GetZones(ByRef sErr As String) As List(Of ZoneData) Implements IXPressEntryAPI.GetZones
        ' Forwards to the callee and returns its list.
        Return (_XPressEntryAPIInstance(False).GetZones(sErr))
    End Function


    Function ListEventActivities(iEventID As Integer, ByRef sErr As String) As DataTable Implements IXPressEntryAPI.ListEventActivities
        ' Returns a DataTable rather than a typed list.
        Return (_XPressEntryAPIInstance(False).ListEventActivities(iEventID, sErr))
    End Function

    Function GetGroupUsers(ByRef sErr As String) As List(Of GroupUserData) Implements IXPressEntryAPI.GetGroupUsers
        ' Forwards to the callee and returns its list.
        Return (_XPressEntryAPIInstance(False).GetGroupUsers(sErr))
    End Function

    Function DeleteEventActivities(lstActivityIDs As List(Of Integer), ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteEventActivities
        ' All IDs go to the callee in one list. Any partial-failure handling is the callee's
        ' concern.
        Return (_XPressEntryAPIInstance(False).DeleteEventActivities(lstActivityIDs, sErr))
    End Function
    ''' <summary>
    ''' Use this to inform clients that events have changed and they need to reload them
    ''' </summary>
    ''' <param name="iEventID"></param>
    ''' <remarks></remarks>
    Sub EventModified(iEventID As Integer) Implements IXPressEntryEventsCallbacks.EventModified
        ' Raised locally rather than forwarded. OnEventModified handlers receive the ID unchanged
        ' and run synchronously on the calling thread.
        RaiseEvent OnEventModified(iEventID)
    End Sub

    Function ListSpecificEventActivities(lst As List(Of Integer), ByRef sErr As String) As DataTable Implements IXPressEntryAPI.ListSpecificEventActivities
        ' lst is forwarded as the caller's list.
        Return (_XPressEntryAPIInstance(False).ListSpecificEventActivities(lst, sErr))
    End Function

    ''' <summary>
    ''' An omitted Date parameter defaults to Nothing, which in VB is Date.MinValue. dtTo precedes
    ''' dtFrom in both this signature and the forwarded call, so the two dates keep their positions.
    ''' </summary>
    Function GetQuestionnaireHistory(lstActFormID As List(Of Integer),
                                     ByRef sErr As String,
                                     Optional dtTo As Date = Nothing,
                                     Optional dtFrom As Date = Nothing,
                                     Optional iUserID As Integer = -1,
                                     Optional iCompanyID As Integer = -1,
                                     Optional iReaderID As Integer = -1,
                                     Optional bAccessGrantedOnly As Boolean = False,
                                     Optional bShowDeleted As Boolean = False) As DataTable Implements IXPressEntryAPI.GetQuestionnaireHistory
        ' The nine arguments are forwarded positionally in the same order as declared.
        Return (_XPressEntryAPIInstance(False).GetQuestionnaireHistory(lstActFormID, sErr, dtTo, dtFrom, iUserID,
                                                                 iCompanyID, iReaderID, bAccessGrantedOnly, bShowDeleted))
    End Function
    Function GetActivityFormFields(bRetrieveDeletedAtForms As Boolean,
                                   ByRef sErr As String) As DataTable Implements IXPressEntryAPI.GetActivityFormFields
        ' The flag is forwarded as given.
        Return (_XPressEntryAPIInstance(False).GetActivityFormFields(bRetrieveDeletedAtForms, sErr))
    End Function

    Sub DownloadSMSDataNow() Implements IXPressEntryAPI.DownloadSMSDataNow
        ' Takes no arguments and returns no result.
        _XPressEntryAPIInstance(False).DownloadSMSDataNow()
    End Sub

    Sub AddToActivityQueue(lsEvents As List(Of String), sClient As String) Implements IXPressEntryAPICallbacks.AddToActivityQueue
        ' The list of event strings and the client string are passed through together.
        _XPressEntryAPIInstance(False).AddToActivityQueue(lsEvents, sClient)
    End Sub

    Sub RunActivityAndLogPurge(Optional iAge As Integer = -1, Optional iSize As Integer = -1) Implements IXPressEntryAPI.RunActivityAndLogPurge
        ' With no arguments, this forwards iAge = -1 and iSize = -1.
        _XPressEntryAPIInstance(False).RunActivityAndLogPurge(iAge, iSize)
    End Sub


    Function GetReadersForTreeview(ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPI.GetReadersForTreeview
        ' sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).GetReadersForTreeview(sErr))
    End Function

    Function GetZoneOccupants(lstZoneIDs As List(Of Integer), sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData) Implements IXPressEntryAPI.GetZoneOccupants
        ' lstZoneIDs may hold several zones; it is forwarded as one list.
        Return (_XPressEntryAPIInstance(False).GetZoneOccupants(lstZoneIDs, sFilter, iLimit, sErr))
    End Function
    Function GetZoneOccupantCount(iZoneID As Integer) As Integer Implements IXPressEntryAPI.GetZoneOccupantCount
        ' There is no sErr, so a failure arrives as an exception or as whatever integer the callee
        ' returns.
        Return (_XPressEntryAPIInstance(False).GetZoneOccupantCount(iZoneID))
    End Function

    Function GetZoneOccupantsAsUserLastZoneData(lstZoneIDs As List(Of Integer),
                                                sFilter As String,
                                                iLimit As Integer,
                                                ByRef sErr As String) As List(Of UserLastZoneData) Implements IXPressEntryAPI.GetZoneOccupantsAsUserLastZoneData
        ' Same inputs as GetZoneOccupants, but the result is typed as UserLastZoneData.
        Return (_XPressEntryAPIInstance(False).GetZoneOccupantsAsUserLastZoneData(lstZoneIDs, sFilter, iLimit, sErr))
    End Function
    Function GetZoneLastChanged() As String Implements IXPressEntryAPI.GetZoneLastChanged
        ' Returns the callee's string without parsing it.
        Return _XPressEntryAPIInstance(False).GetZoneLastChanged()
    End Function

    ''' <summary>
    ''' Overload of GetBadgeActivity selected when filter and date arguments are supplied; all seven
    ''' are forwarded in order.
    ''' </summary>
    Function GetBadgeActivity(filterType As modXPEModelDataTypes.ApplicationDataTypes,
                                lstFilterIDS As List(Of Integer),
                                sFilterText As String,
                                dMoreRecentThan As Date,
                                iLimit As Integer,
                                iOffset As Integer,
                                ByRef sErr As String) As List(Of ActivityData) Implements IXPressEntryAPI.GetBadgeActivity
        Return (_XPressEntryAPIInstance(False).GetBadgeActivity(filterType, lstFilterIDS, sFilterText, dMoreRecentThan, iLimit, iOffset, sErr))
    End Function

    ''' <summary>
    ''' DataTable counterpart of the overload above, with the identical argument list and order.
    ''' </summary>
    Function GetBadgeActivityDataTable(filterType As modXPEModelDataTypes.ApplicationDataTypes,
                                lstFilterIDS As List(Of Integer),
                                sFilterText As String,
                                dMoreRecentThan As Date,
                                iLimit As Integer,
                                iOffset As Integer,
                                ByRef sErr As String) As DataTable Implements IXPressEntryAPI.GetBadgeActivityDataTable
        Return (_XPressEntryAPIInstance(False).GetBadgeActivityDataTable(filterType, lstFilterIDS, sFilterText, dMoreRecentThan, iLimit, iOffset, sErr))
    End Function

    Function GetTempBadges(ByRef sErr As String) As DataTable Implements IXPressEntryAPI.GetTempBadges
        ' Returns a DataTable.
        Return (_XPressEntryAPIInstance(False).GetTempBadges(sErr))
    End Function

    Function SetTempBadgeToUser(iUserID As Integer, iBadgeID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.SetTempBadgeToUser
        ' Both IDs are forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).SetTempBadgeToUser(iUserID, iBadgeID, sErr))
    End Function

    Function GetNextBadge() As String Implements IXPressEntryAPI.GetNextBadge
        ' The callee's parameterless GetNextBadge is called without parentheses.
        Return (_XPressEntryAPIInstance(False).GetNextBadge)
    End Function

    Function AddVisitorToUser(iUserID As Integer,
                              sFirstName As String,
                              sLastName As String,
                              iBadgeID As Integer,
                              ByRef v As VisitorData,
                              ByRef sErr As String) As Boolean Implements IXPressEntryAPI.AddVisitorToUser

        ' v is ByRef, so a VisitorData the callee creates or fills in reaches the caller.
        Return (_XPressEntryAPIInstance(False).AddVisitorToUser(iUserID, sFirstName, sLastName, iBadgeID, v, sErr))
    End Function

    Function DeleteVisitor(iVisitorID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteVisitor
        ' sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).DeleteVisitor(iVisitorID, sErr))
    End Function

    ''' <summary>
    ''' Where a client changes zones - inform other clients of this here.
    ''' </summary>
    Sub UserLastZoneHasChanged(ByVal lst As List(Of UserLastZoneData)) Implements IXPressEntryAPICallbacks.UserLastZoneHasChanged
        ' The list is forwarded whole.
        _XPressEntryAPIInstance(False).UserLastZoneHasChanged(lst)
    End Sub
#End Region

#Region " BadgeManagment Muster"
    Function GetDataObjects(Args As cBaseArgs, ByRef sErr As String) As List(Of BaseData) Implements IXPressEntryEvents.GetDataObjects
        ' Args is forwarded as the caller's object.
        Return (_XPressEntryAPIInstance(False).GetDataObjects(Args, sErr))
    End Function


    Function GetMusterCounts(iMusterSiteID As Integer,
                             ByRef iScannedCount As Integer,
                             ByRef iMissingCount As Integer,
                             ByRef sErr As String) As Boolean Implements IXPressEntryMusterAPI.GetMusterCounts
        ' iScannedCount and iMissingCount are ByRef, so one call returns both counts besides the
        ' Boolean.
        Return (_XPressEntryAPIInstance(False).GetMusterCounts(iMusterSiteID, iScannedCount, iMissingCount, sErr))
    End Function

    Function GetMusterActivities(iMusterSiteID As Integer, dtDate As Date, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData) Implements IXPressEntryMusterAPI.GetMusterActivities
        ' dtDate and iLimit are forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).GetMusterActivities(iMusterSiteID, dtDate, iLimit, sErr))
    End Function

    Function GetMusters(ByRef sErr As String) As List(Of MusterData) Implements IXPressEntryMusterAPI.GetMusters
        ' sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).GetMusters(sErr))
    End Function




#End Region

#Region "IXPressEntryCommonAPI Implementation"

    ''' <summary>
    ''' sQRDecoded is Optional ByRef. The callee can return a second value through it, which is lost
    ''' if the caller omits it.
    ''' </summary>
    Function BuildReaderSetupData(iReaderID As Integer, Optional ByRef sQRDecoded As String = "") As String Implements IXPressEntryAPI.BuildReaderSetupData
        Return (_XPressEntryAPIInstance(False).BuildReaderSetupData(iReaderID, sQRDecoded))
    End Function

    Function CreateReader(rdr As ReaderData,
                          bCreateDoor As Boolean,
                          ByRef iReaderID As Integer,
                          ByRef sErr As String) As Boolean Implements IXPressEntryAPI.CreateReader
        ' iReaderID is ByRef, so the ID assigned to the new reader flows back to the caller.
        ' bCreateDoor is forwarded as given.
        Return (_XPressEntryAPIInstance(False).CreateReader(rdr, bCreateDoor, iReaderID, sErr))
    End Function

    Function FindOrCreateDoor(sName As String, sErr As String) As DoorData Implements IXPressEntryAPI.FindOrCreateDoor
        Return (_XPressEntryAPIInstance(False).FindOrCreateDoor(sName, sErr))
    End Function

    Function ExitUser(iUserID As Integer,
                      iReaderID As Integer,
                      sReason As String,
                      ByRef sErr As String) As Boolean Implements IXPressEntryAPI.ExitUser
        ' sReason is forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).ExitUser(iUserID, iReaderID, sReason, sErr))
    End Function

    Function EnterExitUser(iUserID As Integer,
                           sUserName As String,
                           iBadgeID As Integer,
                           sBadgeNo As String,
                           bAccessGranted As Boolean,
                           iReaderID As Integer,
                           iDoorID As Integer,
                           dtTimestamp As Date,
                           bEntryDirection As Boolean,
                           ByRef actRet As BadgeActivityData,
                           sMessage As String,
                           iOccupants As Integer,
                           sDestination As String,
                           sCompany As String,
                           ByRef sErr As String,
                           sFullData As String) As Boolean Implements IXPressEntryAPI.EnterExitUser
        ' The sixteen arguments are forwarded positionally in the declared order. actRet and sErr
        ' are ByRef, so the activity record and any error text return through them.
        Return (_XPressEntryAPIInstance(False).EnterExitUser(iUserID,
                                                      sUserName,
                                                      iBadgeID,
                                                      sBadgeNo,
                                                      bAccessGranted,
                                                      iReaderID,
                                                      iDoorID,
                                                      dtTimestamp,
                                                      bEntryDirection,
                                                      actRet,
                                                      sMessage,
                                                      iOccupants,
                                                      sDestination,
                                                      sCompany,
                                                      sErr,
                                                      sFullData))
    End Function

    Sub SilentPing() Implements IXPressEntryCommonAPI.SilentPing
        ' This is the only call here that passes True to _XPressEntryAPIInstance.
        _XPressEntryAPIInstance(True).SilentPing()
    End Sub

#End Region

#Region "IXPressEntryDatabaseAPI Implementation"

    Function FindDataObjects(t1 As modXPEModelDataTypes.ApplicationDataTypes,
                             sFilters As String,
                             iLimit As Integer,
                             iOffset As Integer,
                             sOrder As String,
                             ByRef sErr As String) As List(Of BaseData) Implements IXPressEntryAPI.FindDataObjects
        ' sFilters and sOrder are passed as raw strings; this layer does not parse them.
        Return (_XPressEntryAPIInstance(False).FindDataObjects(t1, sFilters, iLimit, iOffset, sOrder, sErr))
    End Function

    Function GetDataObjectCount(tName As modXPEModelDataTypes.ApplicationDataTypes,
                                sField As String,
                                sFilters As String,
                                ByRef sErr As String) As Integer Implements IXPressEntryAPI.GetDataObjectCount
        ' sField and sFilters are forwarded unchanged.
        Return (_XPressEntryAPIInstance(False).GetDataObjectCount(tName, sField, sFilters, sErr))
    End Function

    Function GetDataObject(t As modXPEModelDataTypes.ApplicationDataTypes,
                           iXPressEntryID As Integer,
                           ByRef sErr As String) As BaseData Implements IXPressEntryAPI.GetDataObject
        ' Forwards the type and ID unchanged and returns the callee's result.
        Return (_XPressEntryAPIInstance(False).GetDataObject(t, iXPressEntryID, sErr))
    End Function

    Function GetDataObjectByExternalID(t As modXPEModelDataTypes.ApplicationDataTypes,
                                       sExternalID As String,
                                       ByRef sErr As String) As BaseData Implements IXPressEntryAPI.GetDataObjectByExternalID
        ' Lookup by external string ID, rather than the integer ID used by GetDataObject.
        Return (_XPressEntryAPIInstance(False).GetDataObjectByExternalID(t, sExternalID, sErr))
    End Function

    Function UpdateOrCreateDataObject(ByRef o As BaseData,
                                      ByRef sErr As String) As Boolean Implements IXPressEntryAPI.UpdateOrCreateDataObject
        ' o is ByRef, so if the callee replaces the object, for example with a newly created
        ' record, the caller's variable sees it.
        Return (_XPressEntryAPIInstance(False).UpdateOrCreateDataObject(o, sErr))
    End Function

    Sub DataObjectsUpdated(lst As List(Of BaseData)) Implements IXPressEntryAPICallbacks.DataObjectsUpdated
        ' The list is forwarded whole.
        _XPressEntryAPIInstance(False).DataObjectsUpdated(lst)
    End Sub

    Public Function DeleteDataObjectByExternal(t As modXPEModelDataTypes.ApplicationDataTypes,
                                                sExternalID As String,
                                                ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteDataObjectByExternal
        ' Forwards the type and external ID unchanged; sErr is ByRef.
        Return (_XPressEntryAPIInstance(False).DeleteDataObjectByExternal(t, sExternalID, sErr))
    End Function

    Public Function GetDataObjectAndDepedencies(XPEType As modXPEModelDataTypes.ApplicationDataTypes, bGetDeleted As Boolean, bGetDeletedDependencies As Boolean, ByRef dataObj As BaseData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.GetDataObjectAndDepedencies
        ' dataObj is ByRef, so the loaded object comes back through it. The Boolean result only
        ' reports success.
        Return (_XPressEntryAPIInstance(False).GetDataObjectAndDepedencies(XPEType, bGetDeleted, bGetDeletedDependencies, dataObj, sErr))
    End Function

    Function DeleteDataObject(t As modXPEModelDataTypes.ApplicationDataTypes,
                              iXPressEntryID As Integer,
                              ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteDataObject
        ' Deletion by integer ID, the counterpart of DeleteDataObjectByExternal.
        Return (_XPressEntryAPIInstance(False).DeleteDataObject(t, iXPressEntryID, sErr))
    End Function

    ''' <summary>
    ''' Restore a deleted object
    ''' </summary>
    ''' <param name="XPEType"></param>
    ''' <param name="bd"></param>
    ''' <param name="sErr"></param>
    ''' <returns></returns>
    Public Function RestoreDataObject(XPEType As modXPEModelDataTypes.ApplicationDataTypes, bd As BaseData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.RestoreDataObject
        ' bd is ByVal. Only the Boolean result and sErr report back to the caller.
        Return _XPressEntryAPIInstance(False).RestoreDataObject(XPEType, bd, sErr)
    End Function

#End Region

End Class
