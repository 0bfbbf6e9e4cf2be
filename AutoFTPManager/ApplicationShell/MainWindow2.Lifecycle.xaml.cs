/*
 * Partial main-window code that covers profile-explorer setup, start-up command handling, closing,
 * shutdown and disposal. On load it syncs Windows-scheduler schedules into the explorer and
 * selects an initial item. It then runs start-up schedules and acts on the parsed command line.
 * Closing goes through CanClose, which decides among four outcomes: let a session-end close pass,
 * hand off to an existing window, hide to the tray, or run ShutdownApplication. The flags
 * isClosing (set on logoff or shutdown) and isExitRequested (set by the Exit menu) steer that
 * decision. Dispose and the finalizer share DisposeResources, which acts once.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Timers;
using System.Windows;
using System.Windows.Threading;
using AfmDatabaseLayer;
using AFMUIControls.ClipboardMonitor;
using AutoFtpManager;
using CommandLineParser;
using Configuration;
using DSUtilities;
using DSUtilities.Localization;
using FtpTransferCore.UiControls;
using Microsoft.Win32;
using Scheduler;
using TransferProfiles;
using TransferProfiles.Schedules;

#endregion

namespace ApplicationShell
{
    #region MainWindow2

    /// <summary>
    ///     Represents main window of the application
    /// </summary>
    internal sealed partial class MainWindow2 : Window, IDisposable
    {
        #region Methods

        #region Private Methods

        #region Normal Methods

        /// <summary>
        /// Called for a newly created profile and may arrive on a non-UI thread. In that case it
        /// re-queues itself on the dispatcher and returns, so the explorer is only touched on the
        /// UI thread. Automated profiles go to the automated list; any other profile goes to the
        /// quick-connect list.
        /// </summary>
        private void OnProfileCreated(object sender, ProfileEventArgs e)
        {
            #region Implementation

            if (!Dispatcher.CheckAccess())
            {
                Dispatcher.BeginInvoke(DispatcherPriority.Normal, new
                Action(() =>
                {
                    OnProfileCreated(sender, e);
                }));

                return;
            }

            var profile = ProfileManager.Instance.GetProfile(e.ProfileGuid);
            var automatedProfile = profile as AutomatedTransferProfile;
            if (automatedProfile != null)
            {
                ProfileExplorerCtrl.AddAutomatedProfile(automatedProfile.ProfileGuid, automatedProfile.Name);
                return;
            }

            ProfileExplorerCtrl.AddQuickConnectProfile(profile.ProfileGuid, profile.Name);

            #endregion
        }

        //OnProfileCreated

        private void OnWindowClosed(object sender, EventArgs e)
        {
            #region Implementation

            FreeResources();

            #endregion
        }

        //OnWindowClosed

        private void HandleClosing(object sender, CancelEventArgs e)
        {
            #region Implementation

            // Cancelling here keeps the window open; CanClose has already hidden it to the tray or
            // activated another window when that was the outcome.
            if (CanClose() == false)
            {
                e.Cancel = true;
            }

            #endregion
        }

        //HandleClosing

        private bool CanClose()
        {
            #region Implementation

            // isClosing is set by OnSessionEnding on logoff or shutdown. It is consumed here and
            // reset, so the window closes without the tray check or ShutdownApplication.
            if (isClosing)
            {
                isClosing = false;
                return true;
            }

            // A true result means closing hands over to the window that ActivateExistingWindow
            // found, and this close is cancelled.
            if (ActivateExistingWindow())
            {
                return false;
            }

            // The Exit menu sets isExitRequested, so it bypasses the minimize-to-tray setting that
            // an ordinary close button obeys.
            if (isExitRequested == false && isMinimizeAppInSystemTrayRequired())
            {
                MinimizeToTray();

                return false;
            }

            if (CanCloseApplication())
            {
                ShutdownApplication();
                return true;
            }

            return false;

            #endregion
        }

        private static bool isMinimizeAppInSystemTrayRequired()
        {
            return ApplicationSettingsManager.Instance.ApplicationSettings.OnCloseMinimizeAppInSysTray;
        }

        private void MinimizeToTray()
        {
            // isHiddenToTray records that the window was hidden rather than closed; the window is
            // both minimized and hidden.
            isHiddenToTray = true;
            WindowState = WindowState.Minimized;
            Visibility = Visibility.Hidden;
        }

        //CanClose

        private void ShutdownApplication()
        {
            #region Implementation

            // The teardown touches UI objects, so a call from another thread (for example the idle
            // timer) is re-queued on the dispatcher instead.
            if (Dispatcher.CheckAccess())
            {
                UiServices.SetBusyState();

                // When reached from CanClose, isClosing is already false here, so automated tabs
                // are marked Unknown rather than Missed.
                UpdateScheduleLastRunStatusInformation(isClosing);

                DisposeTrayIcon();
                transferTabControl.DisposeAllTabs();
                scheduleOverviewPage.StopUpdationTimer();
                ((Window)ClipboardManager.Instance).Close();
                StopFileSystemComputingTimer();
                ClearTempWorkingFolder();
                autoUpdater.Abort();
                remotePcServer.StopServer();
                // With an activated licence the method stops after releasing resources. Otherwise
                // it brings the window forward, disables auto-run and detaches the idle handler.
                if (IsLicenseActivated())
                {
                    return;
                }

                BringToFront();
                IsAutoRunDisabled = true;
                // The purchase dialog shows only when IsTaskRunning is already true, for instance
                // after an earlier pass through here, since this method sets it at the end.
                if (IsTaskRunning)
                {
                    ProductServices.Instance.ShowPurchaseNowDialog();
                }
                if (idleTimer != null)
                {
                    idleTimer.Elapsed -= OnIdleTimerElapsed;
                }
                IsTaskRunning = true;
            }
            else
            {
                //execute on main thread
                Dispatcher.BeginInvoke(new Action(ShutdownApplication));
            }

            #endregion
        }

        /// <summary>
        /// This functions updates the LastRunStatus enum for every
        /// automated tab item
        /// </summary>
        private void UpdateScheduleLastRunStatusInformation(bool isSystemLoggedOffOrShutdown)
        {
            #region Implementation

            // Example: during logoff or shutdown (true) every automated tab is marked Missed; on a
            // normal exit (false) each is marked Unknown.
            foreach (var item in transferTabControl.GetAllAutomatedTransferTabItems())
            {
                var status = isSystemLoggedOffOrShutdown ? LastRunStatus.Missed : LastRunStatus.Unknown;
                item.TryUpdateScheduleLastRunStatusEnum(status);
            }

            #endregion
        }

        private void OnSessionEnding(object sender, SessionEndingCancelEventArgs e)
        {
            #region Implementation

            // Only logoff and shutdown are handled; any other reason leaves state untouched.
            // Setting isClosing first lets the following close pass straight through CanClose.
            switch (e.ReasonSessionEnding)
            {
                case ReasonSessionEnding.Logoff:
                case ReasonSessionEnding.Shutdown:
                    isClosing = true;
                    UpdateScheduleLastRunStatusInformation(isClosing);
                    StopFileSystemComputingTimer();
                    ClearTempWorkingFolder();
                    break;
                default:
                    break;
            }

            #endregion
        }

        ~MainWindow2()
        {
            // The finalizer passes false, so UnsubscribeEvents runs only on an explicit Dispose.
            DisposeResources(false);

            SystemEvents.TimeChanged -= OnSystemTimeChanged;
        }

        #region IDisposable

        public void Dispose()
        {
            DisposeResources(true);

            // Prevents the finalizer from running after an explicit Dispose, so its
            // DisposeResources(false) and TimeChanged unsubscription are skipped.
            GC.SuppressFinalize(this);
        }

        private void DisposeResources(bool isWindowsClosing)
        {
            #region Implementation

            // isDisposed works as a run-once guard: after the first call it is set to true, so
            // Dispose and the finalizer never dispose the explorer twice.
            if (isDisposed)
            {
                return;
            }

            if (isWindowsClosing)
            {
                UnsubscribeEvents();
            }

            ProfileExplorerCtrl.Dispose();

            isDisposed = true;

            #endregion
        }

        #endregion

        #region Update Explorer Width

        private void RestoreExplorerWidth(object sender, EventArgs e)
        {
            #region Implementation

            double expectedExplorerWidth = ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState.Width;

            SetConnectionColumnWidth(expectedExplorerWidth);

            #endregion
        }

        private void SaveExplorerWidth(object sender, EventArgs e)
        {
            #region Application Code

            // The current width is stored before collapsing, so RestoreExplorerWidth later
            // reapplies the pre-collapse width rather than the collapsed one.
            ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState.Width = ProfileExplorerCtrl.ActualWidth;

            CollapseConnectionColumn();

            #endregion
        }

        #endregion

        private void OpenPurchasePage(object sender, EventArgs e)
        {
            ProductServices.Instance.OpenPurchaseWebPage();
        }

        private void OpenAboutDialog(object sender, RoutedEventArgs e)
        {
            ApplicationSettingsWatcher.Instance.ShowAboutBox();
        }

        private void OpenShoppingCart(object sender, RoutedEventArgs e)
        {
            var languageCode = LanguageManager.GetThreadLanguageCode();
            var shoppingLink = Urls.GetShoppingCartPage(ProductInformation.ShoppingCartId, languageCode);
            ProductServices.Instance.OpenLink(shoppingLink);
        }

        private void OnExitClicked(object sender, RoutedEventArgs e)
        {
            if (!ApplicationSettingsWatcher.Instance.AskConfirmationOnExit(this))
            {
                return;
            }

            // Stray Windows-scheduler entries are cleaned only when there are profiles and at
            // least one schedule.
            if (HasTransferProfiles() && ProfileManager.Instance.GetAllSchedules().Any())
            {
                ProfileManager.Instance.RemoveExtraSchedulesFromWinTaskScheduler();
            }

            // Marks the exit as explicit so CanClose skips the tray and goes on to
            // CanCloseApplication.
            isExitRequested = true;
            Close();
        }

        private void OnBuyNowClicked(object sender, RoutedEventArgs e)
        {
            ProductServices.Instance.OpenPurchaseWebPage();
        }

        private void OnLoaded(object sender, EventArgs e)
        {
            SyncWindowsSchedules();

            // Invoke is synchronous at Loaded priority, so selection runs after pending layout
            // work and before the start-up schedules below.
            Dispatcher.Invoke(DispatcherPriority.Loaded, new Action(SelectInitialProfile));
            if (IsStartupCommand())
            {
                RunStartupSchedules();
            }

            // When the UI is busy, command handling and the create-profile wizard are both
            // skipped.
            if (IsUiBusy())
            {
                return;
            }

            switch (parserResult.Command)
            {
                case Command.Silent_Mode_Schedule_Process:
                    ProcessSilentScheduleProcessCommand();
                    break;
                case Command.SilentMode:
                    RunScheduledTask();
                    if (autoExitWhenIdle)
                    {
                        // In silent mode with auto-exit, the idle timer later shuts the
                        // application down once no transfer is running.
                        StartIdleTimer();
                    }
                    break;
                default:
                    break;
            }

            // The wizard opens only when no profiles exist and the user has not chosen to start
            // minimized to the tray.
            if (!HasTransferProfiles() && !ShouldMinimizeOnLaunch())
            {
                ShowCreateProfileWizard();
            }
        }

        #region Profile Explorer Handling

        private void SyncWindowsSchedules()
        {
            ValidateAndUpdateWindowsTasks();

            // With no schedules, the explorer gets no schedule items and schedule-list visibility
            // is left as it is.
            if (ProfileManager.Instance.GetScheduleCount() ==
                0)
            {
                return;
            }

            AddSchedulesToExplorer();
            UpdateScheduleVisibility();
        }

        private static IEnumerable<ITransferSchedule> GetAllSchedules()
        {
            return
                ProfileManager.Instance.GetAllSchedules();
        }

        private static void ValidateAndUpdateWindowsTasks()
        {
            // If the Windows schedule service or the tasks directory fails validation, the method
            // returns silently and nothing is changed in the scheduler.
            if (ScheduleServiceManager.ValidateWindowsScheduleService() == false)
            {
                return;
            }
            var validationResult = ProfileManager.Instance.ValidateTasksDir();
            if (validationResult.Result != Scheduler.ValidationResult.Success)
            {
                return;
            }

            try
            {
                var scheduleManager = ScheduleManagerFactory.Instance.GetScheduleManager();
                // Materialized once because the same schedule set is updated, pushed to the
                // scheduler and then passed to DeleteAllTasks.
                var winSchedules = GetWinDefinedSchedules().ToList();
                foreach (var winSchedule in winSchedules)
                {
                    ProfileManager.Instance.UpdateScheduleCredentialsIfNeeded(winSchedule);
                }
                scheduleManager.UpdateSchedulesInWinTaskScheduler(winSchedules);

                // Runs after the update and receives the kept schedules along with the product
                // name.
                scheduleManager.DeleteAllTasks(ProductInformation.LongName, winSchedules);
            }
            catch (UnauthorizedAccessException)
            {
                // Only an access-denied error is caught and shown as a localized message; any
                // other exception propagates to the caller.
                System.Windows.Forms.MessageBox.Show(ResourceManagerProvider.Instance["LocalizableMessagesResources"]["UnauthorizedAccessToScheduleFolderExceptionMessage"] as string);
            }
        }

        private static IEnumerable<WindowsTaskSchedule> GetWinDefinedSchedules()
        {
            return GetAllSchedules().OfType<WindowsTaskSchedule>();
        }

        private void AddSchedulesToExplorer()
        {
            //enumerate the schedules in the provided order
            foreach (var schedule in GetOrderedSchedules())
            {
                RegisterAddedSchedule(schedule);
            }
        }

        private static IEnumerable<ITransferSchedule> GetOrderedSchedules()
        {
            var guidOrder = ApplicationSettingsManager.Instance.ApplicationSettings.ScheduleSequence;

            // A non-empty saved sequence decides both order and membership. Schedules whose GUID
            // is not in it are not returned; with an empty sequence every schedule is returned.
            return IsEmptySequence(guidOrder) == false ? 
                GetSchedulesInSequence(guidOrder) : GetAllSchedules();
        }

        private static IEnumerable<ITransferSchedule> GetSchedulesInSequence(IEnumerable<string> guidOrder)
        {
            // Example: sequence [A, X, B] where X no longer resolves to a schedule yields A, B.
            // ToList fixes the lookups at call time.
            return guidOrder.Select(
                       p => ProfileManager.Instance.GetSchedule(p))
                .Where(p => p != null).ToList();
        }

        private void UpdateScheduleVisibility()
        {
            var currentItem = ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState;
            var scheduleGuid = GetSelectedProfileGuid();

            // The schedule list is shown when the selected item is itself a schedule, or when the
            // saved explorer state had it visible.
            ProfileExplorerCtrl.IsScheduleLvwVisible = ScheduleExists(scheduleGuid) || currentItem.IsScheduleLvwVisible;
        }

        private static bool ScheduleExists(string scheduleGuid)
        {
            var item = ProfileManager.Instance.GetSchedule(scheduleGuid);
            return item != null;
        }

        private bool IsStartupCommand()
        {
            // Start-up schedules run for a plain launch or for the silent schedule-process
            // command; other commands skip them.
            return parserResult.Command == Command.None ||
                   parserResult.Command == Command.Silent_Mode_Schedule_Process;
        }

        private void RunStartupSchedules()
        {
            foreach (var startUpSchedule in
                GetStartupSchedules())
            {
                // Expired schedules and those not flagged for automated transfer are skipped, so
                // their LastRuntime is not touched.
                if (startUpSchedule.IsExpired || 
                    startUpSchedule.IsToPerformAutomatedTransfer == false)
                {
                    continue;
                }
                HandleScheduledTransferStart(startUpSchedule.ProfileGuid,
                    startUpSchedule.Guid);
                // LastRuntime is stamped after the start is requested, not when the transfer
                // completes.
                startUpSchedule.LastRuntime = DateTime.Now;
            }
        }

        private void StartIdleTimer()
        {
            // 10000 ms means the idle check repeats every 10 seconds until a check finds no
            // transfer in progress.
            idleTimer = new System.Timers.Timer(10000);
            idleTimer.Start();
            idleTimer.Elapsed += OnIdleTimerElapsed;
        }

        /// <summary>
        /// Runs on a timer thread. It returns early while any transfer is active; otherwise it
        /// stops the timer, queues ShutdownApplication on the dispatcher, shuts the WPF application
        /// down synchronously and exits the process with code 0.
        /// </summary>
        private void OnIdleTimerElapsed(object sender, ElapsedEventArgs e)
        {
            if (transferTabControl.IsAnyTransferInProgress())
            {
                return;
            }
            idleTimer.Stop();
            ShutdownApplication();
            Dispatcher.Invoke(DispatcherPriority.Normal, new Action(() => Application.Current.Shutdown()));
            Environment.Exit(0);
        }

        private static bool ShouldMinimizeOnLaunch()
        {
            return ApplicationSettingsManager.Instance.ApplicationSettings.OnLaunchMinimizeAppInSysTray;
        }

        public void RestoreWindowState()
        {
            IApplicationState appState = ApplicationSettingsManager.Instance.ApplicationSettings.ApplicationState;
            // A saved Minimized state becomes Normal, so restoring from the tray never returns to
            // a minimized window; Maximized and Normal are kept.
            previousWindowState = appState.MainWindowState == WindowState.Minimized ? WindowState.Normal :
                appState.MainWindowState;

            // Starting in the tray happens only when the setting is on and the command line is not
            // an activate command.
            if (ShouldMinimizeOnLaunch() == false || IsActivateCommand(parserResult))
            {
                return;
            }

            MinimizeToTray();
        }

        //RestoreWindowState

        public void ProcessCommandLine(ParserResult parserResult)
        {
            BringToFront();

            if (IsUiBusy())
            {
                return;
            }

            // The wizard opens only for a plain launch (no command) when there are no transfer
            // profiles, and not while the UI is busy.
            if (parserResult.Command == Command.None && HasTransferProfiles() == false)
            {
                ShowCreateProfileWizard();
            }
        }

        private static IEnumerable<ApplicationStartupSchedule> GetStartupSchedules()
        {
            return GetAllSchedules().OfType<ApplicationStartupSchedule>();
        }

        private void SelectInitialProfile()
        {
            // Fallback order: the saved selection if it is still in the explorer, then the first
            // quick-connect profile, then the first automated profile, then the empty start page.
            var guid = GetSelectedProfileGuid();
            if (!string.IsNullOrEmpty(guid) && ProfileExplorerCtrl.IsProfilePresent(guid))
            {
                ProfileExplorerCtrl.SelectItem(guid);
                return;
            }

            if (HasQuickConnectProfiles())
            {
                ProfileExplorerCtrl.SelectFirstQuickConnectProfile();
                return;
            }

            if (IsAutomatedTransferProfilePresent())
            {
                ProfileExplorerCtrl.SelectFirstAutomatedProfile();
                return;
            }

            ShowEmptyState();
        }

        private static bool HasQuickConnectProfiles()
        {
            return
                ProfileManager.Instance.TransferProfiles.OfType<QuickConnectProfile>().Any();
        }

        private static bool IsAutomatedTransferProfilePresent()
        {
            return
                ProfileManager.Instance.TransferProfiles.OfType<AutomatedTransferProfile>().Any();
        }

        private void ShowEmptyState()
        {
            // Hides profile-related menus and pages, then adds the startup page to the main grid.
            ShowNoProfileState();
            DisableProfileInfoMenus();
            HideAllMainPages();
            AddStartupPage();
        }

        private void ShowNoProfileState()
        {
            ProfileInfoMnu.Visibility = Visibility.Collapsed;
            DisableAutomatedTransferMenu();
            DisableScheduleMenus();
            OpenTransferReportsMnu.IsEnabled = false;
            ExportProfileMnu.IsEnabled = false;
        }

        private void AddStartupPage()
        {
            MainCtrlGrd.Children.Add(startupPage);
        }

        #endregion

        #region Main Screen Menu Options Hanndler

        public void OnSelectionChanged(object sender, RoutedEventArgs e)
        {
            // Example: two quick-connect items selected gives a count of 2 > 1, so all ten
            // single-item actions are disabled. Any single or empty selection re-enables all ten.
            if (ProfileExplorerCtrl.SelectedQuickConnectItems.Count > 1 ||
                ProfileExplorerCtrl.SelectedAutomatedConnectItems.Count > 1 ||
                ProfileExplorerCtrl.SelectedSchedulesItems.Count > 1)
            {
                OpenFileManagerMnu.IsEnabled = false;
                StartAutomatedTransferMnu.IsEnabled = false;
                EditProfileMnu.IsEnabled = false;
                RenameProfileMnu.IsEnabled = false;
                DuplicateProfileMnu.IsEnabled = false;
                ConfigureScheduleMnu.IsEnabled = false;
                CreateNewScheduleMnu.IsEnabled = false;
                AddAutomatedTransferRulesMnu.IsEnabled = false;
                EditScheduleMnu.IsEnabled = false;
                EnableDisableScheduleMnu.IsEnabled = false;
                return;
            }

            OpenFileManagerMnu.IsEnabled = true;
            StartAutomatedTransferMnu.IsEnabled = true;
            EditProfileMnu.IsEnabled = true;
            RenameProfileMnu.IsEnabled = true;
            DuplicateProfileMnu.IsEnabled = true;
            ConfigureScheduleMnu.IsEnabled = true;
            CreateNewScheduleMnu.IsEnabled = true;
            AddAutomatedTransferRulesMnu.IsEnabled = true;
            EditScheduleMnu.IsEnabled = true;
            EnableDisableScheduleMnu.IsEnabled = true;
        }

        //OnSelectionChanged

        #endregion

        #endregion

        #endregion

        #endregion
    }

    #endregion
}
