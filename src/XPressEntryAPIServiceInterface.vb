' Wraps a duplex WCF channel to the API service, checks on a timer whether that service can be
' reached, carries the outcome of a login, and converts database values to .NET types. The nested
' client passes each contract call unchanged through the channel that DuplexClientBase provides,
' so results, ByRef outputs and errors all come from the service. The availability checker keeps
' an instance of the outer interface class and calls its CheckServiceConnection. It reports each
' result through RaiseOnServiceStatusChanged and re-arms its own one-shot timer until StopRunning
' clears it. LoginResult only holds values, and the module's Null* helpers turn DBNull, Nothing or
' values that fail to convert into a default instead of throwing.
Imports XPressEntry
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports ServiceModel.Cancellation
Imports System.Threading.Tasks

Partial Public Class cXPressEntryAPIServiceInterface

    Partial Private Class XPressEntryAPIClient
        Inherits DuplexClientBase(Of IXPressEntryAPI)
        Implements IXPressEntryAPI

        ''' <summary>
        ''' Every member of this client hands its arguments to Channel, the typed proxy that
        ''' DuplexClientBase creates for IXPressEntryAPI. No member adds logic, so ByRef sErr and
        ''' the other ByRef arguments are filled only by what the channel call assigns back.
        ''' </summary>
        Public Function GetDataObjectCount(tName As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, sField As String, sFilters As String, ByRef sErr As String) As Integer Implements IXPressEntryAPI.GetDataObjectCount
            Return Channel.GetDataObjectCount(tName, sField, sFilters, sErr)
        End Function

        Public Function GetDataObject(t As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, iXPressEntryID As Integer, ByRef sErr As String) As BaseData Implements IXPressEntryAPI.GetDataObject
            Return Channel.GetDataObject(t, iXPressEntryID, sErr)
        End Function

        Public Function GetDataObjectByExternalID(t As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, sExternalID As String, ByRef sErr As String) As BaseData Implements IXPressEntryAPI.GetDataObjectByExternalID
            Return Channel.GetDataObjectByExternalID(t, sExternalID, sErr)
        End Function

        ''' <summary>
        ''' o is ByRef, so after the call the caller's variable can point to a different object than
        ''' the one passed in.
        ''' </summary>
        Public Function UpdateOrCreateDataObject(ByRef o As BaseData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.UpdateOrCreateDataObject
            Return Channel.UpdateOrCreateDataObject(o, sErr)
        End Function

        Public Sub DataObjectsUpdated(lst As System.Collections.Generic.List(Of Ralvaria.Models.BaseData)) Implements IXPressEntryAPI.DataObjectsUpdated
            Channel.DataObjectsUpdated(lst)
        End Sub

        Public Function DeleteDataObjectByExternal(t As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, sExternalID As String, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteDataObjectByExternal
            Return Channel.DeleteDataObjectByExternal(t, sExternalID, sErr)
        End Function

        Public Function GetDataObjectAndDepedencies(XPEType As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, bGetDeleted As Boolean, _
                                                        bGetDeletedDependencies As Boolean, _
                                                    ByRef dataObj As Ralvaria.Models.BaseData, _
                                                    ByRef sErr As String) As Boolean Implements IXPressEntryAPI.GetDataObjectAndDepedencies
            ' dataObj is both sent and received, and the Boolean result is passed straight through
            ' from the service.
            Return Channel.GetDataObjectAndDepedencies(XPEType, bGetDeleted, bGetDeletedDependencies, dataObj, sErr)
        End Function

        Public Function DeleteDataObject(t As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, iXPressEntryID As Integer, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.DeleteDataObject
            Return Channel.DeleteDataObject(t, iXPressEntryID, sErr)
        End Function

        Public Function RestoreDataObject(XPEType As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, _
                                              bd As Ralvaria.Models.BaseData, _
                                          ByRef sErr As String) As Boolean Implements IXPressEntryAPI.RestoreDataObject
            Return Channel.RestoreDataObject(XPEType, bd, sErr)
        End Function

        Public Sub UserLastZoneHasChanged(lst As System.Collections.Generic.List(Of Ralvaria.Models.UserLastZoneData)) Implements IXPressEntryAPI.UserLastZoneHasChanged
            Channel.UserLastZoneHasChanged(lst)
        End Sub

        Public Function GetPictures(lstUserIds As System.Collections.Generic.List(Of Integer), _
                                        lstPictureIds As System.Collections.Generic.List(Of Integer), _
                                        bPicture As Boolean, _
                                        bThumbnail As Boolean, _
                                        bTiny As Boolean, _
                                        ByRef sErr As String) As System.Collections.Generic.List(Of Ralvaria.Models.PictureData) Implements IXPressEntryAPI.GetPictures
            Return Channel.GetPictures(lstUserIds, lstPictureIds, bPicture, bThumbnail, bTiny, sErr)
        End Function


        ''' <summary>
        ''' This implements a member of IXPressEntryServerControls rather than IXPressEntryAPI. That
        ''' only compiles because this class, through IXPressEntryAPI, also implements that
        ''' interface.
        ''' </summary>
        Public Function CheckAndRenewLetsEncryptCertificate() As System.Threading.Tasks.Task(Of Boolean) Implements IXPressEntryServerControls.CheckAndRenewLetsEncryptCertificate
            Return Channel.CheckAndRenewLetsEncryptCertificate()

        End Function

        Public Function EnterExitUser(ByVal iUserID As Integer, _
                               ByVal sUserName As String, _
                               ByVal iBadgeID As Integer, _
                               ByVal sBadgeNo As String, _
                               ByVal bAccessGranted As Boolean, _
                               ByVal iReaderID As Integer, _
                               ByVal iDoorID As Integer, _
                               ByVal dtTimestamp As Date, _
                               ByVal bEntryDirection As Boolean, _
                               ByRef actRet As BadgeActivityData, _
                               ByVal sMessage As String, _
                               ByVal iOccupants As Integer, _
                               ByVal sDestination As String, _
                               ByVal sCompany As String, _
                               ByRef sErr As String, _
                               ByVal sFullData As String) As Boolean Implements IXPressEntryAPI.EnterExitUser

            ' The sixteen arguments are forwarded in declaration order. actRet and sErr are ByRef
            ' and come back filled by the channel call.
            Return Channel.EnterExitUser(iUserID, sUserName, iBadgeID, sBadgeNo, bAccessGranted, iReaderID, iDoorID, dtTimestamp, bEntryDirection, actRet, sMessage, iOccupants, sDestination, sCompany, sErr, sFullData)

        End Function

        Public Sub ClearHTTPServiceCache() Implements IXPressEntryAPI.ClearHTTPServiceCache
            Channel.ClearHTTPServiceCache()
        End Sub

        Public Sub DumpHTTPServiceCache(ByVal sTable As String) Implements IXPressEntryAPI.DumpHTTPServiceCache
            Channel.DumpHTTPServiceCache(sTable)
        End Sub

        Public Sub SetDebugHTTPCacheForTable(ByVal sTable As String, ByVal iLevel As Integer, ByVal bEnabled As Boolean) Implements IXPressEntryAPI.SetDebugHTTPCacheForTable
            Channel.SetDebugHTTPCacheForTable(sTable, iLevel, bEnabled)
        End Sub

        Public Function GetMapViewSummary(ByRef mvd As MapViewSummaryData, ByRef sErr As String) As Boolean Implements IXPressEntryAPI.GetMapViewSummary
            Return Channel.GetMapViewSummary(mvd, sErr)
        End Function

        Public Function GetMapViewSummaries(ByVal iMapViewID As Integer, ByRef sErr As String) As List(Of MapViewSummaryData) Implements IXPressEntryAPI.GetMapViewSummaries
            Return Channel.GetMapViewSummaries(iMapViewID, sErr)
        End Function

        Function AsyncFindDataObjects(ByVal tName As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, _
                                      ByVal sFilters As String, _
                                      ByVal iLimit As Integer,
                                      ByVal iOffset As Integer,
                                      ByVal sOrder As String,
                                      ByVal cancellationToken As CancellationTokenProxy) As Task(Of List(Of BaseData)) Implements IXPressEntryAPI.AsyncFindDataObjects
            ' The channel's task is returned without awaiting, so a fault or cancellation shows up
            ' only when the caller awaits it. The cancellation token proxy is forwarded with the
            ' other arguments.
            Return Channel.AsyncFindDataObjects(tName, sFilters, iLimit, iOffset, sOrder, cancellationToken)
        End Function

        Function AsyncGetDataObject(ByVal XPEType As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, _
                                    ByVal iXPressEntryID As Integer, _
                                    ByVal cancellationToken As CancellationTokenProxy) As Task(Of BaseData) Implements IXPressEntryAPI.AsyncGetDataObject
            Return Channel.AsyncGetDataObject(XPEType, iXPressEntryID, cancellationToken)
        End Function

        Function AsyncGetDataObjectCount(ByVal tName As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, _
                                                ByVal sField As String, _
                                                ByVal sFilters As String, _
                                         cancellationToken As CancellationTokenProxy) As Task(Of Integer) Implements IXPressEntryAPI.AsyncGetDataObjectCount
            Return Channel.AsyncGetDataObjectCount(tName, sField, sFilters, cancellationToken)
        End Function

        Function AsyncGetDataObjectAndDepedencies(XPEType As Ralvaria.Models.modXPEModelDataTypes.ApplicationDataTypes, _
                                                   bGetDeleted As Boolean, _
                                                   bGetDeletedDependencies As Boolean, _
                                                   iRecordID As Integer, _
                                   cancellationToken As CancellationTokenProxy) As Task(Of BaseData) Implements IXPressEntryAPI.AsyncGetDataObjectAndDepedencies
            Return Channel.AsyncGetDataObjectAndDepedencies(XPEType, bGetDeleted, bGetDeletedDependencies, iRecordID, cancellationToken)
        End Function
    End Class


