' Stand-in for the outside data model library (namespace Ralvaria.Models), which is not
' available here. It holds only the types that src/ names; the data classes are empty.
Imports System.Collections.Generic

Namespace Ralvaria.Models

    Public Module modXPEModelDataTypes
        Public Enum ApplicationDataTypes
            User
            Badge
            Reader
            Door
            Zone
        End Enum

        Public Enum SyncType
            Full
            Incremental
        End Enum
    End Module

    Public Class BaseData
    End Class

    Public Class ReaderData
    End Class

    Public Class UserData
    End Class

    Public Class BadgeData
    End Class

    Public Class AlertData
    End Class

    Public Class AlarmActivityData
    End Class

    Public Class SearchFilterData
    End Class

    Public Class LoggedInUserRoleData
    End Class

    Public Class SettingsData
    End Class

    Public Class ActivityData
    End Class

    Public Class BadgeActivityData
    End Class

    Public Class UDFData
    End Class

    Public Class MusterSiteData
    End Class

    Public Class MusterActivityData
    End Class

    Public Class MusterData
    End Class

    Public Class EventData
    End Class

    Public Class CompanyData
    End Class

    Public Class GroupData
    End Class

    Public Class GroupUserData
    End Class

    Public Class ZoneData
    End Class

    Public Class DoorData
    End Class

    Public Class ReaderStatusData
    End Class

    Public Class ReaderLocationData
    End Class

    Public Class UserLastZoneData
    End Class

    Public Class PictureData
    End Class

    Public Class MapViewSummaryData
    End Class

    Public Class VisitorData
    End Class

    Public Class cBaseArgs
    End Class

    ''' <summary>
    ''' Keeps the names of the settings changed since they were last sent.
    ''' </summary>
    Public Class cSettingsVariables
        Public ReadOnly Property Changes As New List(Of String)

        Public Sub ClearChanges()
            Changes.Clear()
        End Sub
    End Class

End Namespace
