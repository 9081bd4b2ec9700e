' Provides a WCF duplex client proxy, nested inside cXPressEntryAPIServiceInterface, that
' implements IXPressEntryAPI by passing almost every call straight to the service channel exposed
' by DuplexClientBase. A caller builds it with a callback object, a binding and an endpoint
' address, and the callback object receives the calls the service sends back over the same
' connection. Each forwarding member passes its arguments on unchanged, including ByRef error
' strings, counts and identifiers, so any values the service sets in them come back to the
' caller's variables. Two members, ShowErrorMessage and RaiseOnServiceStatusChanged, never contact
' the service and instead raise this proxy's own events. The class carries a CallbackBehavior
' attribute that turns off synchronization-context dispatch and allows multiple concurrent
' callbacks.
Imports System.ServiceModel
Imports XPressEntry
Imports Ralvaria.Models.modXPEModelDataTypes
Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary
Imports Ralvaria.Models
Imports System.ServiceModel.Description
Imports System.Net.Security
Imports Ralvaria
Imports System.Security.Cryptography.X509Certificates
Imports Ralvaria.Utilities

Partial Public Class cXPressEntryAPIServiceInterface
    Implements IXPressEntryAPI
    Implements IXPressEntryAPICallbacks
    Implements IXPressEntryEventsCallbacks
    Implements IRalvariaRFIDCallbacks
    Implements IDisposable

    ' Event Implementations

    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Partial Private Class XPressEntryAPIClient : Inherits DuplexClientBase(Of IXPressEntryAPI)
        Implements IXPressEntryAPI


        ''' <summary>
        ''' Hands all three arguments to DuplexClientBase, which wraps callbackObject in an instance
        ''' context so that calls the service sends back over this connection reach that object.
        ''' Nothing opens the channel here. WCF opens it on first use of Channel or on an explicit
        ''' Open, and every forwarding member below relies on Channel being usable at that moment.
        ''' </summary>
        Public Sub New(callbackObject As Object, binding As Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(callbackObject, binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' These events satisfy the event members of IXPressEntryAPI, and their handler signatures
        ''' come from the delegate types that interface declares. Subscribers attach handlers to
        ''' this proxy instance. In this class, OnShowErrorMessage and OnServiceStatusChanged are
        ''' raised by ShowErrorMessage and RaiseOnServiceStatusChanged below.
        ''' </summary>
        Public Event OnSyncStatusChange As IXPressEntryAPI.OnSyncStatusChangeEventHandler Implements IXPressEntryAPI.OnSyncStatusChange
        Public Event OnAlertEvents As IXPressEntryAPI.OnAlertEventsEventHandler Implements IXPressEntryAPI.OnAlertEvents
        Public Event OnDataManagerLoggedEvent As IXPressEntryAPI.OnDataManagerLoggedEventEventHandler Implements IXPressEntryAPI.OnDataManagerLoggedEvent
        Public Event OnLetsEncryptLoggedEvent As IXPressEntryAPI.OnLetsEncryptLoggedEventEventHandler Implements IXPressEntryAPI.OnLetsEncryptLoggedEvent
        Public Event OnZoneOccupanciesChanged As IXPressEntryAPI.OnZoneOccupanciesChangedEventHandler Implements IXPressEntryAPI.OnZoneOccupanciesChanged
        Public Event OnUserZoneChanged As IXPressEntryAPI.OnUserZoneChangedEventHandler Implements IXPressEntryAPI.OnUserZoneChanged
        Public Event OnDataUpdatedFromDataManagerOrImport As IXPressEntryAPI.OnDataUpdatedFromDataManagerOrImportEventHandler Implements IXPressEntryAPI.OnDataUpdatedFromDataManagerOrImport
        Public Event OnMessageToClients As IXPressEntryAPI.OnMessageToClientsEventHandler Implements IXPressEntryAPI.OnMessageToClients
        Public Event OnReaderStatusChanged As IXPressEntryAPI.OnReaderStatusChangedEventHandler Implements IXPressEntryAPI.OnReaderStatusChanged
        Public Event OnReaderSetupOccurred As IXPressEntryAPI.OnReaderSetupOccurredEventHandler Implements IXPressEntryAPI.OnReaderSetupOccurred
        Public Event OnHandheldSetupNumberDevicesChanged As IXPressEntryAPI.OnHandheldSetupNumberDevicesChangedEventHandler Implements IXPressEntryAPI.OnHandheldSetupNumberDevicesChanged
        Public Event OnReaderDoorChanged As IXPressEntryAPI.OnReaderDoorChangedEventHandler Implements IXPressEntryAPI.OnReaderDoorChanged
        Public Event OnReaderStreamConnected As IXPressEntryAPI.OnReaderStreamConnectedEventHandler Implements IXPressEntryAPI.OnReaderStreamConnected
        Public Event OnReaderStreamDisconnected As IXPressEntryAPI.OnReaderStreamDisconnectedEventHandler Implements IXPressEntryAPI.OnReaderStreamDisconnected
        Public Event OnServerLogActivity As IXPressEntryAPI.OnServerLogActivityEventHandler Implements IXPressEntryAPI.OnServerLogActivity
        Public Event OnServiceStatusChanged As IXPressEntryAPI.OnServiceStatusChangedEventHandler Implements IXPressEntryAPI.OnServiceStatusChanged
        Public Event OnUpdateUIActuateRelay As IXPressEntryAPI.OnUpdateUIActuateRelayEventHandler Implements IXPressEntryAPI.OnUpdateUIActuateRelay
        Public Event OnUpdateUiFromFreedomBoardUpdated As IXPressEntryAPI.OnUpdateUiFromFreedomBoardUpdatedEventHandler Implements IXPressEntryAPI.OnUpdateUiFromFreedomBoardUpdated
        Public Event OnUpdateUIFromRFIDReaderChanges As IXPressEntryAPI.OnUpdateUIFromRFIDReaderChangesEventHandler Implements IXPressEntryAPI.OnUpdateUIFromRFIDReaderChanges
        Public Event OnEventModified As IXPressEntryAPI.OnEventModifiedEventHandler Implements IXPressEntryAPI.OnEventModified
        Public Event OnRFIDMessage As IXPressEntryAPI.OnRFIDMessageEventHandler Implements IXPressEntryAPI.OnRFIDMessage
        Public Event OnSettingsSaved As IXPressEntryAPI.OnSettingsSavedEventHandler Implements IXPressEntryAPI.OnSettingsSaved
        Public Event OnUDFsUpdated As IXPressEntryAPI.OnUDFsUpdatedEventHandler Implements IXPressEntryAPI.OnUDFsUpdated
        Public Event NewQuestionnaireActivity As IXPressEntryAPI.NewQuestionnaireActivityEventHandler Implements IXPressEntryAPI.NewQuestionnaireActivity
        Public Event OnUserHistoryClicked As IXPressEntryAPI.OnUserHistoryClickedEventHandler Implements IXPressEntryAPI.OnUserHistoryClicked
        Public Event OnShowErrorMessage As IXPressEntryAPI.OnShowErrorMessageEventHandler Implements IXPressEntryAPI.OnShowErrorMessage


        ''' <summary>
        ''' Forwards the client's name to the service through Channel. As with every forwarding
        ''' member here, a lost or faulted connection shows up as an exception thrown by the channel
        ''' call, not as a return value or an error string.
        ''' </summary>
        Public Sub SubscribeClient(sName As String) Implements IXPressEntryCommonAPI.SubscribeClient
            Me.Channel.SubscribeClient(sName)
        End Sub

        ''' <summary>
        ''' Carries no data and returns nothing, so for the caller its only visible effect is
        ''' whether the channel call completes or throws.
        ''' </summary>
        Public Sub SilentPing() Implements IXPressEntryCommonAPI.SilentPing
            Me.Channel.SilentPing()
        End Sub

        ''' <summary>
        ''' Asks the service to drop this client's subscription. It does not close or dispose the
        ''' proxy, so the channel stays as it is until its owner closes it.
        ''' </summary>
        Public Sub UnsubscribeClient() Implements IXPressEntryCommonAPI.UnsubscribeClient
            Me.Channel.UnsubscribeClient()
        End Sub

        ''' <summary>
        ''' sErr is ByRef and goes through the channel's ByRef parameter, so any message the service
        ''' writes there replaces the caller's string. The Boolean is the service's answer, and this
        ''' proxy does no checking of sBadge or sUserID itself.
        ''' </summary>
        Public Function IsBadgeNumberInUse(sBadge As String, sUserID As String, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.IsBadgeNumberInUse
            Return Me.Channel.IsBadgeNumberInUse(sBadge, sUserID, sErr)
        End Function

        ''' <summary>
        ''' sErr is Optional ByRef with an empty-string default. A caller that omits it therefore
        ''' gets a temporary variable, and any error text the service returns is lost. Pass a
        ''' variable to read that text.
        ''' </summary>
        Public Function DeleteBadge(iID As Integer, Optional ByRef sErr As String = "") As Boolean Implements IXPressEntryCommonAPI.DeleteBadge
            Return Me.Channel.DeleteBadge(iID, sErr)
        End Function

        ''' <summary>
        ''' Returns the list as WCF deserializes it from the reply. This proxy neither caches nor
        ''' filters it, so each call is a fresh round trip.
        ''' </summary>
        Public Function GetAllReaders(ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryCommonAPI.GetAllReaders
            Return Me.Channel.GetAllReaders(sErr)
        End Function

        ''' <summary>
        ''' When iReaderID is omitted, the default -1 is forwarded unchanged, so the service, not
        ''' this proxy, decides what -1 selects.
        ''' </summary>
        Public Function GetIDScanReaderCount(ByRef sErr As String, Optional iReaderID As Integer = -1) As Integer Implements IXPressEntryCommonAPI.GetIDScanReaderCount
            Return Me.Channel.GetIDScanReaderCount(sErr, iReaderID)
        End Function

        ''' <summary>
        ''' This license string, the MRZ license and the license count below all come straight from
        ''' the service, and each one returns the service's message through sErr in the same ByRef
        ''' way.
        ''' </summary>
        Public Function GetIDScanLicense(ByRef sErr As String) As String Implements IXPressEntryCommonAPI.GetIDScanLicense
            Return Me.Channel.GetIDScanLicense(sErr)
        End Function

        Public Function GetIDScanMRZLicense(ByRef sErr As String) As String Implements IXPressEntryCommonAPI.GetIDScanMRZLicense
            Return Me.Channel.GetIDScanMRZLicense(sErr)
        End Function

        Public Function GetIDScanLicenseCount(ByRef sErr As String) As Integer Implements IXPressEntryCommonAPI.GetIDScanLicenseCount
            Return Me.Channel.GetIDScanLicenseCount(sErr)
        End Function

        ''' <summary>
        ''' Both flags are forwarded exactly as given, so all the filtering happens on the service
        ''' side. This proxy removes nothing from the returned list.
        ''' </summary>
        Public Function GetFilteredReaders(bRFIDOnly As Boolean, bEnabledOnly As Boolean, Optional ByRef sErr As String = "") As List(Of ReaderData) Implements IXPressEntryCommonAPI.GetFilteredReaders
            Return Me.Channel.GetFilteredReaders(bRFIDOnly, bEnabledOnly, sErr)
        End Function
        'The following 2 functions moved to Common API to prevent web client from attemping to call Events directly
        Public Function GetBadges(iLimit As Integer, iOffset As Integer, iID As Integer, Optional ByRef sErr As String = "") As List(Of BadgeData) Implements IXPressEntryCommonAPI.GetBadges
            ' The three integers are forwarded with no range checks here, so zero or negative
            ' limits, offsets or IDs reach the service as they are.
            Return Me.Channel.GetBadges(iLimit, iOffset, iID, sErr)
        End Function

        ''' <summary>
        ''' iTotalAvailable is ByRef, so the caller reads the server's total from it after the call,
        ''' and -1 is sent when it is omitted.
        ''' </summary>
        Public Function GetUsers(iLimit As Integer, iOffset As Integer, Optional iID As Integer = -1, Optional ByRef sErr As String = "", Optional sFilter As String = "", Optional ByRef iTotalAvailable As Integer = -1, Optional bLoadUDFs As Boolean = False) As List(Of UserData) Implements IXPressEntryCommonAPI.GetUsers
            ' bLoadUDFs defaults to False, so a caller that wants user-defined fields loaded must
            ' ask for them. An omitted sFilter is sent as an empty string.
            Return Me.Channel.GetUsers(iLimit, iOffset, iID, sErr, sFilter, iTotalAvailable, bLoadUDFs)
        End Function


        ''' <summary>
        ''' iPage and iTotal are ByRef, so the page number and total in the service's reply
        ''' overwrite the caller's variables. A caller stepping through pages should read iPage back
        ''' after each call rather than assume it moved by one.
        ''' </summary>
        Public Function GetUsersWithIncrement(iUserID As Integer, iLImit As Integer, ByRef iPage As Integer, sFilter As String,
                                              ByRef iTotal As Integer, Optional ByRef sErr As String = "") As List(Of UserData) Implements IXPressEntryCommonAPI.GetUsersWithIncrement
            Return Me.Channel.GetUsersWithIncrement(iUserID, iLImit, iPage, sFilter, iTotal, sErr)
        End Function

        Public Overloads Function GetBadgeActivity(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of ActivityData) Implements IXPressEntryCommonAPI.GetBadgeActivity
            Return Me.Channel.GetBadgeActivity(iLimit, iOffset, sErr)
        End Function

        ''' <summary>
        ''' lUDFs defaults to Nothing and is forwarded as Nothing, which leaves it to the service to
        ''' decide which extra field columns, if any, the returned table gets.
        ''' </summary>
        Public Overloads Function GetBadgeActivityDataTable(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "", Optional ByVal lUDFs As List(Of UDFData) = Nothing) As DataTable Implements IXPressEntryCommonAPI.GetBadgeActivityDataTable
            Return Me.Channel.GetBadgeActivityDataTable(iLimit, iOffset, sErr, lUDFs)
        End Function

        Public Function GetAlerts(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of AlertData) Implements IXPressEntryCommonAPI.GetAlerts
            Return Me.Channel.GetAlerts(iLimit, iOffset, sErr)
        End Function

        ''' <summary>
        ''' searchFilter is serialized as given, and Nothing is sent as a null filter. The same
        ''' filter object can be passed to GetAlarmsCount so the list and the count match.
        ''' </summary>
        Public Function GetAlarms(searchFilter As SearchFilterData, Optional ByRef sErr As String = "") As List(Of AlarmActivityData) Implements IXPressEntryCommonAPI.GetAlarms
            Return Me.Channel.GetAlarms(searchFilter, sErr)
        End Function

        ''' <summary>
        ''' Sends every ID in lstAlarmIDs in one call, and bAcknowledge chooses which update
        ''' applies. There is no error-string parameter, so only the service's Boolean says whether
        ''' the update worked.
        ''' </summary>
        Public Function UpdateAlarms(bAcknowledge As Boolean, lstAlarmIDs As List(Of Integer)) As Boolean Implements IXPressEntryCommonAPI.UpdateAlarms
            Return Me.Channel.UpdateAlarms(bAcknowledge, lstAlarmIDs)
        End Function

        ''' <summary>
        ''' bTotal travels with the filter, so one call returns a single count. The proxy adds
        ''' nothing to the filter before sending it.
        ''' </summary>
        Public Function GetAlarmsCount(bTotal As Boolean, searchFilter As SearchFilterData, Optional ByRef sErr As String = "") As Integer Implements IXPressEntryCommonAPI.GetAlarmsCount
            Return Me.Channel.GetAlarmsCount(bTotal, searchFilter, sErr)
        End Function

        ''' <summary>
        ''' bDeleteBadge and iBadgeId are sent along with the badge. iBadgeId is ByRef with a
        ''' default of -1, so a caller must pass its own variable to receive whatever ID the service
        ''' writes back.
        ''' </summary>
        Public Function SaveOrUpdateBadge(bd As BadgeData, Optional ByRef sErr As String = "", Optional bDeleteBadge As Boolean = False, Optional ByRef iBadgeId As Integer = -1) As Boolean Implements IXPressEntryCommonAPI.SaveOrUpdateBadge
            Return Me.Channel.SaveOrUpdateBadge(bd, sErr, bDeleteBadge, iBadgeId)
        End Function

        ''' <summary>
        ''' Both parameters are optional, so a call with no arguments sends True and -1, and the
        ''' service decides which alerts -1 covers.
        ''' </summary>
        Public Function UpdateAlerts(Optional bAcknowledge As Boolean = True, Optional iID As Integer = -1) As Boolean Implements IXPressEntryCommonAPI.UpdateAlerts
            Return Me.Channel.UpdateAlerts(bAcknowledge, iID)
        End Function

        Public Function GetLoggedInRole() As LoggedInUserRoleData Implements IXPressEntryCommonAPI.GetLoggedInRole
            ' Calling the member without parentheses is the same as calling it with an empty
            ' argument list. The role object comes back exactly as the service serialized it.
            Return Me.Channel.GetLoggedInRole
        End Function


        Public Function GetSettingsData() As SettingsData Implements IXPressEntryCommonAPI.GetSettingsData
            Return Me.Channel.GetSettingsData
        End Function

        ''' <summary>
        ''' sReaderName is ByRef, so the reader name the service finds or assigns is written back to
        ''' the caller together with the integer result.
        ''' </summary>
        Public Function FindOrCreateClientReader(sComputerName As String, sGuid As String, ByRef sReaderName As String) As Integer Implements IXPressEntryAPI.FindOrCreateClientReader
            Return Me.Channel.FindOrCreateClientReader(sComputerName, sGuid, sReaderName)
        End Function

        ''' <summary>
        ''' The DataTable is rebuilt from the service reply, so changes the caller makes to it stay
        ''' local and never reach the service.
        ''' </summary>
        Public Function GetBadgePrintingDatatable(iUserID As Integer, iBadgeID As Integer, ByRef sErr As String) As DataTable Implements IXPressEntryCommonAPI.GetBadgePrintingDatatable
            Return Me.Channel.GetBadgePrintingDatatable(iUserID, iBadgeID, sErr)
        End Function

        ''' <summary>
        ''' sIPAddress is ByRef and carries the server's value back alongside the returned state.
        ''' </summary>
        Public Function RFID_GetReaderState(iReaderID As Integer, ByRef sIPAddress As String) As Integer Implements IRalvariaRFIDReaders.RFID_GetReaderState
            Return Me.Channel.RFID_GetReaderState(iReaderID, sIPAddress)
        End Function

        ''' <summary>
        ''' Forwards only the reader ID. The proxy does not check that the reader exists, and it
        ''' gets no result back to confirm the notice was acted on.
        ''' </summary>
        Public Sub RFID_NotifyReadersDisconnect(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersDisconnect
            Me.Channel.RFID_NotifyReadersDisconnect(iReaderID)
        End Sub

        Public Sub RFID_NotifyReadersRemoval(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersRemoval
            Me.Channel.RFID_NotifyReadersRemoval(iReaderID)
        End Sub

        ''' <summary>
        ''' Both lists default to Nothing and are forwarded as Nothing, so a caller can send only
        ''' badges to update, only badge numbers to delete, or both in one call.
        ''' </summary>
        Public Sub RFID_NotifyReadersToUpdatePersonel(Optional lsBadgeNo As System.Collections.Generic.List(Of BadgeData) = Nothing, Optional lsBadgesToDelete As List(Of String) = Nothing) Implements IRalvariaRFIDReaders.RFID_NotifyReadersToUpdatePersonel
            Me.Channel.RFID_NotifyReadersToUpdatePersonel(lsBadgeNo, lsBadgesToDelete)
        End Sub

        Public Sub RFID_NotifyReadersToDeleteActivities(iReaderId As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReadersToDeleteActivities
            Me.Channel.RFID_NotifyReadersToDeleteActivities(iReaderId)
        End Sub

        ''' <summary>
        ''' When no reader ID is given, -1 is forwarded unchanged, and the service decides which
        ''' reader threads that covers.
        ''' </summary>
        Public Sub RFID_UpdateOrCreateReaderThreadsFromDatabase(Optional iReaderID As Integer = -1) Implements IRalvariaRFIDReaders.RFID_UpdateOrCreateReaderThreadsFromDatabase
            Me.Channel.RFID_UpdateOrCreateReaderThreadsFromDatabase(iReaderID)
        End Sub

        Public Sub RFID_NotifyReaderToRestoreFactoryDefaults(iReaderID As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReaderToRestoreFactoryDefaults
            Me.Channel.RFID_NotifyReaderToRestoreFactoryDefaults(iReaderID)
        End Sub

        ''' <summary>
        ''' Takes no identifier, unlike the other data manager members, which each target one data
        ''' manager through DMGuid.
        ''' </summary>
        Public Sub DataManagerRestartAll() Implements IXPressEntryDataManagerControls.DataManagerRestartAll
            Me.Channel.DataManagerRestartAll()
        End Sub

        ''' <summary>
        ''' The Hashtable is serialized for the channel, so every key and value in it must be a type
        ''' the binding's serializer can handle. A value it cannot serialize makes the call throw
        ''' before anything reaches the service.
        ''' </summary>
        Public Sub DataManagerSettingsUpdated(DMGuid As Guid, htSettings As Hashtable) Implements IXPressEntryDataManagerControls.DataManagerSettingsUpdated
            Me.Channel.DataManagerSettingsUpdated(DMGuid, htSettings)
        End Sub

        Public Sub DataManagerTableStateChanged(DMGuid As System.Guid, sKey As String, sValue As String) Implements IXPressEntryDataManagerControls.DataManagerTableStateChanged
            Me.Channel.DataManagerTableStateChanged(DMGuid, sKey, sValue)
        End Sub

        ''' <summary>
        ''' The settings object is serialized whole when the call is made, so changes the caller
        ''' makes to it afterward do not reach the service.
        ''' </summary>
        Public Sub XPESettingsUpdated(settings As cSettingsVariables) Implements IXPressEntryAPI.XPESettingsUpdated
            Me.Channel.XPESettingsUpdated(settings)
        End Sub

        ''' <summary>
        ''' The whole activity list travels in one message, so a very large list is bounded by the
        ''' message size limits of the binding in use.
        ''' </summary>
        Public Sub ServerActivityData(lActivitydata As List(Of ActivityData)) Implements IXPressEntryAPI.ServerActivityData
            Me.Channel.ServerActivityData(lActivitydata)
        End Sub

        Public Sub XPEUDFsUpdated(lUDFs As List(Of UDFData)) Implements IXPressEntryAPI.XPEUDFsUpdated
            Me.Channel.XPEUDFsUpdated(lUDFs)
        End Sub

        Public Sub UsersHistoryClicked(sfilter As String) Implements IXPressEntryAPI.UsersHistoryClicked
            Me.Channel.UsersHistoryClicked(sfilter)
        End Sub

        ''' <summary>
        ''' Never contacts the service. It raises OnShowErrorMessage on this proxy, so only handlers
        ''' attached to this instance see smsg, and with no handler attached the call does nothing.
        ''' </summary>
        Public Sub ShowErrorMessage(smsg As String) Implements IXPressEntryAPI.ShowErrorMessage
            RaiseEvent OnShowErrorMessage(smsg)
        End Sub

        ''' <summary>
        ''' Also stays local and raises OnServiceStatusChanged with the three values unchanged.
        ''' bConnected and iConnectedStatus arrive as separate arguments, so handlers get both
        ''' exactly as the caller passed them, even if the two seem to disagree.
        ''' </summary>
        Public Sub RaiseOnServiceStatusChanged(bConnected As Boolean, iConnectedStatus As modXPEDataTypes.CONNECTION_STATUS, sMsg As String) Implements IXPressEntryAPI.RaiseOnServiceStatusChanged
            RaiseEvent OnServiceStatusChanged(bConnected, iConnectedStatus, sMsg)
        End Sub

        ''' <summary>
        ''' iSeconds and iAntennaId are passed straight through. The proxy sets no range on them, so
        ''' zero or negative durations reach the service unchanged.
        ''' </summary>
        Public Sub RFID_NotifyReaderActuateRelay(bOpenGate As Boolean, iReaderID As Integer, iAntennaId As Integer, iSeconds As Integer) Implements IRalvariaRFIDReaders.RFID_NotifyReaderActuateRelay
            Me.Channel.RFID_NotifyReaderActuateRelay(bOpenGate, iReaderID, iAntennaId, iSeconds)
        End Sub

        ''' <summary>
        ''' st chooses which kind of sync runs for the data manager named by DMGuid, and the call
        ''' returns nothing to show the outcome.
        ''' </summary>
        Public Sub DataManagerRunSync(DMGuid As Guid, st As SyncType) Implements IXPressEntryDataManagerControls.DataManagerRunSync
            Me.Channel.DataManagerRunSync(DMGuid, st)
        End Sub

        Public Sub UpdateCachedVersionsResponse() Implements IXPressEntryAPIControls.UpdateCachedVersionsResponse
            Me.Channel.UpdateCachedVersionsResponse()
        End Sub

        ''' <summary>
        ''' Asks the service to run its startup import. Whether an import is actually required is
        ''' decided on the service side.
        ''' </summary>
        Public Sub RunStartupImportIfRequired() Implements IXPressEntryAPIControls.RunStartupImportIfRequired
            Me.Channel.RunStartupImportIfRequired()
        End Sub

        ''' <summary>
        ''' Takes no error string, so a failure can only surface as an exception from the channel
        ''' call.
        ''' </summary>
        Public Function GetConnectedReaderStreams() As List(Of ReaderData) Implements IXPressEntryAPIControls.GetConnectedReaderStreams
            Return Me.Channel.GetConnectedReaderStreams()
        End Function

        Public Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPIControls.GetAllHandhelds
            Return Me.Channel.GetAllHandhelds(sErr)
        End Function

        Public Function GetExternalReadersForPanel(iPanelID As Integer, ByRef sErr As String) As List(Of ReaderData) Implements IXPressEntryAPIControls.GetExternalReadersForPanel
            Return Me.Channel.GetExternalReadersForPanel(iPanelID, sErr)
        End Function

        Public Function GetAllDoors(ByRef sErr As String) As List(Of DoorData) Implements IXPressEntryAPIControls.GetAllDoors
            Return Me.Channel.GetAllDoors(sErr)
        End Function

        ''' <summary>
        ''' CancelMuster, FinishMuster and ResetMuster each act on one muster site, chosen by
        ''' iMusterSiteID, and report back through a Boolean plus the ByRef sErr.
        ''' </summary>
        Public Function CancelMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.CancelMuster
            Return Me.Channel.CancelMuster(iMusterSiteID, sErr)
        End Function

        ''' <summary>
        ''' bExisting and iExistingMusterID are forwarded together without any check that they
        ''' agree, so a mismatched pair such as bExisting False with a real ID reaches the service
        ''' as sent.
        ''' </summary>
        Public Function FinishMuster(iMusterSiteID As Integer, iExistingMusterID As Integer, sMusterName As String, sMusterDescription As String, bExisting As Boolean, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.FinishMuster
            Return Me.Channel.FinishMuster(iMusterSiteID, iExistingMusterID, sMusterName, sMusterDescription, bExisting, sErr)
        End Function

        Public Function GetMissingMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData) Implements IXPressEntryCommonAPI.GetMissingMusterUsers
            Return Me.Channel.GetMissingMusterUsers(iMusterSiteID, sFilter, iLimit, sErr)
        End Function

        ''' <summary>
        ''' Unlike its neighbors, this member takes no sErr. Omitted arguments send an empty sWhere,
        ''' a limit of 200 records and False for bShowImages.
        ''' </summary>
        Public Function GetMusterActivity(dMoreRecentThan As Date, iMusterSite As Integer, Optional sWhere As String = "", Optional iRecordLimit As Integer = 200, Optional bShowImages As Boolean = False) As DataTable Implements IXPressEntryCommonAPI.GetMusterActivity
            Return Me.Channel.GetMusterActivity(dMoreRecentThan, iMusterSite, sWhere, iRecordLimit, bShowImages)
        End Function

        Public Function GetMusterSites(ByRef sErr As String) As List(Of MusterSiteData) Implements IXPressEntryCommonAPI.GetMusterSites
            Return Me.Channel.GetMusterSites(sErr)
        End Function

        Public Function GetScannedMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData) Implements IXPressEntryCommonAPI.GetScannedMusterUsers
            Return Me.Channel.GetScannedMusterUsers(iMusterSiteID, sFilter, iLimit, sErr)
        End Function

        ''' <summary>
        ''' All ten values go in one call, and sErr is the only one written back.
        ''' </summary>
        Public Function MusterUser(iMusterSiteID As Integer, iStartZoneID As Integer, iMusterZoneID As Integer, dtTime As Date, iUserID As Integer, sUsername As String, iBadgeID As Integer, sBadgeNo As String, iReaderID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.MusterUser
            Return Me.Channel.MusterUser(iMusterSiteID, iStartZoneID, iMusterZoneID, dtTime, iUserID, sUsername, iBadgeID, sBadgeNo, iReaderID, sErr)
        End Function

        ''' <summary>
        ''' Sends a whole batch of muster activities in one round trip instead of one MusterUser
        ''' call per person, and returns one Boolean and one sErr for the entire batch.
        ''' </summary>
        Public Function MusterUsers(lMusterActivities As List(Of MusterActivityData), ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.MusterUsers
            Return Me.Channel.MusterUsers(lMusterActivities, sErr)
        End Function

        Public Function ResetMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.ResetMuster
            Return Me.Channel.ResetMuster(iMusterSiteID, sErr)
        End Function

        ''' <summary>
        ''' iScannedCount and iMissingCount are ByRef outputs, so after the call they hold whatever
        ''' counts the service wrote, beside the Boolean result.
        ''' </summary>
        Public Function GetMusterCounts(iMusterSiteID As Integer, ByRef iScannedCount As Integer, ByRef iMissingCount As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.GetMusterCounts
            Return Me.Channel.GetMusterCounts(iMusterSiteID, iScannedCount, iMissingCount, sErr)
        End Function

        ''' <summary>
        ''' iControlMessage is a plain Integer code. It is sent together with iUserID and sMsg to
        ''' the service for every reader in lstReaderIDs in a single call.
        ''' </summary>
        Public Function SendHandheldControlMessage(lstReaderIDs As List(Of Integer), iControlMessage As Integer, iUserID As Integer, sMsg As String) As Boolean Implements IXPressEntryCommonAPI.SendHandheldControlMessage
            Return Me.Channel.SendHandheldControlMessage(lstReaderIDs, iControlMessage, iUserID, sMsg)
        End Function

        Public Function DeleteEvent(iEventID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryCommonAPI.DeleteEvent
            Return Me.Channel.DeleteEvent(iEventID, sErr)
        End Function

        ''' <summary>
        ''' The search text and both flags are forwarded unchanged, so how archived and upcoming
        ''' events are judged is decided by the service.
        ''' </summary>
        Public Function ListEvents(sSearchVal As String, bIncludeArchived As Boolean, bOnlyUpcomingEvents As Boolean, ByRef sErr As String) As List(Of EventData) Implements IXPressEntryCommonAPI.ListEvents
            Return Me.Channel.ListEvents(sSearchVal, bIncludeArchived, bOnlyUpcomingEvents, sErr)
        End Function

        Public Function LoadEvent(iEventID As Integer, ByRef sErr As String) As EventData Implements IXPressEntryCommonAPI.LoadEvent
            Return Me.Channel.LoadEvent(iEventID, sErr)
        End Function

        ''' <summary>
        ''' Sends the cBaseArgs instance to the service and returns its BaseData items. The proxy
        ''' inspects neither the arguments nor the result.
        ''' </summary>
        Public Function GetDataObjects(Args As cBaseArgs, ByRef sErr As String) As List(Of BaseData) Implements IXPressEntryEvents.GetDataObjects
            Return Me.Channel.GetDataObjects(Args, sErr)
        End Function


    End Class


End Class
