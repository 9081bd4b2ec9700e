' Stand-in for the outside service contract library (namespace XPressEntry), which is not
' available here. It declares the contract interfaces with the members and signatures that
' src/ implements and calls, and the connection status enum.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.ServiceModel
Imports System.Threading.Tasks
Imports Ralvaria.Models
Imports Ralvaria.Models.modXPEModelDataTypes
Imports Ralvaria.Utilities.Logging
Imports ServiceModel.Cancellation

Namespace XPressEntry

    Public Module modXPEDataTypes
        Public Enum CONNECTION_STATUS
            Connected
            Disconnected
            ServiceNotRunningOrConnectionToServiceFaulted
            CertificateNotValidinCertStore
            InvalidLoginCredentials
            TooManyInvalidAttempts
            CloudLoginNotAuthenticated
            CommunicationTimeout
            CONNECTION_LOST_USER_LOGGED_OUT
            CONNECTION_MODE_OFFLINE
            CONNECTION_OK = Connected
            CONNECTION_LOST = Disconnected
        End Enum
    End Module

    <ServiceContract>
    Public Interface IXPressEntryCommonAPI
        <OperationContract> Sub SubscribeClient(sName As String)
        <OperationContract> Sub UnsubscribeClient()
        <OperationContract> Sub SilentPing()
        <OperationContract> Function IsBadgeNumberInUse(sBadge As String, sUserID As String, ByRef sErr As String) As Boolean
        <OperationContract> Function DeleteBadge(iID As Integer, Optional ByRef sErr As String = "") As Boolean
        <OperationContract> Function GetAllReaders(ByRef sErr As String) As List(Of ReaderData)
        <OperationContract> Function GetIDScanReaderCount(ByRef sErr As String, Optional iReaderID As Integer = -1) As Integer
        <OperationContract> Function GetIDScanLicense(ByRef sErr As String) As String
        <OperationContract> Function GetIDScanMRZLicense(ByRef sErr As String) As String
        <OperationContract> Function GetIDScanLicenseCount(ByRef sErr As String) As Integer
        <OperationContract> Function GetFilteredReaders(bRFIDOnly As Boolean, bEnabledOnly As Boolean, Optional ByRef sErr As String = "") As List(Of ReaderData)
        <OperationContract> Function GetBadges(iLimit As Integer, iOffset As Integer, iID As Integer, Optional ByRef sErr As String = "") As List(Of BadgeData)
        <OperationContract> Function GetUsers(iLimit As Integer, iOffset As Integer, Optional iID As Integer = -1, Optional ByRef sErr As String = "", Optional sFilter As String = "", Optional ByRef iTotalAvailable As Integer = -1, Optional bLoadUDFs As Boolean = False) As List(Of UserData)
        <OperationContract> Function GetUsersWithIncrement(iUserID As Integer, iLImit As Integer, ByRef iPage As Integer, sFilter As String, ByRef iTotal As Integer, Optional ByRef sErr As String = "") As List(Of UserData)
        <OperationContract> Function GetBadgeActivity(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of ActivityData)
        <OperationContract> Function GetBadgeActivityDataTable(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "", Optional lUDFs As List(Of UDFData) = Nothing) As DataTable
        <OperationContract> Function GetAlerts(iLimit As Integer, iOffset As Integer, Optional ByRef sErr As String = "") As List(Of AlertData)
        <OperationContract> Function GetAlarms(searchFilter As SearchFilterData, Optional ByRef sErr As String = "") As List(Of AlarmActivityData)
        <OperationContract> Function UpdateAlarms(bAcknowledge As Boolean, lstAlarmIDs As List(Of Integer)) As Boolean
        <OperationContract> Function GetAlarmsCount(bTotal As Boolean, searchFilter As SearchFilterData, Optional ByRef sErr As String = "") As Integer
        <OperationContract> Function SaveOrUpdateBadge(bd As BadgeData, Optional ByRef sErr As String = "", Optional bDeleteBadge As Boolean = False, Optional ByRef iBadgeId As Integer = -1) As Boolean
        <OperationContract> Function UpdateAlerts(Optional bAcknowledge As Boolean = True, Optional iID As Integer = -1) As Boolean
        <OperationContract> Function GetLoggedInRole() As LoggedInUserRoleData
        <OperationContract> Function GetSettingsData() As SettingsData
        <OperationContract> Function GetBadgePrintingDatatable(iUserID As Integer, iBadgeID As Integer, ByRef sErr As String) As DataTable
        <OperationContract> Function CancelMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function FinishMuster(iMusterSiteID As Integer, iExistingMusterID As Integer, sMusterName As String, sMusterDescription As String, bExisting As Boolean, ByRef sErr As String) As Boolean
        <OperationContract> Function GetMissingMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData)
        <OperationContract> Function GetMusterActivity(dMoreRecentThan As Date, iMusterSite As Integer, Optional sWhere As String = "", Optional iRecordLimit As Integer = 200, Optional bShowImages As Boolean = False) As DataTable
        <OperationContract> Function GetMusterSites(ByRef sErr As String) As List(Of MusterSiteData)
        <OperationContract> Function GetScannedMusterUsers(iMusterSiteID As Integer, sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData)
        <OperationContract> Function MusterUser(iMusterSiteID As Integer, iStartZoneID As Integer, iMusterZoneID As Integer, dtTime As Date, iUserID As Integer, sUsername As String, iBadgeID As Integer, sBadgeNo As String, iReaderID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function MusterUsers(lMusterActivities As List(Of MusterActivityData), ByRef sErr As String) As Boolean
        <OperationContract> Function ResetMuster(iMusterSiteID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function GetMusterCounts(iMusterSiteID As Integer, ByRef iScannedCount As Integer, ByRef iMissingCount As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function SendHandheldControlMessage(lstReaderIDs As List(Of Integer), iControlMessage As Integer, iUserID As Integer, sMsg As String) As Boolean
        <OperationContract> Function DeleteEvent(iEventID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function ListEvents(sSearchVal As String, bIncludeArchived As Boolean, bOnlyUpcomingEvents As Boolean, ByRef sErr As String) As List(Of EventData)
        <OperationContract> Function LoadEvent(iEventID As Integer, ByRef sErr As String) As EventData
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryMusterAPI
        Inherits IXPressEntryCommonAPI
        <OperationContract> Function GetMusterActivities(iMusterSiteID As Integer, dtDate As Date, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData)
        <OperationContract> Function GetMusters(ByRef sErr As String) As List(Of MusterData)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryEvents
        Inherits IXPressEntryCommonAPI
        <OperationContract> Function SaveEvent(ByRef Ev As EventData, ByRef sErr As String) As Boolean
        <OperationContract> Function GetCompanies(ByRef sErr As String) As List(Of CompanyData)
        <OperationContract> Function GetGroups(ByRef sErr As String) As List(Of GroupData)
        <OperationContract> Function GetUsersForGroups(lstGroupIDs As List(Of Integer), ByRef serr As String) As List(Of UserData)
        <OperationContract> Function GetZones(ByRef sErr As String) As List(Of ZoneData)
        <OperationContract> Function ListEventActivities(iEventID As Integer, ByRef sErr As String) As DataTable
        <OperationContract> Function GetGroupUsers(ByRef sErr As String) As List(Of GroupUserData)
        <OperationContract> Function DeleteEventActivities(lstActivityIDs As List(Of Integer), ByRef sErr As String) As Boolean
        <OperationContract> Function ListSpecificEventActivities(lst As List(Of Integer), ByRef sErr As String) As DataTable
        <OperationContract> Function GetDataObjects(Args As cBaseArgs, ByRef sErr As String) As List(Of BaseData)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryQuestionnaire
        <OperationContract> Function GetQuestionnaireHistory(lstActFormID As List(Of Integer), ByRef sErr As String, Optional dtTo As Date = Nothing, Optional dtFrom As Date = Nothing, Optional iUserID As Integer = -1, Optional iCompanyID As Integer = -1, Optional iReaderID As Integer = -1, Optional bAccessGrantedOnly As Boolean = False, Optional bShowDeleted As Boolean = False) As DataTable
        <OperationContract> Function GetActivityFormFields(bRetrieveDeletedAtForms As Boolean, ByRef sErr As String) As DataTable
    End Interface

    <ServiceContract>
    Public Interface IRalvariaRFIDReaders
        <OperationContract> Function RFID_GetReaderState(iReaderID As Integer, ByRef sIP As String) As Integer
        <OperationContract> Sub RFID_NotifyReaderActuateRelay(bOpenGate As Boolean, iReaderID As Integer, iAntennaId As Integer, iSeconds As Integer)
        <OperationContract> Sub RFID_NotifyReadersDisconnect(iReaderID As Integer)
        <OperationContract> Sub RFID_NotifyReadersRemoval(iReaderID As Integer)
        <OperationContract> Sub RFID_NotifyReadersToUpdatePersonel(Optional lsBadgeNo As List(Of BadgeData) = Nothing, Optional lsBadgesToDelete As List(Of String) = Nothing)
        <OperationContract> Sub RFID_NotifyReadersToDeleteActivities(iReaderId As Integer)
        <OperationContract> Sub RFID_UpdateOrCreateReaderThreadsFromDatabase(Optional iReaderID As Integer = -1)
        <OperationContract> Sub RFID_NotifyReaderToRestoreFactoryDefaults(iReaderID As Integer)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryDataManagerControls
        <OperationContract> Sub DataManagerRestartAll()
        <OperationContract> Sub DataManagerSettingsUpdated(DMGuid As Guid, htSettings As Hashtable)
        <OperationContract> Sub DataManagerTableStateChanged(DMGuid As Guid, sKey As String, sValue As String)
        <OperationContract> Sub DataManagerRunSync(DMGuid As Guid, st As SyncType)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryServerControls
        <OperationContract> Function CheckAndRenewLetsEncryptCertificate() As Task(Of Boolean)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryAPIControls
        <OperationContract> Sub UpdateCachedVersionsResponse()
        <OperationContract> Sub RunStartupImportIfRequired()
        <OperationContract> Function GetConnectedReaderStreams() As List(Of ReaderData)
        <OperationContract> Function GetAllHandhelds(ByRef sErr As String) As List(Of ReaderData)
        <OperationContract> Function GetExternalReadersForPanel(iPanelID As Integer, ByRef sErr As String) As List(Of ReaderData)
        <OperationContract> Function GetAllDoors(ByRef sErr As String) As List(Of DoorData)
        <OperationContract> Sub XPESettingsUpdated(settings As cSettingsVariables)
        <OperationContract> Sub ServerActivityData(lActivityData As List(Of ActivityData))
        <OperationContract> Sub XPEUDFsUpdated(lUDFs As List(Of UDFData))
        <OperationContract> Sub UsersHistoryClicked(sfilter As String)
        <OperationContract> Sub ShowErrorMessage(sMsg As String)
        <OperationContract> Sub AddToActivityQueue(lsEvents As List(Of String), sClient As String)
        <OperationContract> Sub UserLastZoneHasChanged(lst As List(Of UserLastZoneData))
        <OperationContract> Sub DataObjectsUpdated(lst As List(Of BaseData))
    End Interface

    <ServiceContract(CallbackContract:=GetType(IXPressEntryAPICallbacks))>
    Public Interface IXPressEntryAPI
        Inherits IXPressEntryEvents, IXPressEntryMusterAPI, IXPressEntryQuestionnaire, IRalvariaRFIDReaders,
                 IXPressEntryDataManagerControls, IXPressEntryServerControls, IXPressEntryAPIControls

        Event OnSyncStatusChange(DMGuid As Guid, st As SyncType, bRunning As Boolean, bupdatedone As Boolean)
        Event OnAlertEvents(lstAlerts As List(Of AlertData), iQueueCount As Integer)
        Event OnDataManagerLoggedEvent(DMGuid As Guid, sEvent As String, lvl As LOG_TYPE)
        Event OnLetsEncryptLoggedEvent(sEvent As String, lvl As LOG_TYPE)
        Event OnZoneOccupanciesChanged()
        Event OnUserZoneChanged(lst As List(Of UserLastZoneData))
        Event OnDataUpdatedFromDataManagerOrImport(ht As Hashtable)
        Event OnMessageToClients(sMsg As String)
        Event OnReaderStatusChanged(lst As List(Of ReaderStatusData))
        Event OnReaderSetupOccurred(rdr As ReaderData)
        Event OnHandheldSetupNumberDevicesChanged(iCount As Integer)
        Event OnReaderDoorChanged(rdr As ReaderData)
        Event OnReaderStreamConnected(rData As ReaderData)
        Event OnReaderStreamDisconnected(rData As ReaderData)
        Event OnServerLogActivity(lstLM As List(Of LogEntry))
        Event OnServiceStatusChanged(bConnected As Boolean, iConnectedStatus As CONNECTION_STATUS, sMsg As String)
        Event OnUpdateUIActuateRelay(iRFIDReaderID As Integer, bSuccess As Boolean, bOn As Boolean, iPort As Integer, sErr As String)
        Event OnUpdateUiFromFreedomBoardUpdated(iRFID As Integer, iBadges As Integer, iBadgelength As Integer, iCurrentIndex As Integer)
        Event OnUpdateUIFromRFIDReaderChanges(iConnectionStatus As Integer, localId As Integer)
        Event OnEventModified(iEventID As Integer)
        Event OnRFIDMessage(logLevel As LOG_TYPE, sMsg As String, sIPAndPort As String, iRFIDType As Integer, iReaderID As Integer)
        Event OnSettingsSaved(settings As cSettingsVariables)
        Event OnUDFsUpdated(lUDFs As List(Of UDFData))
        Event NewQuestionnaireActivity()
        Event OnUserHistoryClicked(filterString As String)
        Event OnShowErrorMessage(smsg As String)

        ' Local: raises OnServiceStatusChanged on the client, never sent to the service.
        Sub RaiseOnServiceStatusChanged(bConnected As Boolean, iConnectedStatus As CONNECTION_STATUS, sMsg As String)

        <OperationContract(Name:="GetFilteredBadgeActivity")>
        Overloads Function GetBadgeActivity(filterType As ApplicationDataTypes, lstFilterIDS As List(Of Integer), sFilterText As String, dMoreRecentThan As Date, iLimit As Integer, iOffset As Integer, ByRef sErr As String) As List(Of ActivityData)
        <OperationContract(Name:="GetFilteredBadgeActivityDataTable")>
        Overloads Function GetBadgeActivityDataTable(filterType As ApplicationDataTypes, lstFilterIDS As List(Of Integer), sFilterText As String, dMoreRecentThan As Date, iLimit As Integer, iOffset As Integer, ByRef sErr As String) As DataTable

        <OperationContract> Function FindDataObjects(t1 As ApplicationDataTypes, sFilters As String, iLimit As Integer, iOffset As Integer, sOrder As String, ByRef sErr As String) As List(Of BaseData)
        <OperationContract> Function GetDataObjectCount(tName As ApplicationDataTypes, sField As String, sFilters As String, ByRef sErr As String) As Integer
        <OperationContract> Function GetDataObject(t As ApplicationDataTypes, iXPressEntryID As Integer, ByRef sErr As String) As BaseData
        <OperationContract> Function GetDataObjectByExternalID(t As ApplicationDataTypes, sExternalID As String, ByRef sErr As String) As BaseData
        <OperationContract> Function UpdateOrCreateDataObject(ByRef o As BaseData, ByRef sErr As String) As Boolean
        <OperationContract> Function DeleteDataObjectByExternal(t As ApplicationDataTypes, sExternalID As String, ByRef sErr As String) As Boolean
        <OperationContract> Function GetDataObjectAndDepedencies(XPEType As ApplicationDataTypes, bGetDeleted As Boolean, bGetDeletedDependencies As Boolean, ByRef dataObj As BaseData, ByRef sErr As String) As Boolean
        <OperationContract> Function DeleteDataObject(t As ApplicationDataTypes, iXPressEntryID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function RestoreDataObject(XPEType As ApplicationDataTypes, bd As BaseData, ByRef sErr As String) As Boolean
        <OperationContract> Function AsyncFindDataObjects(tName As ApplicationDataTypes, sFilters As String, iLimit As Integer, iOffset As Integer, sOrder As String, cancellationToken As CancellationTokenProxy) As Task(Of List(Of BaseData))
        <OperationContract> Function AsyncGetDataObject(XPEType As ApplicationDataTypes, iXPressEntryID As Integer, cancellationToken As CancellationTokenProxy) As Task(Of BaseData)
        <OperationContract> Function AsyncGetDataObjectCount(tName As ApplicationDataTypes, sField As String, sFilters As String, cancellationToken As CancellationTokenProxy) As Task(Of Integer)
        <OperationContract> Function AsyncGetDataObjectAndDepedencies(XPEType As ApplicationDataTypes, bGetDeleted As Boolean, bGetDeletedDependencies As Boolean, iRecordID As Integer, cancellationToken As CancellationTokenProxy) As Task(Of BaseData)
        <OperationContract> Function GetPictures(lstUserIds As List(Of Integer), lstPictureIds As List(Of Integer), bPicture As Boolean, bThumbnail As Boolean, bTiny As Boolean, ByRef sErr As String) As List(Of PictureData)
        <OperationContract> Function GetMapViewSummary(ByRef mvd As MapViewSummaryData, ByRef sErr As String) As Boolean
        <OperationContract> Function GetMapViewSummaries(iMapViewID As Integer, ByRef sErr As String) As List(Of MapViewSummaryData)
        <OperationContract> Sub ClearHTTPServiceCache()
        <OperationContract> Sub DumpHTTPServiceCache(sTable As String)
        <OperationContract> Sub SetDebugHTTPCacheForTable(sTable As String, iLevel As Integer, bEnabled As Boolean)
        <OperationContract> Function FindOrCreateClientReader(sComputerName As String, sGuid As String, ByRef sReaderName As String) As Integer
        <OperationContract> Sub DownloadSMSDataNow()
        <OperationContract> Sub RunActivityAndLogPurge(Optional iAge As Integer = -1, Optional iSize As Integer = -1)
        <OperationContract> Function GetReadersForTreeview(ByRef sErr As String) As List(Of ReaderData)
        <OperationContract> Function GetZoneOccupantCount(iZoneID As Integer) As Integer
        <OperationContract> Function GetZoneOccupants(lstZoneIDs As List(Of Integer), sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData)
        <OperationContract> Function GetZoneOccupantsAsUserLastZoneData(lstZoneIDs As List(Of Integer), sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserLastZoneData)
        <OperationContract> Function GetZoneLastChanged() As String
        <OperationContract> Function GetTempBadges(ByRef sErr As String) As DataTable
        <OperationContract> Function SetTempBadgeToUser(iUserID As Integer, iBadgeID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function GetNextBadge() As String
        <OperationContract> Function AddVisitorToUser(iUserID As Integer, sFirstName As String, sLastName As String, iBadgeID As Integer, ByRef v As VisitorData, ByRef sErr As String) As Boolean
        <OperationContract> Function DeleteVisitor(iVisitorID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function BuildReaderSetupData(iReaderID As Integer, Optional ByRef sQRDecoded As String = "") As String
        <OperationContract> Function CreateReader(rdr As ReaderData, bCreateDoor As Boolean, ByRef iReaderID As Integer, ByRef sErr As String) As Boolean
        <OperationContract> Function FindOrCreateDoor(sName As String, sErr As String) As DoorData
        <OperationContract> Function ExitUser(iUserID As Integer, iReaderID As Integer, sReason As String, ByRef sErr As String) As Boolean
        <OperationContract> Function EnterExitUser(iUserID As Integer, sUserName As String, iBadgeID As Integer, sBadgeNo As String, bAccessGranted As Boolean, iReaderID As Integer, iDoorID As Integer, dtTimestamp As Date, bEntryDirection As Boolean, ByRef actRet As BadgeActivityData, sMessage As String, iOccupants As Integer, sDestination As String, sCompany As String, ByRef sErr As String, sFullData As String) As Boolean
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryEventsCallbacks
        <OperationContract(IsOneWay:=True)> Sub ReaderStreamConnected(rData As ReaderData)
        <OperationContract(IsOneWay:=True)> Sub ReaderStreamDisconnected(rData As ReaderData)
        <OperationContract(IsOneWay:=True)> Sub ReaderStatusChanged(lst As List(Of ReaderStatusData))
        <OperationContract(IsOneWay:=True)> Sub ReaderSetupOccurred(rdr As ReaderData)
        <OperationContract(IsOneWay:=True)> Sub HandheldSetupNumberDevicesChanged(iCount As Integer)
        <OperationContract(IsOneWay:=True)> Sub ReaderDoorChanged(rdr As ReaderData)
        <OperationContract(IsOneWay:=True)> Sub DataUpdatedFromDataManagerOrImport(ht As Hashtable)
        <OperationContract(IsOneWay:=True)> Sub ActivityCreatedCallback(lst As List(Of ActivityData))
        <OperationContract(IsOneWay:=True)> Sub AlarmCreatedCallback(alarmData As AlarmActivityData)
        <OperationContract(IsOneWay:=True)> Sub AlarmUpdatedCallback(lst As List(Of AlarmActivityData))
        <OperationContract(IsOneWay:=True)> Sub DataObjectsChangedCallBack(lst As List(Of BaseData))
        <OperationContract(IsOneWay:=True)> Sub DataObjectsDeletedCallBack(lst As List(Of BaseData))
        <OperationContract(IsOneWay:=True)> Sub SettingsSaved(settings As cSettingsVariables)
        <OperationContract(IsOneWay:=True)> Sub UDFsUpdated(lUDFs As List(Of UDFData))
        <OperationContract(IsOneWay:=True)> Sub NewQuestionnaireActivity()
        <OperationContract(IsOneWay:=True)> Sub EventModified(iEventID As Integer)
        <OperationContract(IsOneWay:=True)> Sub ReaderLocationUpdatedCallback(rLoc As ReaderLocationData)
    End Interface

    <ServiceContract>
    Public Interface IRalvariaRFIDCallbacks
        <OperationContract(IsOneWay:=True)> Sub RFIDMessage(logLevel As LOG_TYPE, sMsg As String, sIPAndPort As String, iRFIDType As Integer, iReaderID As Integer)
        <OperationContract(IsOneWay:=True)> Sub UpdateUIFromRFIDReaderChanges(iConnectionStatus As Integer, localId As Integer)
        <OperationContract(IsOneWay:=True)> Sub UpdateUIActuateRelay(iRFIDReaderID As Integer, bSuccess As Boolean, bOn As Boolean, iPort As Integer, sErr As String)
        <OperationContract(IsOneWay:=True)> Sub UpdateUiFromFreedomBoardUpdated(iRFID As Integer, iBadges As Integer, iBadgelength As Integer, iCurrentIndex As Integer)
    End Interface

    <ServiceContract>
    Public Interface IXPressEntryAPICallbacks
        Inherits IXPressEntryAPIControls, IXPressEntryEventsCallbacks, IRalvariaRFIDCallbacks

        Event ActivityCreated(lst As List(Of ActivityData))
        Event AlarmCreated(alarmData As AlarmActivityData)
        Event DataObjectsChanged(lst As List(Of BaseData))
        Event DataObjectsDeleted(lst As List(Of BaseData))
        Event ReaderLocationUpdated(rLoc As ReaderLocationData)
        Event AlarmUpdated(lst As List(Of AlarmActivityData))

        <OperationContract(IsOneWay:=True)> Sub AlertEvents(lstAlerts As List(Of AlertData), iQueueCount As Integer)
        <OperationContract(IsOneWay:=True)> Sub DataManagerLoggedEvent(DMGuid As Guid, sEvent As String, lvl As LOG_TYPE)
        <OperationContract(IsOneWay:=True)> Sub LetsEncryptLoggedEvent(sEvent As String, lvl As LOG_TYPE)
        <OperationContract(IsOneWay:=True)> Sub MessageToClients(sMsg As String)
        <OperationContract(IsOneWay:=True)> Sub ZoneOccupanciesChanged()
        <OperationContract(IsOneWay:=True)> Sub UserZoneChanged(lst As List(Of UserLastZoneData))
        <OperationContract(IsOneWay:=True)> Sub ServerLogActivity(lstLM As List(Of LogEntry))
        <OperationContract(IsOneWay:=True)> Sub SyncStatusChange(DMGuid As Guid, st As SyncType, bRunning As Boolean, bupdatedone As Boolean)
    End Interface

End Namespace
