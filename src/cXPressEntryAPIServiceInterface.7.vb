Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports System.ServiceModel
Imports Ralvaria.Models.modXPEModelDataTypes

Partial Public Class cXPressEntryAPIServiceInterface
    Implements XPressEntry.IXPressEntryAPI
    Implements XPressEntry.IXPressEntryAPICallbacks
    Implements XPressEntry.IXPressEntryEventsCallbacks
    Implements XPressEntry.IRalvariaRFIDCallbacks
    Implements IDisposable

    Partial Private Class XPressEntryAPIClient
        Inherits ServiceModel.DuplexClientBase(Of XPressEntry.IXPressEntryAPI)
        Implements XPressEntry.IXPressEntryAPI

        ''' <summary>
        ''' Paging and sorting values reach the service unchanged, with no checks here, so the
        ''' service decides what a zero or negative iLimit or iOffset, or an empty sFilters or
        ''' sOrder, means. sErr is ByRef, so the service's error text comes back through it.
        ''' Timeouts and communication faults from the channel are raised as exceptions to the
        ''' caller instead.
        ''' </summary>
        Public Function FindDataObjects(ByVal t1 As ApplicationDataTypes, ByVal sFilters As String, ByVal iLimit As Integer, ByVal iOffset As Integer, ByVal sOrder As String, ByRef sErr As String) As List(Of BaseData) Implements XPressEntry.IXPressEntryAPI.FindDataObjects
            ' Channel is the proxy that DuplexClientBase provides. The call blocks until the
            ' service replies or the binding's timeout expires.
            Return Channel.FindDataObjects(t1, sFilters, iLimit, iOffset, sOrder, sErr)
        End Function

        ''' <summary>
        ''' These declarations exist because the interface requires every event to be
        ''' implemented. The outer class separately implements the callback interfaces for the
        ''' server's notifications.
        ''' </summary>
        Public Event OnReaderDoorChanged As XPressEntry.IXPressEntryAPI.OnReaderDoorChangedEventHandler Implements XPressEntry.IXPressEntryAPI.OnReaderDoorChanged

        Public Event OnReaderStreamConnected As XPressEntry.IXPressEntryAPI.OnReaderStreamConnectedEventHandler Implements XPressEntry.IXPressEntryAPI.OnReaderStreamConnected

        Public Event OnReaderStreamDisconnected As XPressEntry.IXPressEntryAPI.OnReaderStreamDisconnectedEventHandler Implements XPressEntry.IXPressEntryAPI.OnReaderStreamDisconnected

        Public Event OnServerLogActivity As XPressEntry.IXPressEntryAPI.OnServerLogActivityEventHandler Implements XPressEntry.IXPressEntryAPI.OnServerLogActivity

        Public Event OnServiceStatusChanged As XPressEntry.IXPressEntryAPI.OnServiceStatusChangedEventHandler Implements XPressEntry.IXPressEntryAPI.OnServiceStatusChanged

        Public Event OnUpdateUIActuateRelay As XPressEntry.IXPressEntryAPI.OnUpdateUIActuateRelayEventHandler Implements XPressEntry.IXPressEntryAPI.OnUpdateUIActuateRelay

        Public Event OnUpdateUiFromFreedomBoardUpdated As XPressEntry.IXPressEntryAPI.OnUpdateUiFromFreedomBoardUpdatedEventHandler Implements XPressEntry.IXPressEntryAPI.OnUpdateUiFromFreedomBoardUpdated

        Public Event OnUpdateUIFromRFIDReaderChanges As XPressEntry.IXPressEntryAPI.OnUpdateUIFromRFIDReaderChangesEventHandler Implements XPressEntry.IXPressEntryAPI.OnUpdateUIFromRFIDReaderChanges

        Public Event OnEventModified As XPressEntry.IXPressEntryAPI.OnEventModifiedEventHandler Implements XPressEntry.IXPressEntryAPI.OnEventModified

        Public Event OnRFIDMessage As XPressEntry.IXPressEntryAPI.OnRFIDMessageEventHandler Implements XPressEntry.IXPressEntryAPI.OnRFIDMessage

        Public Event OnSettingsSaved As XPressEntry.IXPressEntryAPI.OnSettingsSavedEventHandler Implements XPressEntry.IXPressEntryAPI.OnSettingsSaved

        Public Event OnUDFsUpdated As XPressEntry.IXPressEntryAPI.OnUDFsUpdatedEventHandler Implements XPressEntry.IXPressEntryAPI.OnUDFsUpdated

        Public Event NewQuestionnaireActivity As XPressEntry.IXPressEntryAPI.NewQuestionnaireActivityEventHandler Implements XPressEntry.IXPressEntryAPI.NewQuestionnaireActivity

        Public Event OnUserHistoryClicked As XPressEntry.IXPressEntryAPI.OnUserHistoryClickedEventHandler Implements XPressEntry.IXPressEntryAPI.OnUserHistoryClicked

        Public Event OnShowErrorMessage As XPressEntry.IXPressEntryAPI.OnShowErrorMessageEventHandler Implements XPressEntry.IXPressEntryAPI.OnShowErrorMessage

    End Class

End Class
