' Turns messages from the presentation layer into WPF window actions: moving the main window,
' closing, hiding or showing it, opening dialogs, changing its cursor and switching the UI
' culture. The constructor registers one handler per message type on the messenger inherited from
' ObservableRecipient. Each handler finds its target window through Application.Current, either
' the main window or a dialog looked up by type in Application.Current.Windows, and then acts on
' it. Several handlers write DialogResult back into the message, and the sender reads it after
' sending. Because every handler touches WPF windows, messages must be sent on the UI thread.
Imports CommunityToolkit.Mvvm.ComponentModel
Imports CommunityToolkit.Mvvm.Messaging
Imports Starter.Presentation.Messages.StarterWindow
Imports Starter.Presentation.Messages
Imports Starter.Presentation
Imports Starter.DataAccessXMLFile
Imports Starter.Common
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading

''' <summary>
''' Has no public methods besides DoEvents, so its work starts as soon as an instance is constructed
''' and its handlers are registered.
''' </summary>
Public Class MessageListener
    Inherits ObservableRecipient


    '*****************************************************************************
#Region "Attribute"
    ''' <summary>
    ''' Read once when the instance is created, so later work-area changes (taskbar moved,
    ''' resolution changed) are not seen by the positioning handlers below.
    ''' </summary>
    Private ArbeitsBereich As Rect = SystemParameters.WorkArea
    ''' <summary>
    ''' Prefix for the message-box captions built in each handler, e.g. "MessageListener -
    ''' SwitchLanguageMessage".
    ''' </summary>
    Private Const ConstClassName As String = "MessageListener"

#End Region ' Attribute
    '*****************************************************************************

    '*****************************************************************************
#Region "Constructors"

    Public Sub New()
        ' Registration runs only here, once per instance. The toolkit throws if the same message
        ' type is registered twice for the same recipient, so InitMessenger must not be called
        ' again on an existing instance.
        InitMessenger()
    End Sub ' New

#End Region ' Constructors
    '*****************************************************************************

    '*****************************************************************************
#Region "Private Methods"

    '-------------------------------- -------------------------------------------
    Private Sub InitMessenger()

        'Nachrichtenempfang/Verarbeitung für Messages aus der ProjektdatenVerwaltung aktivieren
        '_________________________________________________________________________
        Messenger.Register(Of SwitchCursorMessage)(Me, Sub(r, msg)
                                                           ' MainWindow can be Nothing during startup or after
                                                           ' shutdown has begun, so the cursor is only set when
                                                           ' a window exists.
                                                           Dim mainWin = Application.Current.MainWindow
                                                           If mainWin IsNot Nothing Then
                                                               mainWin.Cursor = msg.Cursor
                                                           End If
                                                       End Sub)

        Messenger.Register(Of CloseDialogMessage)(Me, Sub(r, msg)
                                                          ' SingleOrDefault returns Nothing when no setup
                                                          ' dialog is open, but throws if two are open. This
                                                          ' handler has no Try, so that exception reaches the
                                                          ' code that sent the message.
                                                          Dim setupVersionsDialog = Application.Current.Windows.OfType(Of SetupVersionsWindow).SingleOrDefault
                                                          setupVersionsDialog?.Close()
                                                          ' The setup dialog is closed before the main window
                                                          ' it is positioned beside, so the main window is the
                                                          ' last of the two to close.
                                                          Dim starterDialog = Application.Current.MainWindow
                                                          starterDialog?.Close()
                                                      End Sub)

        Messenger.Register(Of HideDialogMessage)(Me, Sub(r, msg)
                                                         Dim starterDialog = Application.Current.MainWindow
                                                         ' Hide keeps the window object and its DataContext
                                                         ' alive, so ShowDialogMessage can bring back the
                                                         ' same instance with its state intact.
                                                         starterDialog?.Hide()

                                                     End Sub)
        Messenger.Register(Of ShowDialogMessage)(Me, Sub(r, msg)
                                                         Dim starterDialog = Application.Current.MainWindow
                                                         ' Show, not ShowDialog, so the sender is not blocked
                                                         ' while the window is visible again.
                                                         starterDialog?.Show()
                                                     End Sub)
        Messenger.Register(Of Starter.Presentation.Messages.WaitForLaunchWindow.CreateWindowInstance)(Me, Sub(r, msg)
                                                                                                            ' Caption for the warning box, e.g. "MessageListener
                                                                                                            ' - CreateWindowInstance".
                                                                                                            Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(Starter.Presentation.Messages.WaitForLaunchWindow.CreateWindowInstance))
                                                                                                            Try

                                                                                                                'Nur einmal erlauben
                                                                                                                Dim window = Application.Current.Windows.OfType(Of WaitForLaunchOfPCDWindow)().SingleOrDefault
                                                                                                                ' A second CreateWindowInstance message while one
                                                                                                                ' wait window exists does nothing. If two already
                                                                                                                ' exist, SingleOrDefault throws and the Catch shows
                                                                                                                ' the error.
                                                                                                                If window Is Nothing Then
                                                                                                                    ' Constructing a WPF window on the UI thread adds it
                                                                                                                    ' to Application.Current.Windows, which the count
                                                                                                                    ' below depends on. The handler only constructs the
                                                                                                                    ' window and does not call Show on it.
                                                                                                                    Dim win As New WaitForLaunchOfPCDWindow(msg.StarterViewModel)

                                                                                                                    ' Right after a single construction the count is
                                                                                                                    ' expected to be exactly 1. Any other value means
                                                                                                                    ' another wait window appeared between the lookup
                                                                                                                    ' and the construction.
                                                                                                                    Dim count_Win = Application.Current.Windows.OfType(Of WaitForLaunchOfPCDWindow)().Count
                                                                                                                    'Sicherheitscheck: mehr geht nicht !
                                                                                                                    If count_Win <> 1 Then
                                                                                                                        Throw New Exception(String.Format("{0} - more than one window instance present", NameOf(Starter.Presentation.Messages.WaitForLaunchWindow.CreateWindowInstance)))
                                                                                                                    End If

                                                                                                                End If

                                                                                                            Catch ex As Exception
                                                                                                                ' Errors are shown as warnings and not rethrown, so
                                                                                                                ' the sender's Send call returns normally even when
                                                                                                                ' the window could not be created.
                                                                                                                MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                                                            End Try

                                                                                                        End Sub)

        Messenger.Register(Of Starter.Presentation.Messages.WartenAufPCDFenster.CreateWindowInstance)(Me, Sub(r, msg)
                                                                                                            Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(Starter.Presentation.Messages.WartenAufPCDFenster.CreateWindowInstance))
                                                                                                            Try

                                                                                                                ' Same guard as for WaitForLaunchOfPCDWindow:
                                                                                                                ' nothing happens if one instance exists, and the
                                                                                                                ' Catch reports it if several exist.
                                                                                                                Dim window = Application.Current.Windows.OfType(Of WartenAufPCDFenster)().SingleOrDefault
                                                                                                                If window Is Nothing Then
                                                                                                                    Dim win As New WartenAufPCDFenster
                                                                                                                    ' Unlike the other wait window, this one gets its
                                                                                                                    ' presenter through DataContext and not through its
                                                                                                                    ' constructor. A Nothing StarterViewModel in the
                                                                                                                    ' message throws here and ends in the warning box.
                                                                                                                    win.DataContext = msg.StarterViewModel.WartenAufPCDFensterPresenter

                                                                                                                    'Kontrollcheck
                                                                                                                    Dim count_Win = Application.Current.Windows.OfType(Of WartenAufPCDFenster)().Count
                                                                                                                    'Sicherheitscheck: mehr geht nicht !
                                                                                                                    If count_Win <> 1 Then
                                                                                                                        ' Only reached when the window count after
                                                                                                                        ' construction is not 1.
                                                                                                                        Throw New Exception(String.Format("{0} - more than one window instance present", NameOf(Starter.Presentation.Messages.WartenAufPCDFenster.CreateWindowInstance)))
                                                                                                                    End If

                                                                                                                End If


                                                                                                            Catch ex As Exception
                                                                                                                MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                                                            End Try


                                                                                                        End Sub)

        Messenger.Register(Of SwitchLanguageMessage)(Me, Sub(r, msg)
                                                             Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(SwitchLanguageMessage))
                                                             ' Declared outside the Try so that Finally can
                                                             ' restore the cursor on the same window, even when
                                                             ' the view-model rebuild below fails.
                                                             Dim _window As Window = Nothing
                                                             Try

                                                                 _window = Application.Current.MainWindow
                                                                 If _window IsNot Nothing Then
                                                                     ' The wait cursor is set before the slow rebuild.
                                                                     ' DoEvents lets the dispatcher render it first,
                                                                     ' otherwise the change would only appear after the
                                                                     ' handler returns.
                                                                     _window.Cursor = Cursors.Wait
                                                                     DoEvents()
                                                                 End If

                                                                 Dim cultureInfo As Globalization.CultureInfo = msg.CultureInfo

                                                                 ' Affects only the UI thread running this handler.
                                                                 ' Formatting uses CurrentCulture and resource lookup
                                                                 ' uses CurrentUICulture.
                                                                 Thread.CurrentThread.CurrentCulture = cultureInfo
                                                                 Thread.CurrentThread.CurrentUICulture = cultureInfo

                                                                 ' Threads created later start with these cultures,
                                                                 ' so background work formats and localises the same
                                                                 ' way as the UI thread.
                                                                 Globalization.CultureInfo.DefaultThreadCurrentCulture = cultureInfo
                                                                 Globalization.CultureInfo.DefaultThreadCurrentUICulture = cultureInfo

                                                                 ' TryCast yields Nothing when the main window is not
                                                                 ' a StarterWindow. In that case the culture still
                                                                 ' changes, but no view model is rebuilt.
                                                                 Dim win = TryCast(Application.Current.MainWindow, StarterWindow)
                                                                 If win IsNot Nothing Then

                                                                     ' A new reader chain and view model are built
                                                                     ' instead of reusing the old ones, so every text the
                                                                     ' view model produces is created again under the new
                                                                     ' culture.
                                                                     Dim xmlSettingsReader As New XMLSettingsReader
                                                                     Dim xmlVersionReader As New XMLVersionReader(xmlSettingsReader)

                                                                     Dim vm = New StarterViewModel(xmlVersionReader)
                                                                     ' Replacing DataContext makes every binding in the
                                                                     ' window read from the new view model. The old view
                                                                     ' model is no longer referenced by the window.
                                                                     win.DataContext = vm
                                                                 End If

                                                             Catch ex As Exception
                                                                 MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                             Finally
                                                                 If _window IsNot Nothing Then
                                                                     ' Always resets to Arrow rather than to the cursor
                                                                     ' the window had before, then pumps the dispatcher
                                                                     ' so the change shows at once.
                                                                     _window.Cursor = Cursors.Arrow
                                                                     DoEvents()
                                                                 End If
                                                             End Try
                                                         End Sub)
        'wird mehr als einmal aufgerufen
        Messenger.Register(Of WindowSizeChangeMessage)(Me, Sub(r, msg)

                                                               Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(WindowSizeChangeMessage))
                                                               Try
                                                                   ' The SizeChangedEventArgs from the window's
                                                                   ' SizeChanged event are carried inside the message.
                                                                   ' This handler can run many times while a resize is
                                                                   ' in progress.
                                                                   Dim e = msg.e
                                                                   Trace.WriteLine($"{proc} {NameOf(SizeChangedEventArgs)}: e.NewSize.Width={e.NewSize.Width}, e.NewSize.Height={e.NewSize.Height}")
                                                                   Dim win = Application.Current.MainWindow

                                                                   If win IsNot Nothing Then
                                                                       win.Left = ArbeitsBereich.Left
                                                                       ' Keeps the window's bottom edge at the work-area
                                                                       ' height. For example, with a work-area height of
                                                                       ' 1040 and a new height of 300, Top becomes 740.
                                                                       win.Top = ArbeitsBereich.Height - e.NewSize.Height
                                                                       Trace.WriteLine($"{proc} MainWindow.Top= ArbeitsBereich.Height({ArbeitsBereich.Height}) - e.NewSize.Height({e.NewSize.Height})")

                                                                       ' A maximized window is placed over the full work
                                                                       ' area and then switched back to Normal, so the next
                                                                       ' resize again follows the bottom-anchoring rule
                                                                       ' above.
                                                                       If win.WindowState = WindowState.Maximized Then
                                                                           win.Left = ArbeitsBereich.Left
                                                                           win.Top = ArbeitsBereich.Top
                                                                           win.Width = ArbeitsBereich.Width
                                                                           win.Height = ArbeitsBereich.Height
                                                                           win.WindowState = WindowState.Normal
                                                                       End If

                                                                   End If
                                                                   ' Screen.PrimaryScreen gives the work area of the
                                                                   ' primary monitor in device pixels, while
                                                                   ' ArbeitsBereich is in WPF device-independent units.
                                                                   ' Both are traced so the two can be compared.
                                                                   Dim StarterWin_WorkArea = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
                                                                   Trace.WriteLine($"{proc} {NameOf(ArbeitsBereich)}: Left={ArbeitsBereich.Left}, Top={ArbeitsBereich.Top}, Width={ArbeitsBereich.Width}, Height={ArbeitsBereich.Height}")
                                                                   Trace.WriteLine($"{proc} {NameOf(System.Windows.Forms.Screen.PrimaryScreen)}: Left={StarterWin_WorkArea.Left}, Top={StarterWin_WorkArea.Top}, Width={StarterWin_WorkArea.Width}, Height={StarterWin_WorkArea.Height}")
                                                                   Trace.WriteLine($"{proc} {NameOf(Application.Current.MainWindow)}: Left={win.Left}, Top={win.Top}, Width={win.Width}, Height={win.Height}")
                                                               Catch ex As Exception
                                                                   ' A failure, including one from the trace lines,
                                                                   ' only shows a warning. The window keeps whatever
                                                                   ' position was already applied.
                                                                   MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                               End Try

                                                           End Sub)

        Messenger.Register(Of SizeToContentMessage)(Me, Sub(r, msg)
                                                            Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(SizeToContentMessage))
                                                            Try

                                                                ' SizeToContent decides which dimensions WPF
                                                                ' computes from the content: Manual, Width, Height
                                                                ' or WidthAndHeight.
                                                                Dim sizeToContent = msg.SizeToContent
                                                                Dim vm = msg.StarterPresenter
                                                                Dim win = Application.Current.MainWindow

                                                                If win IsNot Nothing Then
                                                                    win.SizeToContent = sizeToContent
                                                                    ' These minimum sizes apply whatever SizeToContent
                                                                    ' mode arrives, so content-driven sizing cannot
                                                                    ' shrink the window below 220 by 140.
                                                                    win.MinWidth = 220
                                                                    win.MinHeight = 140
                                                                    Trace.WriteLine($"{proc} {NameOf(win.SizeToContent)}:{sizeToContent}")
                                                                    Trace.WriteLine($"{proc} {NameOf(win.Left)}:{win.Left}")
                                                                    Trace.WriteLine($"{proc} {NameOf(win.Width)}:{win.Width}")
                                                                    Trace.WriteLine($"{proc} {NameOf(win.Top)}:{win.Top}")
                                                                    Trace.WriteLine($"{proc} {NameOf(win.Height)}:{win.Height}")
                                                                    ' Reads Top from the presenter carried in the
                                                                    ' message. A Nothing presenter throws here and ends
                                                                    ' in the warning box.
                                                                    Trace.WriteLine($"{proc} StarterPresenter.Top:{vm.Top}")


                                                                End If


                                                            Catch ex As Exception
                                                                MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                            End Try
                                                        End Sub)

        Messenger.Register(Of SelectColorMessage)(Me, Sub(r, msg)
                                                          Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(SelectColorMessage))

                                                          Try

                                                              Dim vm = msg.StarterViewModel
                                                              Dim starterWindow = Application.Current.MainWindow
                                                              ' Without a main window the picker cannot be given
                                                              ' an Owner, so the handler leaves without opening it
                                                              ' and leaves DialogResult unchanged.
                                                              If starterWindow Is Nothing Then Exit Sub
                                                              ' The picker shares the starter view model, so a
                                                              ' colour chosen in it goes directly into the same
                                                              ' view model the main window is bound to.
                                                              Dim win As New ColorPickerWindow With {.DataContext = vm}
                                                              win.Owner = starterWindow
                                                              ' ShowDialog blocks until the picker closes. The OK
                                                              ' and Cancel handlers below are what end it, and the
                                                              ' result is stored in the message for the sender to
                                                              ' read once Send returns.
                                                              msg.DialogResult = win.ShowDialog()

                                                              If msg.DialogResult Then
                                                                  ' When the picker returns True and a debugger is
                                                                  ' attached, execution stops here.
                                                                  If Debugger.IsAttached Then Debugger.Break()
                                                              End If

                                                          Catch ex As Exception
                                                              MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                          End Try

                                                      End Sub)


        Messenger.Register(Of OkInSelectColorWindowMessage)(Me, Sub(r, msg)
                                                                    Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(OkInSelectColorWindowMessage))
                                                                    Try
                                                                        ' With no picker open, nothing is closed but
                                                                        ' DialogResult is still set. Setting the picker's
                                                                        ' DialogResult closes it, and its ShowDialog returns True.
                                                                        Dim colorPicker = Application.Current.Windows.OfType(Of ColorPickerWindow).SingleOrDefault
                                                                        If colorPicker IsNot Nothing Then colorPicker.DialogResult = True
                                                                        ' This result reaches the sender of the OK message,
                                                                        ' not the sender of SelectColorMessage, which gets
                                                                        ' its result from ShowDialog.
                                                                        msg.DialogResult = True
                                                                    Catch ex As Exception
                                                                        MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                    End Try
                                                                End Sub)
        Messenger.Register(Of CancelInSelectColorWindowMessage)(Me, Sub(r, msg)
                                                                        Dim proc As String = String.Format("{0} - {1}", ConstClassName, NameOf(CancelInSelectColorWindowMessage))
                                                                        Try
                                                                            Dim colorPicker = Application.Current.Windows.OfType(Of ColorPickerWindow).SingleOrDefault
                                                                            ' Close without setting DialogResult ends the modal
                                                                            ' loop, so ShowDialog in the SelectColorMessage
                                                                            ' handler does not return True. If no picker is
                                                                            ' open, nothing is closed.
                                                                            colorPicker?.Close()
                                                                            ' False is reported even when no picker was open.
                                                                            msg.DialogResult = False
                                                                        Catch ex As Exception
                                                                            MessageBox.Show(ex.Message, proc, MessageBoxButton.OK, MessageBoxImage.Warning)
                                                                        End Try
                                                                    End Sub)

        'Ereignisbehandlung auf Maintenance-Request des Presenters der SelectVersionsTable Ansicht
        Messenger.Register(Of ShowInstanceOfSetupVersionsWindow)(Me, Sub(r, msg)

                                                                         ' Placed to the right of the main window, on the
                                                                         ' assumption that the main window starts at the
                                                                         ' work-area left, which the resize handler enforces.
                                                                         ' MainWindow must exist, or a NullReferenceException
                                                                         ' reaches the sender because this handler has no
                                                                         ' Try.
                                                                         Dim setupVersionWin As New SetupVersionsWindow With
                                                                {.DataContext = msg.StarterViewModel,
                                                                .Left = ArbeitsBereich.Left + Application.Current.MainWindow.Width,
                                                                .Top = ArbeitsBereich.Height,
                                                                .ShowActivated = True
                                                                }
                                                                         ' Bottom-anchors the dialog in the same way as the
                                                                         ' main window. For example, with a work-area height
                                                                         ' of 1040 and a dialog Height of 400, Top becomes
                                                                         ' 640.
                                                                         setupVersionWin.Top = ArbeitsBereich.Height - setupVersionWin.Height

                                                                         ' With no version selected, the add-version command
                                                                         ' runs first, so the dialog opens with a version to
                                                                         ' edit.
                                                                         If (msg.StarterViewModel.SelectedPCDVersionView Is Nothing) Then
                                                                             msg.StarterViewModel.CommandNeueVersionHinzufügen.Execute("")
                                                                         End If

                                                                         ' Modal: the sender of this message stays blocked
                                                                         ' until the setup dialog closes, for example through
                                                                         ' CloseDialogMessage.
                                                                         setupVersionWin.ShowDialog()

                                                                     End Sub)

    End Sub