End Class
''' <summary>
''' Polls the service connection on a background timer and turns each result into an available or
''' unavailable notification on the shared interface instance.
''' </summary>
Public Class cCheckIfServiceIsAvailable
    Private m_Instance As cXPressEntryAPIServiceInterface = Nothing
    ''' <summary>
    ''' This field is the only handle to the timer. Once it is Nothing, every re-arm path in
    ''' CheckService skips, which is how polling stops.
    ''' </summary>
    Private tmrCheck As System.Threading.Timer = Nothing
    Private m_oTimerLock As New Object

    Public Sub New(ByVal cInstance As cXPressEntryAPIServiceInterface)
        m_Instance = cInstance
        ' The due time is 500 ms and the period is Infinite, so the timer fires once. Each
        ' CheckService pass schedules the next one, which means passes never overlap even when a
        ' connection check is slow.
        tmrCheck = New System.Threading.Timer(AddressOf CheckService, Nothing, 500, Threading.Timeout.Infinite)
    End Sub

    Public Sub StopRunning()
        SyncLock m_oTimerLock
            If Not tmrCheck Is Nothing Then
                ' Stopping the timer before Dispose keeps any further callback from being queued.
                ' Clearing the field under the lock makes the re-arm guards in CheckService skip,
                ' so a pass that is still running does not schedule another check.
                tmrCheck.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
                tmrCheck.Dispose()
                tmrCheck = Nothing
            End If
        End SyncLock
    End Sub

    Private Sub CheckService(ByVal state As Object)
        Dim sError As String = ""

        ' With no instance, the status is CONNECTION_LOST, nothing is reported and the check
        ' keeps re-arming.
        Dim ret As CONNECTION_STATUS = CONNECTION_STATUS.CONNECTION_LOST
        If Not m_Instance Is Nothing Then
            ' The True argument and sError are passed to the instance's connection check. sError
            ' then becomes the message when the result is a failure.
            ret = m_Instance.CheckServiceConnection(True, sError)
        End If
        ' These three statuses all count as available. For example, CONNECTION_MODE_OFFLINE still
        ' raises True with "Service Available", and any other status, such as CONNECTION_LOST,
        ' takes the Else branch and raises False.
        If ret = CONNECTION_STATUS.CONNECTION_OK Or ret = CONNECTION_STATUS.CONNECTION_LOST_USER_LOGGED_OUT Or ret = CONNECTION_STATUS.CONNECTION_MODE_OFFLINE Then
            If Not m_Instance Is Nothing Then

                ' A logged-out status is reported as available but with the text "Service
                ' Connected" rather than "Service Available".
                If ret = CONNECTION_STATUS.CONNECTION_LOST_USER_LOGGED_OUT Then
                    m_Instance.RaiseOnServiceStatusChanged(True, ret, "Service Connected")
                Else
                    m_Instance.RaiseOnServiceStatusChanged(True, ret, "Service Available")
                End If

            End If
            ' Both branches re-arm with the same 2000 ms delay. Checking the field under the
            ' lock that StopRunning takes avoids re-arming after StopRunning has cleared it.
            SyncLock m_oTimerLock
                If Not tmrCheck Is Nothing Then tmrCheck.Change(2000, Threading.Timeout.Infinite)
            End SyncLock

        Else
            ' On failure the message sent is whatever text CheckServiceConnection put in sError,
            ' and the poll still repeats every 2000 ms.
            If Not m_Instance Is Nothing Then m_Instance.RaiseOnServiceStatusChanged(False, ret, sError)
            SyncLock m_oTimerLock
                If Not tmrCheck Is Nothing Then tmrCheck.Change(2000, Threading.Timeout.Infinite)
            End SyncLock
        End If
    End Sub
