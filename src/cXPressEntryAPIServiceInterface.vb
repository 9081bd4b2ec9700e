Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Principal
Imports System.ServiceModel
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports XPressEntry

<CallbackBehavior(IncludeExceptionDetailInFaults:=True, UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Partial Public Class cXPressEntryAPIServiceInterface
    Implements IXPressEntryAPI, IXPressEntryAPICallbacks, IXPressEntryEventsCallbacks, IRalvariaRFIDCallbacks, IDisposable

    ''' <summary>
    ''' Shared by every service call; it is built lazily by _XPressEntryAPIInstance, replaced when
    ''' it is faulted, closing or closed, and set to Nothing by SetServiceConnectionDetails,
    ''' CloseCientConnection and CloseChannel so that the next call builds a fresh one.
    ''' </summary>
    Private _XPressEntryAPIClient As XPressEntryAPIClient = Nothing
    ''' <summary>
    ''' Set True only after SubscribeClient succeeds. It is cleared by the Closed and Faulted
    ''' handlers and by any status change raised with bConnected False, so it follows the last known
    ''' subscription state rather than the channel state.
    ''' </summary>
    Private m_bSubscribed As Boolean = False
    Public ReadOnly Property Subscribed() As Boolean
        Get
            Return m_bSubscribed
        End Get
    End Property

    ''' <summary>
    ''' Name passed to the service when subscribing; the short constructor takes it from the
    ''' application's product name.
    ''' </summary>
    Protected Friend m_sClientName As String = ""
    Protected Friend m_sServiceHostName As String = "localhost"
    ''' <summary>
    ''' When the username is empty, each constructor and SetServiceConnectionDetails fills both
    ''' fields from the current Windows identity. The account name becomes the username and the SID
    ''' string becomes the password.
    ''' </summary>
    Protected Friend _username As String = ""
    Protected Friend _password As String = ""
    Protected Friend _validateCertificate As Boolean = False
    ''' <summary>
    ''' Used as the expected DNS identity of the service endpoint, but only when certificate
    ''' validation is off.
    ''' </summary>
    Protected Friend _certificateIdentitiy As String = "XPressEntryService"
    ''' <summary>
    ''' Holds at most one availability checker; StartRunningCheck and StopRunningCheck stop it
    ''' before replacing or dropping it.
    ''' </summary>
    Private m_cCheckIfServiceIsAvailable As cCheckIfServiceIsAvailable = Nothing
    ''' <summary>
    ''' Open timeout in seconds. Any value of zero or below falls back to 15 seconds when the
    ''' binding is built, and a change only affects clients built afterwards.
    ''' </summary>
    Protected m_iOpenTimeout As Integer = 15
    Public Property OpenTimeout() As Integer
        Get
            Return m_iOpenTimeout
        End Get
        Set(value As Integer)
            m_iOpenTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Set True before this class closes or aborts a client on purpose, so the factory's Closed and
    ''' Faulted handlers do not report a disconnection; it is reset to False each time a new client
    ''' is built.
    ''' </summary>
    Private m_bForceClose As Boolean = False
    Private disposedValue As Boolean

    ''' <summary>
    ''' Every event below is raised from a service callback. The class's callback behaviour disables
    ''' the synchronization context and allows concurrent calls, so handlers may run on pool threads
    ''' and at the same time, and UI code must marshal back itself.
    ''' </summary>
    Public Event ActivityCreated As IXPressEntryAPICallbacks.ActivityCreatedEventHandler Implements IXPressEntryAPICallbacks.ActivityCreated
    Public Event AlarmCreated As IXPressEntryAPICallbacks.AlarmCreatedEventHandler Implements IXPressEntryAPICallbacks.AlarmCreated
    Public Event DataObjectsChanged As IXPressEntryAPICallbacks.DataObjectsChangedEventHandler Implements IXPressEntryAPICallbacks.DataObjectsChanged
    Public Event DataObjectsDeleted As IXPressEntryAPICallbacks.DataObjectsDeletedEventHandler Implements IXPressEntryAPICallbacks.DataObjectsDeleted
    Public Event ReaderLocationUpdated As IXPressEntryAPICallbacks.ReaderLocationUpdatedEventHandler Implements IXPressEntryAPICallbacks.ReaderLocationUpdated
    Public Event AlarmUpdated As IXPressEntryAPICallbacks.AlarmUpdatedEventHandler Implements IXPressEntryAPICallbacks.AlarmUpdated
    Public Event OnSyncStatusChange As IXPressEntryAPI.OnSyncStatusChangeEventHandler Implements IXPressEntryAPI.OnSyncStatusChange
    Public Event OnAlertEvents As IXPressEntryAPI.OnAlertEventsEventHandler Implements IXPressEntryAPI.OnAlertEvents
    Public Event OnDataManagerLoggedEvent As IXPressEntryAPI.OnDataManagerLoggedEventEventHandler Implements IXPressEntryAPI.OnDataManagerLoggedEvent
    Public Event OnLetsEncryptLoggedEvent As IXPressEntryAPI.OnLetsEncryptLoggedEventEventHandler Implements IXPressEntryAPI.OnLetsEncryptLoggedEvent
    Public Event OnZoneOccupanciesChanged As IXPressEntryAPI.OnZoneOccupanciesChangedEventHandler Implements IXPressEntryAPI.OnZoneOccupanciesChanged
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
    Public Event OnUserZoneChanged As IXPressEntryAPI.OnUserZoneChangedEventHandler Implements IXPressEntryAPI.OnUserZoneChanged
    Public Event OnSettingsSaved As IXPressEntryAPI.OnSettingsSavedEventHandler Implements IXPressEntryAPI.OnSettingsSaved
    Public Event OnUDFsUpdated As IXPressEntryAPI.OnUDFsUpdatedEventHandler Implements IXPressEntryAPI.OnUDFsUpdated
    Public Event OnNewQuestionnaireActivity As IXPressEntryAPI.NewQuestionnaireActivityEventHandler Implements IXPressEntryAPI.NewQuestionnaireActivity
    Public Event OnUserHistoryClickedEvent As IXPressEntryAPI.OnUserHistoryClickedEventHandler Implements IXPressEntryAPI.OnUserHistoryClicked
    Public Event OnShowErrorMessageEvent As IXPressEntryAPI.OnShowErrorMessageEventHandler Implements IXPressEntryAPI.OnShowErrorMessage

    ''' <summary>
    ''' Builds only the connection settings: no channel is opened here and no availability checker
    ''' is started, unlike the longer overload with its default bUseTimer.
    ''' </summary>
    Public Sub New(ByVal sHostName As String, sUsername As String, sPassword As String)
        m_sServiceHostName = sHostName
        m_sClientName = My.Application.Info.ProductName
        _username = sUsername
        _password = sPassword

        ' An empty or Nothing username means "log in as the current Windows user"; any password
        ' passed in is then replaced by the user's SID string.
        If (String.IsNullOrEmpty(_username)) Then
            Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
            _username = currentUser.Name
            _password = currentUser.User.Value
        End If
    End Sub

    ''' <summary>
    ''' Stores all connection settings without opening a channel. The checker is created with a
    ''' reference to this instance, so it must not be used before the fields above are set.
    ''' </summary>
    Public Sub New(ByVal sHostName As String, sUsername As String, sPassword As String, sClientName As String, bValidateServiceCert As Boolean, sCertificateIdentity As String, Optional bUseTimer As Boolean = True)
        m_sServiceHostName = sHostName
        m_sClientName = sClientName
        _username = sUsername
        _password = sPassword

        _certificateIdentitiy = sCertificateIdentity
        _validateCertificate = bValidateServiceCert

        If (String.IsNullOrEmpty(_username)) Then
            Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
            _username = currentUser.Name
            _password = currentUser.User.Value
        End If

        If (bUseTimer = True) Then
            m_cCheckIfServiceIsAvailable = New cCheckIfServiceIsAvailable(Me)
        End If

    End Sub

    ''' <summary>
    ''' Stopping first guarantees that two checkers never run against the same instance.
    ''' </summary>
    Public Sub StartRunningCheck()
        StopRunningCheck()
        m_cCheckIfServiceIsAvailable = New cCheckIfServiceIsAvailable(Me)
    End Sub

    Public Sub StopRunningCheck()
        If (m_cCheckIfServiceIsAvailable IsNot Nothing) Then
            m_cCheckIfServiceIsAvailable.StopRunning()
            m_cCheckIfServiceIsAvailable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns Connected only if a ping goes through. With bLoggingIn True the channel is opened
    ''' with the stored credentials and the client is subscribed as a side effect; otherwise
    ''' placeholder credentials are used and no subscription is made. sErr is always written on
    ''' success and usually on failure.
    ''' </summary>
    Public Function CheckServiceConnection(bLoggingIn As Boolean, ByRef sErr As String) As modXPEDataTypes.CONNECTION_STATUS
        Dim iStatus As modXPEDataTypes.CONNECTION_STATUS = modXPEDataTypes.CONNECTION_STATUS.Disconnected
        Try

            If bLoggingIn = True Then
                ' Login path: real credentials, plus SubscribeClient inside
                ' _XPressEntryAPIInstance, so a success here also raises OnServiceStatusChanged
                ' with Connected.
                _XPressEntryAPIInstance(False).SilentPing()
            Else
                _XPressEntryAPIInstance(True).SilentPing()
            End If
            iStatus = modXPEDataTypes.CONNECTION_STATUS.Connected
        Catch mse As EndpointNotFoundException
            sErr = "Service Not Running"
            ' No listener answered at the host and port, which is reported apart from
            ' authentication problems.
            iStatus = CONNECTION_STATUS.ServiceNotRunningOrConnectionToServiceFaulted
        Catch e As Security.MessageSecurityException
            ' Matched by message text, so this branch depends on the framework's English wording
            ' for a DNS identity mismatch between the certificate and _certificateIdentitiy.
            If (e.Message.Contains("Identity check failed for outgoing message. The expected DNS identity of the remote endpoint")) Then
                sErr = "Service Certificate Setup Error: " & e.Message
                iStatus = modXPEDataTypes.CONNECTION_STATUS.CertificateNotValidinCertStore
            Else
                If (e.InnerException IsNot Nothing) Then
                    ' The HTTP-style status text of the inner exception picks the outcome. For
                    ' example, "Unauthorized" gives InvalidLoginCredentials, while "Internal
                    ' Server Error" only sets sErr and leaves iStatus at Disconnected.
                    If e.InnerException.Message = "Unauthorized" Then
                        sErr = "Login details are incorrect, expired, or revoked."
                        iStatus = modXPEDataTypes.CONNECTION_STATUS.InvalidLoginCredentials
                    ElseIf e.InnerException.Message = "Forbidden" Then
                        sErr = "Too many invalid login attempts.  Try again in 30 seconds"
                        iStatus = modXPEDataTypes.CONNECTION_STATUS.TooManyInvalidAttempts
                    ElseIf (e.InnerException.Message = "Internal Server Error") Then
                        sErr = "Service not connected to database"
                    ElseIf (e.InnerException.Message = "Proxy Authentication Required") Then
                        ' This branch sets only the status; sErr keeps whatever the caller passed
                        ' in.
                        iStatus = modXPEDataTypes.CONNECTION_STATUS.CloudLoginNotAuthenticated
                    End If
                Else
                    sErr = GetExceptionText(e, 25)
                End If
            End If
        Catch ex As TimeoutException
            sErr = "The Connection to the Server Timed Out.  Error: " & ex.Message & vbCrLf & vbCrLf & GetExceptionText(ex, 20)
            iStatus = modXPEDataTypes.CONNECTION_STATUS.CommunicationTimeout
        Catch ex As Exception
            ' Any other failure keeps the initial Disconnected status and adds up to 20 levels of
            ' exception text.
            sErr = "Error Connecting to the server: " & ex.Message & vbCrLf & vbCrLf & GetExceptionText(ex, 20)
        End Try
        ' Replaces any message on success, so callers can always show sErr.
        If iStatus = CONNECTION_STATUS.Connected Then
            sErr = "Success:  Service Connected"
        End If
        Return iStatus
    End Function
    ''' <summary>
    ''' Does nothing when every value matches the current one. Otherwise it stores the new values
    ''' and discards the current client so that the next call rebuilds the binding and endpoint with
    ''' them; it does not reconnect by itself.
    ''' </summary>
    Public Sub SetServiceConnectionDetails(sHostName As String, sUsername As String, sPassword As String, bValidate As Boolean, sCertID As String)
        If m_sServiceHostName <> sHostName OrElse _username <> sUsername OrElse _password <> sPassword OrElse _validateCertificate <> bValidate OrElse sCertID <> _certificateIdentitiy Then
            _certificateIdentitiy = sCertID
            _validateCertificate = bValidate
            m_sServiceHostName = sHostName
            _username = sUsername
            _password = sPassword

            ' Same fallback as the constructors. Comparing with the raw arguments above means an
            ' empty username differs from the filled-in Windows name each time, so such calls
            ' always reset the client.
            If (String.IsNullOrEmpty(_username)) Then
                Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent()
                _username = currentUser.Name
                _password = currentUser.User.Value
            End If

            If _XPressEntryAPIClient IsNot Nothing Then
                Try
                    ' Suppresses the Disconnected status event that closing or aborting would
                    ' otherwise trigger through the factory handlers.
                    m_bForceClose = True
                    If _XPressEntryAPIClient.State = CommunicationState.Opened Then
                        _XPressEntryAPIClient.Close()
                    Else
                        _XPressEntryAPIClient.Abort()
                    End If
                Finally
                    _XPressEntryAPIClient = Nothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Close is attempted only from the Opened state, because closing in other states can throw;
    ''' anything else is aborted. The field is cleared even if Close throws, which lets the
    ''' exception propagate to the caller.
    ''' </summary>
    Public Sub CloseCientConnection()
        If _XPressEntryAPIClient IsNot Nothing Then
            Try
                If _XPressEntryAPIClient.State = CommunicationState.Opened Then
                    _XPressEntryAPIClient.Close()
                Else
                    _XPressEntryAPIClient.Abort()
                End If
            Finally
                _XPressEntryAPIClient = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns an open client, creating it if needed. Dead clients are dropped first, then a new
    ''' one is configured (binding, endpoint, certificate mode and fault handlers), and finally an
    ''' unopened client gets credentials, is opened and, outside status checks, is subscribed.
    ''' </summary>
    Private Function _XPressEntryAPIInstance(Optional bCheckingClientStatus As Boolean = False) As IXPressEntryAPI
        If _XPressEntryAPIClient IsNot Nothing Then
            ' Faulted, Closing and Closed clients cannot be reopened in WCF, so they are discarded
            ' and m_bForceClose keeps their teardown silent.
            If _XPressEntryAPIClient.State = CommunicationState.Faulted OrElse _XPressEntryAPIClient.State = CommunicationState.Closed OrElse _XPressEntryAPIClient.State = CommunicationState.Closing Then
                m_bForceClose = True
                _XPressEntryAPIClient.Abort()
                _XPressEntryAPIClient.Close()
                _XPressEntryAPIClient = Nothing
            End If
        End If


        If (_XPressEntryAPIClient Is Nothing) Then
            Dim _binding As New System.ServiceModel.NetTcpBinding()
            ' Transport security carries no client credential; the username and password travel as
            ' message credentials under TransportWithMessageCredential, which is the mode left in
            ' force below.
            _binding.Security.Transport.ClientCredentialType = TcpClientCredentialType.None

            _binding.Security.Message.ClientCredentialType = MessageCredentialType.UserName
            _binding.Security.Mode = SecurityMode.Transport
            'max size is 2gb - overriding node setting which is probably 64kb
            _binding.MaxReceivedMessageSize = 2147483647
            _binding.Security.Mode = SecurityMode.TransportWithMessageCredential
            ' Process-wide setting from ServicePointManager that affects every HTTP connection in
            ' the application, not just this client.
            Net.ServicePointManager.DefaultConnectionLimit = 200
            'set timeouts
            If m_iOpenTimeout > 0 Then
                ' TimeSpan(hours, minutes, seconds); for example, an OpenTimeout of 20 gives
                ' 00:00:20.
                _binding.OpenTimeout = New TimeSpan(0, 0, m_iOpenTimeout)
            Else
                _binding.OpenTimeout = New TimeSpan(0, 0, 15)
            End If
            ' Close, send and receive timeouts are all fixed at 30 seconds whatever OpenTimeout
            ' is.
            _binding.CloseTimeout = New TimeSpan(0, 0, 30)
            _binding.SendTimeout = New TimeSpan(0, 0, 30)
            _binding.ReceiveTimeout = New TimeSpan(0, 0, 30)


            'Try making the binding reliable too...
            _binding.ReliableSession.Enabled = True
            _binding.ReliableSession.Ordered = True
            ' Reliable session is on with in-order delivery; its 25-second inactivity limit is
            ' below the 30-second receive timeout.
            _binding.ReliableSession.InactivityTimeout = New TimeSpan(0, 0, 25)

            'Map the port, endpoint name, and address...

            'net.tcp://CouldBeHostNameorIPAddress:1234/FixedEndpointName

            'Mapping the address to use the same fixed endpoint for all - required for Visual Studio WCF Proxy and Cloud-based API
            Dim _endpoint As EndpointAddress = Nothing
            'Set the tcp address to the exact same endpoint name, port, etc for Visual Studio WCF service reference builder
            If _validateCertificate = False Then
                ' The address is the host name plus fixed port 29999 and a fixed path. With
                ' validation off, the endpoint is told to expect _certificateIdentitiy as its DNS
                ' identity, so the certificate's name may differ from the host name; with
                ' validation on, the host name in the address is the expected identity.
                _endpoint = New EndpointAddress(New Uri("net.tcp://" + m_sServiceHostName + ":29999/xpress_entry_api"), EndpointIdentity.CreateDnsIdentity(_certificateIdentitiy))
            Else
                _endpoint = New EndpointAddress("net.tcp://" + m_sServiceHostName + ":29999/xpress_entry_api")
            End If

            ' Passing Me makes this instance the duplex callback object, so the service's
            ' callbacks arrive at the methods in the region below.
            _XPressEntryAPIClient = New XPressEntryAPIClient(Me, _binding, _endpoint)

            If (_validateCertificate = True) Then
                ' PeerOrChainTrust accepts a service certificate that is in the trusted-people
                ' store or chains to a trusted root; None skips that check.
                _XPressEntryAPIClient.ChannelFactory.Credentials.ServiceCertificate.Authentication.CertificateValidationMode = Security.X509CertificateValidationMode.PeerOrChainTrust
            Else
                _XPressEntryAPIClient.ChannelFactory.Credentials.ServiceCertificate.Authentication.CertificateValidationMode = Security.X509CertificateValidationMode.None
            End If

            _XPressEntryAPIClient.ChannelFactory.Credentials.SupportInteractive = True


            'Set this back to false so things connect
            m_bForceClose = False
            ' Handlers are attached to the channel factory of this client only, and m_bForceClose
            ' was just reset, so later unexpected closes or faults raise Disconnected.
            AddHandler _XPressEntryAPIClient.ChannelFactory.Closed, AddressOf ConnectionToServer_Closed
            AddHandler _XPressEntryAPIClient.ChannelFactory.Faulted, AddressOf ConnectionToServer_Faulted
        End If


        ' A client that is already opening is returned as is, without setting credentials or
        ' subscribing again.
        If (_XPressEntryAPIClient.State <> CommunicationState.Opened AndAlso _XPressEntryAPIClient.State <> CommunicationState.Opening) Then
            If (bCheckingClientStatus = False) Then
                'Set username and pass here...
                If (Not String.IsNullOrEmpty(_username) OrElse Not String.IsNullOrEmpty(_password)) Then
                    _XPressEntryAPIClient.ClientCredentials.UserName.UserName = _username
                    _XPressEntryAPIClient.ClientCredentials.UserName.Password = _password
                End If
            Else
                'This will not work.  Used to log in the XPressEntryCommonAPI functions ie ping, to see if service is running
                _XPressEntryAPIClient.ClientCredentials.UserName.UserName = "FAILEDAUTHENTICATION"
                _XPressEntryAPIClient.ClientCredentials.UserName.Password = "FAILEDAUTHENTICATION"
            End If

            If (_XPressEntryAPIClient.State <> CommunicationState.Opened) Then
                _XPressEntryAPIClient.Open()
            End If

            ' Status checks never subscribe, so a ping does not register this client for callbacks
            ' or raise a Connected status.
            If (bCheckingClientStatus = False) Then
                SubscribeClient(m_sClientName)
            End If
        End If
        Return _XPressEntryAPIClient
    End Function

    ''' <summary>
    ''' Public wrapper that gives callers the same lazy open-and-subscribe behaviour.
    ''' </summary>
    Function GetXPEAPIClient(bCheckingClientStatus As Boolean) As IXPressEntryAPI
        Return _XPressEntryAPIInstance(bCheckingClientStatus)
    End Function

    ''' <summary>
    ''' Any close of the factory clears the subscription flag, but the status event is raised only
    ''' for closes this class did not start.
    ''' </summary>
    Protected Friend Sub ConnectionToServer_Closed(sender As Object, e As EventArgs)
        m_bSubscribed = False
        'If remove client was called then don't raise a Disconnected error
        If m_bForceClose = False Then
            SetTimerAndStatusChanged("Service Connection Closed", modXPEDataTypes.CONNECTION_STATUS.Disconnected, False)
        End If
    End Sub
    Protected Friend Sub ConnectionToServer_Faulted(sender As Object, e As EventArgs)
        m_bSubscribed = False
        'If remove client was called then don't raise a Disconnected error
        If m_bForceClose = False Then
            SetTimerAndStatusChanged("Service Connection Faulted", modXPEDataTypes.CONNECTION_STATUS.Disconnected, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the field directly, so the client must already exist and be open;
    ''' _XPressEntryAPIInstance calls this right after Open. The Connected status is raised only
    ''' after the service call returns without throwing.
    ''' </summary>
    Public Sub SubscribeClient(sName As String) Implements IXPressEntryCommonAPI.SubscribeClient
        _XPressEntryAPIClient.SubscribeClient(sName)
        m_bSubscribed = True
        SetTimerAndStatusChanged("Service Connected", modXPEDataTypes.CONNECTION_STATUS.Connected, True)
    End Sub

    ''' <summary>
    ''' The single place where the Disconnected and Connected status changes reported by this class
    ''' are published. It also keeps m_bSubscribed in step with the state it reports.
    ''' </summary>
    Private Sub SetTimerAndStatusChanged(sMsg As String, iConnectedStatus As modXPEDataTypes.CONNECTION_STATUS, bConnected As Boolean)
        m_bSubscribed = bConnected
        RaiseEvent OnServiceStatusChanged(m_bSubscribed, iConnectedStatus, sMsg)
    End Sub

    ''' <summary>
    ''' Forwards a status pushed from outside to listeners. If the status is
    ''' CloudLoginNotAuthenticated while still marked subscribed, it subscribes again through
    ''' _XPressEntryAPIInstance, which may first build and open a new client.
    ''' </summary>
    Public Sub RaiseOnServiceStatusChanged(bConnected As Boolean, iConnectedStatus As modXPEDataTypes.CONNECTION_STATUS, sMsg As String) Implements IXPressEntryAPI.RaiseOnServiceStatusChanged
        Static iLastConnectedStatus As modXPEDataTypes.CONNECTION_STATUS = modXPEDataTypes.CONNECTION_STATUS.ServiceNotRunningOrConnectionToServiceFaulted

        RaiseEvent OnServiceStatusChanged(bConnected, iConnectedStatus, sMsg)
        If iConnectedStatus = modXPEDataTypes.CONNECTION_STATUS.CloudLoginNotAuthenticated AndAlso m_bSubscribed Then
            _XPressEntryAPIInstance(False).SubscribeClient(m_sClientName)
        End If
        iLastConnectedStatus = iConnectedStatus
    End Sub

    Public Sub UnsubscribeClient() Implements IXPressEntryCommonAPI.UnsubscribeClient
        Try
            ' The service is called only when a subscription exists on an open channel; errors are
            ' ignored so that the Disconnected status below is always raised.
            If (m_bSubscribed AndAlso _XPressEntryAPIClient IsNot Nothing) Then
                If (_XPressEntryAPIClient.State = CommunicationState.Opened) Then
                    _XPressEntryAPIClient.UnsubscribeClient()
                End If
            End If
        Catch ex As Exception

        End Try

        SetTimerAndStatusChanged("Service Disconnected", modXPEDataTypes.CONNECTION_STATUS.Disconnected, False)
    End Sub

    ''' <summary>
    ''' Tries an orderly shutdown: unsubscribe, then Close, aborting if Close fails. Unlike
    ''' UnsubscribeClient, it raises no status event of its own; any notice comes from the factory
    ''' handlers, depending on m_bForceClose.
    ''' </summary>
    Public Sub CloseChannel()
        If (_XPressEntryAPIClient IsNot Nothing) Then
            If (_XPressEntryAPIClient.State = CommunicationState.Opened) Then
                Try
                    _XPressEntryAPIClient.UnsubscribeClient()
                Catch ex As Exception
                    'Silent fail here.
                End Try
                'Responsible for closing the communication object properly
                'Never try to cast an IClientChannel as IDisposable
                Try
                    'Gracefully close the connection.
                    _XPressEntryAPIClient.Close()
                Catch ex As TimeoutException
                    'If the close fails, abort it
                    Console.WriteLine(ex.Message)
                    ' After a failed Close, Abort is the only way to release the channel; timeouts
                    ' and communication errors are logged to the console and swallowed.
                    _XPressEntryAPIClient.Abort()
                Catch ex As CommunicationException
                    'If the close fails, abort it
                    Console.WriteLine(ex.Message)
                    _XPressEntryAPIClient.Abort()
                Catch ex As Exception
                    'Failed when multiple accounts successively log in and out, causing the SAME proxy to be reused 
                    'despite being aborted (I'd assume?).
                    _XPressEntryAPIClient.Abort()
                    ' Other exceptions escape after Abort, so the field below is not cleared; the
                    ' aborted client is then in the Closed state and is rebuilt by the next
                    ' _XPressEntryAPIInstance call.
                    Throw ex
                End Try
            Else
                ' Abort is used for any state other than Opened, including Created, Opening and
                ' Faulted.
                _XPressEntryAPIClient.Abort()
            End If

            _XPressEntryAPIClient = Nothing
        End If
    End Sub

#Region "Implement XPressEntry General Call Back"

    ''' <summary>
    ''' Each callback in this region re-raises its arguments unchanged as the matching public event,
    ''' on the WCF callback thread.
    ''' </summary>
    Public Sub AlertEvents(lstAlerts As List(Of AlertData), iQueueCount As Integer) Implements IXPressEntryAPICallbacks.AlertEvents
        RaiseEvent OnAlertEvents(lstAlerts, iQueueCount)
    End Sub


    ''' <summary>
    ''' RFID callbacks are forwarded the same way; the meaning of the integer connection status is
    ''' left to the handlers.
    ''' </summary>
    Public Sub UpdateUIFromRFIDReaderChanges(iConnectionStatus As Integer, localId As Integer) Implements IRalvariaRFIDCallbacks.UpdateUIFromRFIDReaderChanges
        RaiseEvent OnUpdateUIFromRFIDReaderChanges(iConnectionStatus, localId)

    End Sub

    Public Sub UpdateUIActuateRelay(iRFIDReaderID As Integer, bSuccess As Boolean, bOn As Boolean, iPort As Integer, sErr As String) Implements IRalvariaRFIDCallbacks.UpdateUIActuateRelay
        RaiseEvent OnUpdateUIActuateRelay(iRFIDReaderID, bSuccess, bOn, iPort, sErr)
    End Sub

    Public Sub UpdateUiFromFreedomBoardUpdated(iRFID As Integer, iBadges As Integer, iBadgelength As Integer, iCurrentIndex As Integer) Implements IRalvariaRFIDCallbacks.UpdateUiFromFreedomBoardUpdated
        RaiseEvent OnUpdateUiFromFreedomBoardUpdated(iRFID, iBadges, iBadgelength, iCurrentIndex)
    End Sub

    ''' <summary>
    ''' DMGuid identifies the source of the log entry and is passed through unchanged for listeners
    ''' to filter on.
    ''' </summary>
    Public Sub DataManagerLoggedEvent(DMGuid As Guid, sEvent As String, lvl As Logging.LOG_TYPE) Implements IXPressEntryAPICallbacks.DataManagerLoggedEvent
        RaiseEvent OnDataManagerLoggedEvent(DMGuid, sEvent, lvl)
    End Sub

    Public Sub LetsEncryptLoggedEvent(sEvent As String, lvl As Logging.LOG_TYPE) Implements IXPressEntryAPICallbacks.LetsEncryptLoggedEvent
        RaiseEvent OnLetsEncryptLoggedEvent(sEvent, lvl)
    End Sub

    Public Sub MessageToClients(sMsg As String) Implements IXPressEntryAPICallbacks.MessageToClients
        RaiseEvent OnMessageToClients(sMsg)
    End Sub

    ''' <summary>
    ''' Carries no data, so listeners have to fetch current occupancies through the API themselves.
    ''' </summary>
    Public Sub ZoneOccupanciesChanged() Implements IXPressEntryAPICallbacks.ZoneOccupanciesChanged
        RaiseEvent OnZoneOccupanciesChanged()
    End Sub

    Public Sub UserZoneChanged(lst As List(Of UserLastZoneData)) Implements IXPressEntryAPICallbacks.UserZoneChanged
        RaiseEvent OnUserZoneChanged(lst)
    End Sub

    Public Sub ServerLogActivity(lstLM As List(Of Logging.LogEntry)) Implements IXPressEntryAPICallbacks.ServerLogActivity
        RaiseEvent OnServerLogActivity(lstLM)
    End Sub

    ''' <summary>
    ''' Passes the sync type along with the running and update-done flags, so listeners can tell
    ''' whether a sync is in progress or has finished.
    ''' </summary>
    Public Sub SyncStatusChange(DMGuid As Guid, st As modXPEModelDataTypes.SyncType, bRunning As Boolean, bupdatedone As Boolean) Implements IXPressEntryAPICallbacks.SyncStatusChange
        RaiseEvent OnSyncStatusChange(DMGuid, st, bRunning, bupdatedone)
    End Sub

    ''' <summary>
    ''' Reader stream connect and disconnect callbacks each carry the affected ReaderData.
    ''' </summary>
    Public Sub ReaderStreamConnected(rData As ReaderData) Implements IXPressEntryEventsCallbacks.ReaderStreamConnected
        RaiseEvent OnReaderStreamConnected(rData)
    End Sub
    Public Sub ReaderStreamDisconnected(rData As ReaderData) Implements IXPressEntryEventsCallbacks.ReaderStreamDisconnected
        RaiseEvent OnReaderStreamDisconnected(rData)
    End Sub
    ''' <summary>
    ''' One callback can report status for several readers at once, as a list.
    ''' </summary>
    Public Sub ReaderStatusChanged(lst As List(Of ReaderStatusData)) Implements IXPressEntryEventsCallbacks.ReaderStatusChanged
        RaiseEvent OnReaderStatusChanged(lst)
    End Sub

    Public Sub ReaderSetupOccurred(rdr As ReaderData) Implements IXPressEntryEventsCallbacks.ReaderSetupOccurred
        RaiseEvent OnReaderSetupOccurred(rdr)
    End Sub
    ''' <summary>
    ''' Only the new device count is sent; listeners keep any earlier value themselves if they need
    ''' to compare.
    ''' </summary>
    Public Sub HandheldSetupNumberDevicesChanged(iCount As Integer) Implements IXPressEntryEventsCallbacks.HandheldSetupNumberDevicesChanged
        RaiseEvent OnHandheldSetupNumberDevicesChanged(iCount)
    End Sub
    Public Sub ReaderDoorChanged(rdr As ReaderData) Implements IXPressEntryEventsCallbacks.ReaderDoorChanged
        RaiseEvent OnReaderDoorChanged(rdr)
    End Sub

    ''' <summary>
    ''' The Hashtable is forwarded untyped; its keys and values are defined by the service and read
    ''' by the handlers.
    ''' </summary>
    Public Sub DataUpdatedFromDataManagerOrImport(ht As Hashtable) Implements IXPressEntryEventsCallbacks.DataUpdatedFromDataManagerOrImport
        RaiseEvent OnDataUpdatedFromDataManagerOrImport(ht)
    End Sub

#End Region

End Class
