' Forwards each operation of the XPressEntry service contract over a WCF duplex channel. Every
' method hands its arguments, in the same order, to MyBase.Channel, which is the proxy
' DuplexClientBase builds for IXPressEntryAPI, and returns whatever that proxy returns. No method
' adds checks, retries, caching or shared state, so argument validation, the meaning of -1 and
' empty filters, and the content of results are all decided on the far side of the channel. Errors
' arrive in two ways: a ByRef sErr string that the call fills in, and exceptions from the channel,
' which nothing here catches and which therefore reach the caller.
Option Explicit On
Option Strict On


Imports System.ServiceModel
Imports XPressEntry
Imports Ralvaria.Models
Imports Ralvaria.Models.modXPEModelDataTypes

Partial Public Class cXPressEntryAPIServiceInterface

    Partial Private Class XPressEntryAPIClient
        Inherits DuplexClientBase(Of IXPressEntryAPI)
        Implements IXPressEntryAPI

        ''' <summary>
        ''' Ev is ByRef, so if the proxy assigns a different EventData, the caller's variable refers
        ''' to that object after the call returns.
        ''' </summary>
        Public Overloads Function SaveEvent(ByRef Ev As EventData, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryEvents.SaveEvent
            Return MyBase.Channel.SaveEvent(Ev, sErr)
        End Function

        ''' <summary>
        ''' The Implements clause names IXPressEntryEvents even though the class implements only
        ''' IXPressEntryAPI. VB accepts this only because IXPressEntryAPI inherits that interface,
        ''' and the same holds for the muster and questionnaire members further down.
        ''' </summary>
        Public Overloads Function GetCompanies(ByRef sErr As String) As List(Of CompanyData) Implements XPressEntry.IXPressEntryEvents.GetCompanies
            Return MyBase.Channel.GetCompanies(sErr)
        End Function

        Public Overloads Function GetGroups(ByRef sErr As String) As List(Of GroupData) Implements XPressEntry.IXPressEntryEvents.GetGroups
            Return MyBase.Channel.GetGroups(sErr)
        End Function

        ''' <summary>
        ''' The group ID list goes across unchanged, so what an empty or Nothing list returns is
        ''' decided by the service, not here.
        ''' </summary>
        Public Overloads Function GetUsersForGroups(lstGroupIDs As List(Of Integer), ByRef serr As String) As List(Of UserData) Implements XPressEntry.IXPressEntryEvents.GetUsersForGroups
            Return MyBase.Channel.GetUsersForGroups(lstGroupIDs, serr)
        End Function

        Public Overloads Function GetZones(ByRef sErr As String) As List(Of ZoneData) Implements XPressEntry.IXPressEntryEvents.GetZones
            Return MyBase.Channel.GetZones(sErr)
        End Function

        ''' <summary>
        ''' The result is a DataTable rather than typed models, so code that reads its columns by
        ''' name fails at run time, not compile time, if the service changes a column.
        ''' </summary>
        Public Overloads Function ListEventActivities(iEventID As Integer, ByRef sErr As String) As DataTable Implements XPressEntry.IXPressEntryEvents.ListEventActivities
            Return MyBase.Channel.ListEventActivities(iEventID, sErr)
        End Function

        Public Overloads Function GetGroupUsers(ByRef sErr As String) As List(Of GroupUserData) Implements XPressEntry.IXPressEntryEvents.GetGroupUsers
            Return MyBase.Channel.GetGroupUsers(sErr)
        End Function

        ''' <summary>
        ''' The Boolean result and sErr both come straight from the proxy, and nothing here ties one
        ''' to the other, so a caller has to inspect both.
        ''' </summary>
        Public Overloads Function DeleteEventActivities(lstActivityIDs As List(Of Integer), ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryEvents.DeleteEventActivities
            Return MyBase.Channel.DeleteEventActivities(lstActivityIDs, sErr)
        End Function

        Public Overloads Function ListSpecificEventActivities(lst As List(Of Integer), ByRef sErr As String) As DataTable Implements XPressEntry.IXPressEntryEvents.ListSpecificEventActivities
            Return MyBase.Channel.ListSpecificEventActivities(lst, sErr)
        End Function

        ''' <summary>
        ''' This Sub returns no value and has no error string, so a failure can only reach the
        ''' caller as an exception from the channel.
        ''' </summary>
        Public Overloads Sub DownloadSMSDataNow() Implements XPressEntry.IXPressEntryAPI.DownloadSMSDataNow
            MyBase.Channel.DownloadSMSDataNow()
        End Sub

        Public Overloads Sub AddToActivityQueue(lsEvents As List(Of String), sClient As String) Implements XPressEntry.IXPressEntryAPI.AddToActivityQueue
            MyBase.Channel.AddToActivityQueue(lsEvents, sClient)
        End Sub

        ''' <summary>
        ''' The -1 defaults declared here are passed explicitly, so they are what the proxy receives
        ''' whenever the caller omits iAge or iSize.
        ''' </summary>
        Public Overloads Sub RunActivityAndLogPurge(Optional iAge As Integer = -1, Optional iSize As Integer = -1) Implements XPressEntry.IXPressEntryAPI.RunActivityAndLogPurge
            MyBase.Channel.RunActivityAndLogPurge(iAge, iSize)
        End Sub

        Public Overloads Function GetReadersForTreeview(ByRef sErr As String) As List(Of ReaderData) Implements XPressEntry.IXPressEntryAPI.GetReadersForTreeview
            Return MyBase.Channel.GetReadersForTreeview(sErr)
        End Function

        ''' <summary>
        ''' There is no sErr on this call, so a failed lookup cannot be told apart from a real count
        ''' except through an exception thrown by the channel.
        ''' </summary>
        Public Overloads Function GetZoneOccupantCount(iZoneID As Integer) As Integer Implements XPressEntry.IXPressEntryAPI.GetZoneOccupantCount
            Return MyBase.Channel.GetZoneOccupantCount(iZoneID)
        End Function

        ''' <summary>
        ''' This method and GetZoneOccupantsAsUserLastZoneData take identical arguments and differ
        ''' only in the element type of the list they return.
        ''' </summary>
        Public Overloads Function GetZoneOccupants(lstZoneIDs As List(Of Integer), sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserData) Implements XPressEntry.IXPressEntryAPI.GetZoneOccupants
            Return MyBase.Channel.GetZoneOccupants(lstZoneIDs, sFilter, iLimit, sErr)
        End Function

        Public Overloads Function GetZoneOccupantsAsUserLastZoneData(lstZoneIDs As List(Of Integer), sFilter As String, iLimit As Integer, ByRef sErr As String) As List(Of UserLastZoneData) Implements XPressEntry.IXPressEntryAPI.GetZoneOccupantsAsUserLastZoneData
            Return MyBase.Channel.GetZoneOccupantsAsUserLastZoneData(lstZoneIDs, sFilter, iLimit, sErr)
        End Function

        Public Overloads Function GetZoneLastChanged() As String Implements XPressEntry.IXPressEntryAPI.GetZoneLastChanged
            Return MyBase.Channel.GetZoneLastChanged()
        End Function

        ''' <summary>
        ''' The filter type, IDs, text, cutoff date, limit and offset are forwarded in that order.
        ''' GetBadgeActivityDataTable takes the same list and differs only in returning a DataTable.
        ''' </summary>
        Public Overloads Function GetBadgeActivity(filterType As ApplicationDataTypes, lstFilterIDS As List(Of Integer), sFilterText As String, dMoreRecentThan As Date, iLimit As Integer, iOffset As Integer, ByRef sErr As String) As List(Of ActivityData) Implements XPressEntry.IXPressEntryAPI.GetBadgeActivity
            Return MyBase.Channel.GetBadgeActivity(filterType, lstFilterIDS, sFilterText, dMoreRecentThan, iLimit, iOffset, sErr)
        End Function

        Public Overloads Function GetBadgeActivityDataTable(filterType As ApplicationDataTypes, lstFilterIDS As List(Of Integer), sFilterText As String, dMoreRecentThan As Date, iLimit As Integer, iOffset As Integer, ByRef sErr As String) As DataTable Implements XPressEntry.IXPressEntryAPI.GetBadgeActivityDataTable
            Return MyBase.Channel.GetBadgeActivityDataTable(filterType, lstFilterIDS, sFilterText, dMoreRecentThan, iLimit, iOffset, sErr)
        End Function

        Public Overloads Function GetTempBadges(ByRef sErr As String) As DataTable Implements XPressEntry.IXPressEntryAPI.GetTempBadges
            Return MyBase.Channel.GetTempBadges(sErr)
        End Function

        ''' <summary>
        ''' The user and badge IDs are forwarded as given, and no check is made here that the badge
        ''' is one listed by GetTempBadges.
        ''' </summary>
        Public Overloads Function SetTempBadgeToUser(iUserID As Integer, iBadgeID As Integer, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryAPI.SetTempBadgeToUser
            Return MyBase.Channel.SetTempBadgeToUser(iUserID, iBadgeID, sErr)
        End Function

        Public Overloads Function GetNextBadge() As String Implements XPressEntry.IXPressEntryAPI.GetNextBadge
            Return MyBase.Channel.GetNextBadge()
        End Function

        ''' <summary>
        ''' v is ByRef, so a VisitorData assigned by the proxy replaces the caller's variable when
        ''' the call returns.
        ''' </summary>
        Public Overloads Function AddVisitorToUser(iUserID As Integer, sFirstName As String, sLastName As String, iBadgeID As Integer, ByRef v As VisitorData, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryAPI.AddVisitorToUser
            Return MyBase.Channel.AddVisitorToUser(iUserID, sFirstName, sLastName, iBadgeID, v, sErr)
        End Function

        Public Overloads Function DeleteVisitor(iVisitorID As Integer, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryAPI.DeleteVisitor
            Return MyBase.Channel.DeleteVisitor(iVisitorID, sErr)
        End Function

        ''' <summary>
        ''' iMusterSiteID, dtDate and iLimit pass through untouched, so their valid ranges are
        ''' defined only by the service.
        ''' </summary>
        Public Overloads Function GetMusterActivities(iMusterSiteID As Integer, dtDate As Date, iLimit As Integer, ByRef sErr As String) As List(Of MusterActivityData) Implements XPressEntry.IXPressEntryMusterAPI.GetMusterActivities
            Return MyBase.Channel.GetMusterActivities(iMusterSiteID, dtDate, iLimit, sErr)
        End Function

        Public Overloads Function GetMusters(ByRef sErr As String) As List(Of MusterData) Implements XPressEntry.IXPressEntryMusterAPI.GetMusters
            Return MyBase.Channel.GetMusters(sErr)
        End Function

        ''' <summary>
        ''' sQRDecoded is Optional ByRef, so a caller that omits it gets a hidden temporary from VB
        ''' and anything the proxy writes there is lost. A caller must pass its own variable to
        ''' receive that value.
        ''' </summary>
        Public Overloads Function BuildReaderSetupData(ByVal iReaderID As Integer, Optional ByRef sQRDecoded As String = "") As String Implements XPressEntry.IXPressEntryAPI.BuildReaderSetupData
            Return MyBase.Channel.BuildReaderSetupData(iReaderID, sQRDecoded)
        End Function

        ''' <summary>
        ''' iReaderID is ByRef, so the ID the proxy assigns is written back into the caller's
        ''' variable. bCreateDoor is forwarded unchanged.
        ''' </summary>
        Public Overloads Function CreateReader(rdr As Ralvaria.Models.ReaderData, bCreateDoor As Boolean, ByRef iReaderID As Integer, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryAPI.CreateReader
            Return MyBase.Channel.CreateReader(rdr, bCreateDoor, iReaderID, sErr)
        End Function

        Public Overloads Function FindOrCreateDoor(sName As String, ByVal sErr As String) As DoorData Implements XPressEntry.IXPressEntryAPI.FindOrCreateDoor
            Return MyBase.Channel.FindOrCreateDoor(sName, sErr)
        End Function

        Public Overloads Function ExitUser(iUserID As Integer, iReaderID As Integer, sReason As String, ByRef sErr As String) As Boolean Implements XPressEntry.IXPressEntryAPI.ExitUser
            Return MyBase.Channel.ExitUser(iUserID, iReaderID, sReason, sErr)
        End Function

        ''' <summary>
        ''' dtTo comes before dtFrom in the parameter list and is forwarded in that order, so
        ''' positional callers must give the end date first. An omitted date arrives as Nothing,
        ''' which for Date is the type's default value, while omitted IDs arrive as -1 and the flags
        ''' as False.
        ''' </summary>
        Public Overloads Function GetQuestionnaireHistory(lstActFormID As List(Of Integer), ByRef sErr As String, Optional dtTo As Date = Nothing, Optional dtFrom As Date = Nothing, Optional iUserID As Integer = -1, Optional iCompanyID As Integer = -1, Optional iReaderID As Integer = -1, Optional bAccessGrantedOnly As Boolean = False, Optional bShowDeleted As Boolean = False) As DataTable Implements XPressEntry.IXPressEntryQuestionnaire.GetQuestionnaireHistory
            Return MyBase.Channel.GetQuestionnaireHistory(lstActFormID, sErr, dtTo, dtFrom, iUserID, iCompanyID, iReaderID, bAccessGrantedOnly, bShowDeleted)
        End Function


        ''' <summary>
        ''' The ByVal flag is forwarded unchanged, so whether deleted forms are included is decided
        ''' by the service.
        ''' </summary>
        Public Overloads Function GetActivityFormFields(ByVal bRetrieveDeletedAtForms As Boolean, ByRef sErr As String) As DataTable Implements XPressEntry.IXPressEntryQuestionnaire.GetActivityFormFields
            Return MyBase.Channel.GetActivityFormFields(bRetrieveDeletedAtForms, sErr)
        End Function


    End Class

End Class
