' Runs a tray-anchored alert window. It waits until the alert server accepts a TCP connection,
' builds the window, wires the tray icon and the shared network events, and logs in through the
' remote services singleton. After login, InvalidateData leads to LoadData, which shows either a
' one-time welcome page or the latest alert, fetched asynchronously and marshalled back to the GUI
' thread. Alert-change and alert-test notifications write HTML into the hosted WebBrowser and, for
' most kinds, show and pin the window. Network availability changes detach or reattach the
' handlers and retry the login.
Imports Ixretix.OnlineServices.OSCommon
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports Ixretix.OnlineServices.MinoLia.WBOverlay
Imports Ixretix.OnlineServices.MinoLia.ExtendedWindowsControls
Imports System.Net.Sockets
Imports System.IO
Imports Ixretix.OnlineServices.OSCommon.DataTransferObjects
Imports Ixretix.OnlineServices.OSCommon.Entities

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public Class MainWindow
    ''' <summary>
    ''' Tray icon whose MouseClick shows the window and whose MouseLeave hides it; both handlers are
    ''' detached while the client is configured as disconnected.
    ''' </summary>
    Private m_ExtendedNotifyIcon As ExtendedNotifyIcon
    Private m_GridFadeInStoryBoard As Storyboard
    Private m_GridFadeOutStoryBoard As Storyboard
    ''' <summary>
    ''' Set just before ExtendedNotifyIcon_OnHideWindow to make it hide even a pinned window; both
    ''' branches of that method reset it to False.
    ''' </summary>
    Private m_CloseButtonClicked As Boolean
    Private m_PinImageButtonSet As Boolean
    ''' <summary>
    ''' Hosts a WinForms WebBrowser over the XAML placement target; m_AlertWebBrowser is that
    ''' browser and receives every alert and welcome page as DocumentText.
    ''' </summary>
    Private m_WebBrowserOverlay As WebBrowserOverlayWF
    Private m_AlertWebBrowser As System.Windows.Forms.WebBrowser
    ''' <summary>
    ''' Path of a file beside the executing assembly; when the file exists, EstablishConnection asks
    ''' for credentials through the Login dialog instead of using the fixed anonymous member.
    ''' </summary>
    Private m_ReceiveAlertTests As String = String.Format("{0}\Admin.txt", Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location))
    ''' <summary>
    ''' Cached adapter availability; EstablishConnection picks its login path from it, and a pinned
    ''' window may still hide on mouse leave when it is False.
    ''' </summary>
    Private m_IsNetworkAvailable As Boolean
    Public Sub New()
        ' Construction does not continue until ServerIsAvailble returns True, probing once every
        ' 30 seconds.
        While (MainWindow.ServerIsAvailble() = False)
            System.Threading.Thread.Sleep(30000)
        End While

        ' This call is required by the designer.
        InitializeComponent()

        ' Created after InitializeComponent, because webBrowserPlacementTarget is a XAML element
        ' that only exists once the markup has loaded.
        m_WebBrowserOverlay = New WebBrowserOverlayWF(webBrowserPlacementTarget)
        m_AlertWebBrowser = m_WebBrowserOverlay.WebBrowser

        ' These two tray subscriptions are the same pair that ConfigureDisconnectedClient removes
        ' and ConfigureReconnectedClient adds again.
        m_ExtendedNotifyIcon = New ExtendedNotifyIcon
        AddHandler m_ExtendedNotifyIcon.MouseLeave, New ExtendedNotifyIcon.MouseLeaveHandler(AddressOf ExtendedNotifyIcon_OnHideWindow)
        AddHandler m_ExtendedNotifyIcon.MouseClick, New ExtendedNotifyIcon.MouseClickHandler(AddressOf ExtendedNotifyIcon_OnShowWindow)
        SetNotifyIcon()
        m_ExtendedNotifyIcon.targetNotifyIcon.Text = "MinoLia"

        ' Uses the Width and Height set by the XAML, so it must follow InitializeComponent.
        SetWindowToBottomRightOfScreen()

        ' Both storyboards come from resources; their Completed handlers store the end opacity as
        ' a local value.
        m_GridFadeOutStoryBoard = CType(TryFindResource("gridFadeOutStoryBoard"), Storyboard)
        AddHandler m_GridFadeOutStoryBoard.Completed, New EventHandler(AddressOf GridFadeOutStoryBoard_Completed)

        m_GridFadeInStoryBoard = TryFindResource("gridFadeInStoryBoard")
        AddHandler m_GridFadeInStoryBoard.Completed, New EventHandler(AddressOf GridFadeInStoryBoard_Completed)

        ' Start fully transparent so the window only appears once the tray icon or an alert shows
        ' it.
        Me.Opacity = 0
        uiGridMain.Opacity = 0

        ' These five network subscriptions stay attached until ConfigureDisconnectedClient removes
        ' them.
        AddHandler Network.NetworkEvents.InvalidateData, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_InvalidateData)
        AddHandler Network.NetworkEvents.NetworkStatusChanged, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_NetworkStatusChanged)
        AddHandler Network.NetworkEvents.PermissionChanged, New Network.NetworkEvents.PermissionChangedEventHandler(AddressOf NetworkEvents_PermissionChanged)
        AddHandler Network.NetworkEvents.NotificationOfAlertChange, New Network.NetworkEvents.NotificationOfAlertChangeEventHandler(AddressOf NetworkEvents_NotificationOfAlertChange)
        AddHandler Network.NetworkEvents.NotificationOfAlertTest, New Network.NetworkEvents.NotificationOfAlertTestFiredEventHandler(AddressOf NetworkEvents_NotificationOfAlertTest)
        AddHandler NetworkChange.NetworkAvailabilityChanged, New NetworkAvailabilityChangedEventHandler(AddressOf NetworkChange_NetworkAvailabilityChanged)
    End Sub

    ''' <summary>
    ''' NetworkChange raises this event off the UI thread, so the handler first moves itself
    ''' there, where the login dialog and Close may run.
    ''' </summary>
    Private Sub NetworkChange_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As System.Net.NetworkInformation.NetworkAvailabilityEventArgs)
        If Not Dispatcher.CheckAccess() Then
            Dispatcher.Invoke(New NetworkAvailabilityChangedEventHandler(AddressOf NetworkChange_NetworkAvailabilityChanged), sender, e)
            Return
        End If

        m_IsNetworkAvailable = NetworkInterface.GetIsNetworkAvailable()

        If GeneralNetworkIsAvailable() Then
            Try
                ' The singleton is created only once; if construction throws, the window closes.
                If Network.RemoteServices.Instance Is Nothing Then Network.RemoteServices.Instance = New Network.RemoteServices
            Catch ex As Exception
                Me.Close()
                Return
            End Try

            ' Attached before the login, which raises InvalidateData for the first load.
            ConfigureReconnectedClient()

            ' A failed login closes the window.
            If Not EstablishConnection() Then
                Me.Close()
                Return
            End If

        Else
            Try
                ' Going offline: credentials are cleared, and EstablishConnection, seeing
                ' m_IsNetworkAvailable False, passes no member to SetupNetworkEnvironment. If that
                ' setup fails, the detach is queued through DispatchInvocationToGuiThread. Any
                ' exception from this branch is caught and ignored.
                Network.RemoteServices.Instance.MemberCredentials = Nothing

                If Not EstablishConnection() Then
                    Dim methodInvocation As New Network.MethodInvocation(New ConfigureDisconnectedClientDelegate(AddressOf ConfigureDisconnectedClient))
                    Network.NetworkEvents.DispatchInvocationToGuiThread(methodInvocation)
                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of ConfigureDisconnectedClient: adds the same seven handlers, two tray and five
    ''' network, that it removes.
    ''' </summary>
    Private Sub ConfigureReconnectedClient()
        AddHandler m_ExtendedNotifyIcon.MouseLeave, New ExtendedNotifyIcon.MouseLeaveHandler(AddressOf ExtendedNotifyIcon_OnHideWindow)
        AddHandler m_ExtendedNotifyIcon.MouseClick, New ExtendedNotifyIcon.MouseClickHandler(AddressOf ExtendedNotifyIcon_OnShowWindow)
        AddHandler Network.NetworkEvents.InvalidateData, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_InvalidateData)
        AddHandler Network.NetworkEvents.NetworkStatusChanged, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_NetworkStatusChanged)
        AddHandler Network.NetworkEvents.PermissionChanged, New Network.NetworkEvents.PermissionChangedEventHandler(AddressOf NetworkEvents_PermissionChanged)
        AddHandler Network.NetworkEvents.NotificationOfAlertChange, New Network.NetworkEvents.NotificationOfAlertChangeEventHandler(AddressOf NetworkEvents_NotificationOfAlertChange)
        AddHandler Network.NetworkEvents.NotificationOfAlertTest, New Network.NetworkEvents.NotificationOfAlertTestFiredEventHandler(AddressOf NetworkEvents_NotificationOfAlertTest)

    End Sub

    ''' <summary>
    ''' Delegate type that lets ConfigureDisconnectedClient be wrapped in a MethodInvocation for the
    ''' GUI thread.
    ''' </summary>
    Private Delegate Sub ConfigureDisconnectedClientDelegate()
    ''' <summary>
    ''' Hides the window first, then detaches the five network handlers and the two tray handlers.
    ''' RemoveHandler with a new delegate over the same method and instance still removes the
    ''' matching subscription, because delegates compare by target and method.
    ''' </summary>
    Private Sub ConfigureDisconnectedClient()
        Me.ExtendedNotifyIcon_OnHideWindow()
        RemoveHandler Network.NetworkEvents.InvalidateData, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_InvalidateData)
        RemoveHandler Network.NetworkEvents.NetworkStatusChanged, New Network.NetworkEvents.MethodInvokerEventHandler(AddressOf NetworkEvents_NetworkStatusChanged)
        RemoveHandler Network.NetworkEvents.PermissionChanged, New Network.NetworkEvents.PermissionChangedEventHandler(AddressOf NetworkEvents_PermissionChanged)
        RemoveHandler Network.NetworkEvents.NotificationOfAlertChange, New Network.NetworkEvents.NotificationOfAlertChangeEventHandler(AddressOf NetworkEvents_NotificationOfAlertChange)
        RemoveHandler Network.NetworkEvents.NotificationOfAlertTest, New Network.NetworkEvents.NotificationOfAlertTestFiredEventHandler(AddressOf NetworkEvents_NotificationOfAlertTest)
        RemoveHandler m_ExtendedNotifyIcon.MouseLeave, New ExtendedNotifyIcon.MouseLeaveHandler(AddressOf ExtendedNotifyIcon_OnHideWindow)
        RemoveHandler m_ExtendedNotifyIcon.MouseClick, New ExtendedNotifyIcon.MouseClickHandler(AddressOf ExtendedNotifyIcon_OnShowWindow)
    End Sub

    ''' <summary>
    ''' Reads adapter availability and caches it, so later EstablishConnection and OnHideWindow
    ''' calls see the same value.
    ''' </summary>
    Private Function GeneralNetworkIsAvailable() As Boolean
        If NetworkInterface.GetIsNetworkAvailable() Then
            m_IsNetworkAvailable = True
            Return True
        Else
            m_IsNetworkAvailable = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Opens a TCP connection to the alert server and closes it at once. Connect either succeeds or
    ''' throws, so every failure, socket or otherwise, comes out as False, and the Using block
    ''' disposes the client on each path.
    ''' </summary>
    Public Shared Function ServerIsAvailble() As Boolean
        Try
            Using tcpClient As New TcpClient
                tcpClient.Connect("alertserver.example", 8738)
                If tcpClient.Connected Then
                    tcpClient.Close()
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch ex As SocketException
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' At load with a network, create the remote services singleton and log in; either failure
    ''' closes the window.
    ''' </summary>
    Private Sub MainWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If GeneralNetworkIsAvailable() Then
            Try
                If Network.RemoteServices.Instance Is Nothing Then Network.RemoteServices.Instance = New Network.RemoteServices
            Catch ex As Exception
                Me.Close()
                Return
            End Try

            If Not EstablishConnection() Then
                Me.Close()
                Return
            End If

        Else
            ' With no network at startup, the window is forced hidden and the tray and network
            ' handlers are detached, so tray clicks do nothing until ConfigureReconnectedClient runs.
            m_CloseButtonClicked = True
            ConfigureDisconnectedClient()

        End If
    End Sub

    ''' <summary>
    ''' Reached through InvalidateData; the FirstRun user setting chooses between the welcome page
    ''' and the latest alert.
    ''' </summary>
    Private Sub LoadData()
        If My.Settings.FirstRun Then
            LoadWelcomeMessage()
        Else
            LoadLatestAlert()
        End If
    End Sub

    ''' <summary>
    ''' Starts GetAlert on a pool thread. LoadAlertCompleted ends it through the delegate passed
    ''' as AsyncState.
    ''' </summary>
    Private Sub LoadLatestAlert()
        ' EndInvoke must be called on the same delegate instance that started the call, which is
        ' why the delegate itself is passed as the state object.
        Dim getAlert As New IAlertCrudServices_GetAlert_AsyncHandler(AddressOf Network.RemoteServices.Instance.IAlertCrudServices.GetAlert)
        getAlert.BeginInvoke(AddressOf LoadAlertCompleted, getAlert)
    End Sub

    ''' <summary>
    ''' Shown once, as a new alert is. Clearing FirstRun makes later loads show the latest alert.
    ''' </summary>
    Private Sub LoadWelcomeMessage()
        m_AlertWebBrowser.DocumentText = "<html><body><h2>Welcome to MinoLia</h2><p>New alerts from Ixretix Online Services will appear here.</p></body></html>"
        Me.ExtendedNotifyIcon_OnShowWindow()
        ' Raising Click by hand after setting IsChecked runs PinButton_Click, which swaps in the
        ' pinned image; setting IsChecked alone raises Checked, not Click.
        Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
        Me.PinButton.IsChecked = True
        PinButton.RaiseEvent(fauxClick)
        ' Saved at once so the welcome page is not shown again on the next start.
        My.Settings.FirstRun = False
        My.Settings.Save()
    End Sub

    Public Sub SetupSecurity(ByVal p_Member As OSCommon.DataTransferObjects.Member)
    End Sub

    ''' <summary>
    ''' Logs in through SetupNetworkEnvironment and returns its result. Online, the member comes
    ''' from the Login dialog when the m_ReceiveAlertTests file exists, otherwise from a fixed
    ''' anonymous member; if the dialog does not end with True, member stays Nothing and is passed
    ''' on as such. Offline, Nothing is passed directly.
    ''' </summary>
    Private Function EstablishConnection() As Boolean
        Dim member As OSCommon.DataTransferObjects.Member
        Dim InitializationSuccess As Boolean
        If m_IsNetworkAvailable Then

            member = Nothing

            If System.IO.File.Exists(m_ReceiveAlertTests) Then
                Dim loginWindow As New Login
                loginWindow.ShowDialog()

                If (loginWindow.DialogResult.HasValue) Then
                    If (loginWindow.DialogResult = True) Then
                        member = New OSCommon.DataTransferObjects.Member
                        member.UserName = loginWindow.txtLogin.Text
                        member.Password = loginWindow.txtPassword.Password
                    End If
                End If

            Else
                member = New OSCommon.DataTransferObjects.Member
                member.UserName = "Anonymous"
                member.Password = "password"
            End If

            InitializationSuccess = Network.RemoteServices.Instance.SetupNetworkEnvironment(Me, member)
        Else
            InitializationSuccess = Network.RemoteServices.Instance.SetupNetworkEnvironment(Me, Nothing)
        End If

        Return InitializationSuccess
    End Function

    Private Sub NetworkEvents_PermissionChanged(ByVal p_Member As OSCommon.DataTransferObjects.Member)
        SetupSecurity(p_Member)
    End Sub

    ''' <summary>
    ''' Places the window in the lower right of the work area, which excludes the taskbar, 30 units
    ''' from the right and 60 from the bottom. Example: work area 1920 by 1040 and window 300 by 200
    ''' give Left 1590 and Top 780.
    ''' </summary>
    Private Sub SetWindowToBottomRightOfScreen()
        Left = SystemParameters.WorkArea.Width - Me.Width - 30
        Top = SystemParameters.WorkArea.Height - Me.Height - 60
    End Sub

    Private Sub SetNotifyIcon()
        ' The tray icon is read from a resource in the application pack.
        Using myStream As Stream = Application.GetResourceStream(New Uri("pack://application:,,/Images/IxretixIon2.ico")).Stream
            m_ExtendedNotifyIcon.targetNotifyIcon.Icon = New System.Drawing.Icon(myStream)
        End Using
    End Sub

    Private Sub GridFadeInStoryBoard_Completed(ByVal sender As Object, ByVal e As EventArgs)
        ' The final opacity is also stored as a local value, so the window and grid keep it
        ' once a storyboard is stopped and its animated value is released.
        Me.Opacity = 1
        uiGridMain.Opacity = 1
    End Sub

    ''' <summary>
    ''' Counterpart of the fade-in handler: window and grid keep 0 as a local value after the
    ''' fade-out.
    ''' </summary>
    Private Sub GridFadeOutStoryBoard_Completed(ByVal sender As Object, ByVal e As EventArgs)
        Me.Opacity = 0
        uiGridMain.Opacity = 0
    End Sub

    ''' <summary>
    ''' Stop first releases the fade-in's animated values, so the opacity test below reads the
    ''' stored local values. A fully shown window fades out; anything partly shown drops to 0 at
    ''' once.
    ''' </summary>
    Private Sub ExtendedNotifyIcon_OnHideWindow()
        If (m_CloseButtonClicked = True) Then
            m_GridFadeInStoryBoard.Stop()

            If (uiGridMain.Opacity = 1 AndAlso Me.Opacity = 1) Then
                m_GridFadeOutStoryBoard.Begin()
            Else
                uiGridMain.Opacity = 0
                Me.Opacity = 0
            End If

            m_CloseButtonClicked = False
        Else
            ' Pinned and online without a forced hide: a mouse leaving the tray icon leaves the
            ' window up.
            If PinButton.IsChecked.GetValueOrDefault() AndAlso m_IsNetworkAvailable Then
                Return
            End If

            m_GridFadeInStoryBoard.Stop()

            If (uiGridMain.Opacity = 1 AndAlso Me.Opacity = 1) Then
                m_GridFadeOutStoryBoard.Begin()
            Else
                uiGridMain.Opacity = 0
                Me.Opacity = 0
            End If

            m_CloseButtonClicked = False
        End If

    End Sub

    ''' <summary>
    ''' Stops any fade-out, sets full window opacity, and toggles Topmost on and off, which brings
    ''' the window to the front without keeping it above others. A partly faded grid snaps to 1, a
    ''' hidden grid fades in, and a fully shown grid is left alone.
    ''' </summary>
    Private Sub ExtendedNotifyIcon_OnShowWindow()
        m_GridFadeOutStoryBoard.Stop()

        Me.Opacity = 1
        Me.Topmost = True
        Me.Topmost = False
        If uiGridMain.Opacity > 0 AndAlso uiGridMain.Opacity < 1 Then
            uiGridMain.Opacity = 1
        ElseIf uiGridMain.Opacity = 0 Then
            m_GridFadeInStoryBoard.Begin()
        End If


    End Sub

    ''' <summary>
    ''' Checked swaps in the pinned image. Unchecking swaps the image back and sets
    ''' m_CloseButtonClicked, so the window hides at once as the close button does.
    ''' </summary>
    Private Sub PinButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles PinButton.Click
        If PinButton.IsChecked.GetValueOrDefault() Then
            PinImage.Source = New Media.Imaging.BitmapImage(New Uri("pack://application:,,/Images/Pinned.png"))
        Else
            PinImage.Source = New Media.Imaging.BitmapImage(New Uri("pack://application:,,/Images/Un-Pinned.png"))
            m_CloseButtonClicked = True
            ExtendedNotifyIcon_OnHideWindow()

        End If
    End Sub

    ''' <summary>
    ''' Forces a hide whatever the pin state and network status.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles CloseButton.Click
        m_CloseButtonClicked = True
        ExtendedNotifyIcon_OnHideWindow()
    End Sub

    Private Sub NetworkEvents_InvalidateData()
        LoadData()
    End Sub

    ''' <summary>
    ''' Acts only when the remote services report no established connection; it then probes the
    ''' server every 10 seconds until the probe succeeds and logs in again, ignoring the login
    ''' result.
    ''' </summary>
    Private Sub NetworkEvents_NetworkStatusChanged()
        If Network.RemoteServices.Instance.ConnectionEstablished Then Return

        Do Until MainWindow.ServerIsAvailble()
            System.Threading.Thread.Sleep(10000)
        Loop

        EstablishConnection()
    End Sub

    ''' <summary>
    ''' Runs when GetAlert finishes. EndInvoke returns the alert or rethrows the service's
    ''' exception, which the Catch rethrows unchanged. The alert is handed to DataContext_LoadAlert
    ''' through DispatchInvocationToGuiThread because the browser is used from the GUI thread.
    ''' </summary>
    Private Sub LoadAlertCompleted(ByVal p_IAsyncResult As System.IAsyncResult)
        Try
            Dim action As IAlertCrudServices_GetAlert_AsyncHandler = CType(p_IAsyncResult.AsyncState, IAlertCrudServices_GetAlert_AsyncHandler)
            Dim alert As Alert = action.EndInvoke(p_IAsyncResult)

            Dim methodInvocation As New Network.MethodInvocation(New DataContext_LoadAlert_EventHandler(AddressOf DataContext_LoadAlert), alert)
            Network.NetworkEvents.DispatchInvocationToGuiThread(methodInvocation)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Delegate Sub DataContext_LoadAlert_EventHandler(ByVal p_Alert As Alert)
    Private Sub DataContext_LoadAlert(ByVal p_Alert As OSCommon.DataTransferObjects.Alert)

        ' The HTML is replaced on every load, but the window is shown and pinned only when the
        ' title differs from LastMessage. Example: LastMessage "Storm" and an alert titled "Storm"
        ' refresh the page silently; a title "Flood" is saved, then shows and pins the window.
        m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent

        If My.Settings.LastMessage <> p_Alert.Title Then
            My.Settings.LastMessage = p_Alert.Title
            My.Settings.Save()
            Me.ExtendedNotifyIcon_OnShowWindow()
            Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
            Me.PinButton.IsChecked = True
            PinButton.RaiseEvent(fauxClick)
        End If

    End Sub

    ''' <summary>
    ''' Matches the service's GetAlert, with no arguments and an Alert result, so BeginInvoke and
    ''' EndInvoke can be used on it.
    ''' </summary>
    Private Delegate Function IAlertCrudServices_GetAlert_AsyncHandler() As Alert

    ''' <summary>
    ''' Add and Replace show the HTML, record the title in LastMessage, and show and pin the window,
    ''' so a later load of the same title stays silent. Update does nothing. CancelOther only swaps
    ''' the HTML. CancelAll swaps the HTML and shows and pins without touching LastMessage. Other
    ''' values match no case and have no effect.
    ''' </summary>
    Private Sub NetworkEvents_NotificationOfAlertChange(ByVal p_TypeOfChange As OSCommon.Entities.TypeOfChange, ByVal p_Alert As Alert)
        Select Case p_TypeOfChange
            Case TypeOfChange.Add
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                My.Settings.LastMessage = p_Alert.Title
                My.Settings.Save()
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

            Case TypeOfChange.Update

            Case TypeOfChange.Replace
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                My.Settings.LastMessage = p_Alert.Title
                My.Settings.Save()
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

            Case TypeOfChange.CancelOther
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent

            Case TypeOfChange.CancelAll
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

        End Select
    End Sub

    ''' <summary>
    ''' Same branches as NetworkEvents_NotificationOfAlertChange, except that no branch writes
    ''' LastMessage, so test alerts never change which title counts as already seen.
    ''' </summary>
    Private Sub NetworkEvents_NotificationOfAlertTest(ByVal p_TypeOfChange As OSCommon.Entities.TypeOfChange, ByVal p_Alert As Alert)
        Select Case p_TypeOfChange
            Case TypeOfChange.Add
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

            Case TypeOfChange.Update

            Case TypeOfChange.Replace
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

            Case TypeOfChange.CancelOther
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent

            Case TypeOfChange.CancelAll
                m_AlertWebBrowser.DocumentText = p_Alert.HTMLContent
                Me.ExtendedNotifyIcon_OnShowWindow()
                Dim fauxClick As New RoutedEventArgs(ButtonBase.ClickEvent)
                Me.PinButton.IsChecked = True
                PinButton.RaiseEvent(fauxClick)

        End Select
    End Sub

End Class
