' Stand-in for the outside cancellation helper library (namespace ServiceModel.Cancellation),
' which is not available here. src/ only passes the token through.
Namespace ServiceModel.Cancellation

    Public Class CancellationTokenProxy
    End Class

End Namespace
