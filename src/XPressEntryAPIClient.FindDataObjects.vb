' Adds one lookup operation to the nested duplex client, which forwards a filtered, paged and
' ordered data search to the remote service and hands back the service's list and error text.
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
        Inherits System.ServiceModel.DuplexClientBase(Of XPressEntry.IXPressEntryAPI)
        Implements XPressEntry.IXPressEntryAPI

        ''' <summary>
        ''' Every argument goes to the service unchanged, with no local checks on the limit, offset
        ''' or filter text; sErr is ByRef, so whatever error text the channel writes reaches the
        ''' caller.
        ''' </summary>
        Public Function FindDataObjects(ByVal t1 As ApplicationDataTypes, ByVal sFilters As String, ByVal iLimit As Integer, ByVal iOffset As Integer, ByVal sOrder As String, ByRef sErr As String) As List(Of BaseData) Implements XPressEntry.IXPressEntryAPI.FindDataObjects
            ' Channel is the proxy that DuplexClientBase provides, so this call runs over the
            ' client's open duplex connection.
            Return Channel.FindDataObjects(t1, sFilters, iLimit, iOffset, sOrder, sErr)
        End Function

    End Class

End Class