#End Region ' Private Methods
    '*****************************************************************************

#Region "Public Properties"

    ''' <summary>
    ''' Always True in this class because nothing here writes the backing field.
    ''' </summary>
    Public ReadOnly Property BindableProperty As Boolean
        Get
            Return _BindableProperty
        End Get
    End Property
    Private _BindableProperty As Boolean = True

#End Region ' Public Properties
    '*****************************************************************************

    Public Shared Sub DoEvents()
        ' DoEvents processes all pending dispatcher work on the calling thread before returning.
        Dim dispatFrame As New DispatcherFrame()
        ' The callback is queued at Background priority, which is below input and rendering. It
        ' therefore runs only after all queued higher-priority work, such as the cursor redraw,
        ' has been done.
        Dispatcher.CurrentDispatcher.BeginInvoke(
        DispatcherPriority.Background,
        New DispatcherOperationCallback(
            Function(f As Object) As Object
                ' Setting Continue to False ends the nested frame that PushFrame started below, so
                ' DoEvents returns.
                CType(f, DispatcherFrame).Continue = False

                Return Nothing
            End Function), dispatFrame)

        ' PushFrame runs a nested message loop on the current dispatcher and returns when the
        ' frame's Continue becomes False. Other handlers and input can run re-entrantly during
        ' this call.
        Dispatcher.PushFrame(dispatFrame)
    End Sub ' DoEvents

End Class