End Class

''' <summary>
''' Holds the result of a login attempt: the connection status, error text, the logged-in user's
''' role data, and whether a button press started the attempt. It has no logic beyond get and set.
''' </summary>
Public Class LoginResult
    Private m_Ret As modXPEDataTypes.CONNECTION_STATUS
    Private m_sErr As String
    Private m_loggedinUser As Ralvaria.Models.LoggedInUserRoleData
    Private m_FromButtonPress As Boolean
    Public Sub New(ByVal ret As modXPEDataTypes.CONNECTION_STATUS, _
                   ByVal err As String, _
                   ByVal fromButton As Boolean, _
                   ByVal loggedin As Ralvaria.Models.LoggedInUserRoleData)
        m_Ret = ret
        m_sErr = err
        m_FromButtonPress = fromButton
        m_loggedinUser = loggedin
    End Sub

    Public Property LoggedInUser As Ralvaria.Models.LoggedInUserRoleData
        Get
            Return m_loggedinUser
        End Get
        Set(ByVal value As Ralvaria.Models.LoggedInUserRoleData)
            m_loggedinUser = value
        End Set
    End Property

    Public Property ErrorString As String
        Get
            Return m_sErr
        End Get
        Set(ByVal value As String)
            m_sErr = value
        End Set
    End Property

    Public Property Ret As modXPEDataTypes.CONNECTION_STATUS
        Get
            Return m_Ret
        End Get
        Set(ByVal value As modXPEDataTypes.CONNECTION_STATUS)
            m_Ret = value
        End Set
    End Property

    Public Property FromButtonPress As Boolean
        Get
            Return m_FromButtonPress
        End Get
        Set(ByVal value As Boolean)
            m_FromButtonPress = value
        End Set
    End Property


