' Stand-in for the outside utilities library (namespace Ralvaria.Utilities), which is not
' available here. It holds only the members that src/ names.
Imports System
Imports System.Collections.Generic

Namespace Ralvaria.Utilities

    Public Module modUtilities
        ''' <summary>
        ''' The exception's type and message, then each inner exception's, one line each, at most
        ''' iMaxLevels lines.
        ''' </summary>
        Public Function GetExceptionText(ex As Exception, iMaxLevels As Integer) As String
            Dim lines As New List(Of String)
            While ex IsNot Nothing AndAlso lines.Count < iMaxLevels
                lines.Add(ex.GetType().FullName & ": " & ex.Message)
                ex = ex.InnerException
            End While
            Return String.Join(Environment.NewLine, lines)
        End Function
    End Module

End Namespace

Namespace Ralvaria.Utilities.Logging

    Public Enum LOG_TYPE
        Debug
        Info
        Warning
        [Error]
    End Enum

    Public Class LogEntry
    End Class

End Namespace