End Class

Public Module modAPIInterface
    ''' <summary>
    ''' -1 is the default returned by NullToInt and NullToInteger when a value is DBNull, Nothing or
    ''' cannot be converted.
    ''' </summary>
    Public Const INVALID_ID As Integer = -1
    ''' <summary>
    ''' A module-level, public and mutable flag, so every caller in the program shares one value.
    ''' </summary>
    Public g_bRecordWasSaved As Boolean = False
    ''' <summary>
    ''' Returns bDefault for DBNull and for values that CBool cannot convert. Nothing is not DBNull,
    ''' so it reaches CBool and yields False even when bDefault is True.
    ''' </summary>
    Public Function NullToBool(ByVal vArg As Object, Optional ByVal bDefault As Boolean = False) As Boolean
        ' If CBool throws, for example on "abc", control jumps to the E0 label inside the Else
        ' branch, so the value falls back to bDefault.
        On Error GoTo E0
        If Not vArg Is DBNull.Value Then
            NullToBool = CBool(vArg)
        Else
E0:
            NullToBool = bDefault
        End If
        On Error GoTo 0
    End Function


    Public Function NullToInt(ByVal vArg As Object, Optional ByVal iDefault As Integer = INVALID_ID) As Integer
        ' Delegates so that both names share one conversion and the same -1 default.
        Return NullToInteger(vArg, iDefault)
    End Function
    Public Function NullToString(ByVal vArg As Object, Optional ByVal sDefault As String = "") As String
        ' The default is set first so that a failed CStr in the Try leaves it in place rather than
        ' an empty result.
        NullToString = sDefault
        If vArg Is DBNull.Value OrElse vArg Is Nothing Then
            NullToString = sDefault
        Else
            Try
                NullToString = CStr(vArg)
            Catch ex As Exception

            End Try

        End If
    End Function

    ''' <summary>
    ''' Returns iDefault for DBNull, Nothing, or any value that CInt cannot convert, including one
    ''' outside the Integer range, because the Catch assigns it.
    ''' </summary>
    Public Function NullToInteger(ByVal Value As Object, _
                                   Optional ByVal iDefault As Integer = INVALID_ID) As Integer
        NullToInteger = iDefault
        Try
            If Not IsDBNull(Value) = True Then
                If Value Is Nothing Then

                    NullToInteger = iDefault
                Else
                    ' CInt rounds halves to the nearest even number, so 2.5 becomes 2 and 3.5
                    ' becomes 4. "12" becomes 12, and "abc" throws and ends up as -1 with the
                    ' default default.
                    NullToInteger = CInt(Value)
                End If

            End If
        Catch ex As Exception
            NullToInteger = iDefault
        End Try

    End Function


    Public Function NullToDouble(ByVal Value As Object, _
                                  Optional ByVal dDefault As Double = 0.0) As Double
        NullToDouble = dDefault
        Try
            If Not IsDBNull(Value) = True Then
                ' Val reads only the leading numeric part of the text, so "12.5kg" gives 12.5.
                ' Text with no leading number, such as "abc", gives 0 rather than dDefault, and
                ' DBNull keeps dDefault.
                NullToDouble = Val(Value)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The return value is never assigned when the value is DBNull or CDate throws, so those cases
    ''' return the default DateTime, DateTime.MinValue.
    ''' </summary>
    Public Function NullToDate(ByVal Value As Object) As DateTime
        Try
            If Not IsDBNull(Value) = True Then
                NullToDate = CDate(Value)
            End If
        Catch ex As Exception

        End Try

    End Function


    Public Function NullToBoolean(ByVal Value As Object) As Boolean
        ' False is the result for DBNull and for any value CBool rejects. It is also the result
        ' for Nothing, because CBool(Nothing) is False.
        NullToBoolean = False
        Try
            If Not IsDBNull(Value) = True Then
                NullToBoolean = CBool(Value)
            End If
        Catch ex As Exception

        End Try

    End Function

    Public Function UtcNowForDBInsert() As DateTime
        ' Keeps the current UTC tick count but marks the Kind as Unspecified. Code that acts on
        ' Kind, such as ToUniversalTime, would treat this value as local time and shift it, so
        ' callers must remember it already holds UTC.
        Return New DateTime(DateTime.UtcNow.Ticks, DateTimeKind.Unspecified)
    End Function

End Module
