/*
 * Handles the main window's menu commands and the helpers around them: Home/End keyboard
 * navigation in the File, Profile and Help menus, the import and export wizards, transfer reports,
 * the profile form, duplicating profiles and deleting schedules. Closing goes through
 * CanCloseApplication, then ShutdownApplication, then Environment.Exit. SaveApplicationState
 * writes the window and explorer layout back to the application settings, and UnsubscribeEvents
 * detaches the window's handlers from controls and singletons. Several methods share window
 * fields: launchMenuItem, previousWindowState, isHiddenToTray, trayIcon and parserResult.
 */
namespace ApplicationShell
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using AfmDatabaseLayer;
    using AFMUIControls.ConnectionProfile.EditConnectionProfile;
    using AFMUIControls.ConnectionProfile.ExportWizard;
    using AFMUIControls.ConnectionProfile.ImportProfile.ImportWizard;
    using AFMUIControls.ProfileExplorerControl;
    using AFMUIControls.Settings;
    using AFMUIControls.StringResources;
    using AFMUIControls.TransferReport;
    using CommandLineParser;
    using DSUtilities;
    using DSUtilities.Controls;
    using DSUtilities.CustomMessageBox;
    using DSUtilities.Updater;
    using FtpTransferCore.UiControls;
    using Scheduler;
    using TransferProfiles;
    using TransferProfiles.Schedules;

    internal sealed partial class MainWindow2 : Window
    {
        /// <summary>
        /// Shows a modal Yes/No question box and returns the button the user chose. When the box
        /// has no parent control it is centred on the screen, because there is no owner to position
        /// it against.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static CustomDialogResult ShowYesNoDialog(string message, string caption)
        {
            var msgBox = new YesNoMsgBox(message, caption, System.Windows.Forms.MessageBoxIcon.Question);
            if (msgBox.Parent == null)
            {
                msgBox.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            }

            return msgBox.ShowDialog();
        }

        /// <summary>
        /// Deletes the temporary working folder recursively. Any exception, for example when the
        /// folder does not exist or a file is locked, is written to the console and swallowed, so
        /// the caller always carries on.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ClearTempWorkingFolder()
        {
            try
            {
                Directory.Delete(GetTempWorkingFolderPath(), true);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Reads the temporary working folder path from the current application settings instance,
        /// so the path follows any change made to the settings.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string GetTempWorkingFolderPath()
        {
            var applicationSettings = ApplicationSettingsManager.Instance.ApplicationSettings;
            return applicationSettings.GetTempWorkingFolderPath();
        }

        /// <summary>
        /// Builds the Launch submenu from ProductServices and inserts it into the File menu at
        /// index 7. Its KeyDown handler is detached again in UnsubscribeEvents, and
        /// OnFileMenuKeyDown reads launchMenuItem, so this method must run before either of them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void AddLaunchMenuItem()
        {
            launchMenuItem = ProductServices.Instance.GetLaunchMenuItemWpf();
            // Sets the submenu's item container style to the File menu's style so the launch
            // entries look like the rest of the File menu.
            launchMenuItem.ItemContainerStyle = this.FileMnu.Style;
            launchMenuItem.Header = Strings.Launch;

            launchMenuItem.KeyDown += OnMenuItemKeyDown;

            FileMnu.Items.Insert(7, launchMenuItem);
        }

        /// <summary>
        /// Detaches the handlers this window attached to its child controls and to long-lived
        /// singletons, including ProfileManager.Instance, ApplicationSettingsManager.Instance, the
        /// settings watcher and AutomatedTransferHub. Once they are detached, those singletons no
        /// longer call into the window. The method dereferences launchMenuItem, profileInfoPage,
        /// startupPage and the other fields directly, so all of them must already be assigned.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UnsubscribeEvents()
        {
            ProfileExplorerCtrl.AddNewConnectionProfileRequested -= ProfileExplorerCtrlAddNewConnectionProfileRequested;
            ProfileExplorerCtrl.OpenFileManagerRequested -= ProfileExplorerCtrl_OpenFileManagerRequested;
            ProfileExplorerCtrl.StartAutomatedTransferRequested -= ProfileExplorerCtrlStartAutomatedTransferRequested;
            ProfileExplorerCtrl.StopAutomatedTransferRequested -= ProfileExplorerCtrl_StopAutomatedTransferRequested;
            ProfileExplorerCtrl.DeleteProfileRequested -= ProfileExplorerCtrlDeleteProfileRequested;
            ProfileExplorerCtrl.SelectedProfileChanged -= ProfileExplorerCtrl_SelectedProfileChanged;
            ProfileExplorerCtrl.DuplicateProfileRequested -= ProfileExplorerCtrl_DuplicateProfileRequested;
            ProfileExplorerCtrl.EditProfileRequested -= OnEditProfileRequested;
            ProfileExplorerCtrl.ShowProfileInfoRequested -= ProfileExplorerCtrl_ShowProfileInfoRequested;
            ProfileExplorerCtrl.DeleteScheduleRequested -= ProfileExplorerCtrl_OnDeleteScheduleRequested;
            ProfileExplorerCtrl.EditScheduleRequested -= OnEditScheduleFromExplorer;
            ProfileExplorerCtrl.EnableDisableScheduleRequested -= OnEnableDisableScheduleFromExplorer;
            ProfileExplorerCtrl.CreateScheduleRequested -= OnCreateScheduleRequested;
            ProfileExplorerCtrl.AddAutomatedTransferRulesRequested -= OnAddAutomatedTransferRulesRequested;
            ProfileExplorerCtrl.ConfigureScheduleRequested -= OnConfigureScheduleRequested;

            ProfileManager.Instance.ProfileAdded -= OnProfileCreated;
            ProfileManager.Instance.ProfileDeleted -= ProfileManagerProfileDeleted;
            ProfileManager.Instance.ScheduleDeleted -= ProfileManager_ScheduleDeleted;
            ProfileManager.Instance.ScheduleAdded -= OnScheduleAdded;
            ProfileManager.Instance.ScheduleUpdated -= OnScheduleUpdated;

            // The transfer tab handlers are removed in a separate method that is listed next to
            // the subscriptions it undoes.
            UnsubscribeTransferTabEvents();

            profileInfoPage.LinkClicked -= OnProfileInfoLinkClicked;
            profileInfoPage.ShowScheduleOverviewPageRequested -= OnShowScheduleOverviewRequested;

            appearanceMonitor.SystemColorChanged -= OnSystemColorChanged;

            launchMenuItem.KeyDown -= OnMenuItemKeyDown;

            Application.Current.SessionEnding -= OnSessionEnding;

            startupPage.AddNewConnectionProfileRequested -= StartupPageAddNewConnectionProfileRequested;
            startupPage.ImportProfilesRequested -= StartupPageImportProfilesRequested;
            startupPage.OpenApplicationSettingsRequested -= StartupPageOpenApplicationSettingsRequested;
            startupPage.ViewUserGuideRequested -= StartupPageViewUserGuideRequested;

            Configuration.ApplicationSettingsWatcher.Instance.PropertyChanged -= HandleLicenseChanged;

            // The automation hub is not a plain event, so its handler is removed through a method
            // call rather than with -=.
            Automation.AutomatedTransferHub.RemoveRunAutomatedTransferRequestedHandler(OnRunAutomatedTransferRequested);

            ApplicationSettingsManager.Instance.ApplicationSettingsUpdated -= ApplicationSettingsManager_ApplicationSettingsUpdated;

            scheduleOverviewPage.SelectedScheduleChanged -= OnScheduleSelectionChanged;
            scheduleOverviewPage.DeleteScheduleRequested -= OnDeleteScheduleRequested;
            scheduleOverviewPage.EnableDisableScheduleRequested -= OnEnableDisableScheduleRequested;
            scheduleOverviewPage.EditScheduleRequested -= OnEditScheduleRequested;
            scheduleOverviewPage.ViewScheduleReportRequested -= this.OnViewScheduleReportRequested;
        }

        /// <summary>
        /// Removes every handler attached to transferTabControl: tab selection, settings dialogs,
        /// closing requests and automated transfer status.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UnsubscribeTransferTabEvents()
        {
            transferTabControl.SelectionChanged -= HandleTabSelectionChanged;
            transferTabControl.ShowProxySettingsDialog -= HandleShowProxySettingsDialog;
            transferTabControl.TabItemRemoved -= HandleLastTabRemoved;

            transferTabControl.ShowEditProfileForm -= HandleShowEditProfileForm;
            transferTabControl.ShowSftpSettingsDialog -= HandleShowSftpSettingsDialog;
            transferTabControl.ShowFtpServerSettingsPage -= HandleShowFtpServerSettingsPage;

            transferTabControl.ShowApplicationSettingsForm -= HandleShowApplicationSettings;
            transferTabControl.TurnOffComputerRequested -= HandleTurnOffComputerRequested;

            transferTabControl.CloseApplicationRequested -= HandleCloseApplicationRequested;

            transferTabControl.UpdateLastConnectedDetailsRequested -= HandleUpdateLastConnectedDetailsRequested;

            transferTabControl.AutomatedTransferStatusChanged -= HandleAutomatedTransferStatusChanged;
        }

        /// <summary>
        /// Opens the profile form at the General page for the profile named in the event arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnEditProfileRequested(object sender, ProfileInfoEventArgs e)
        {
            ShowProfileForm(e.ProfileGuid, PageToShow.General);
        }

        /// <summary>
        /// Makes the window visible, then runs an import that was requested on the command line.
        /// While any dialog is open, the topmost WinForms form is flashed to draw the user's
        /// attention and the import is skipped. The import only runs when no dialog is open, the
        /// parsed command is Import and the window actually ended up visible.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ShowAndRunPendingImport()
        {
            Visibility = Visibility.Visible;
            if (UiServices.IsAnyDialogOpen())
            {
                var openForm = GetTopmostOpenForm();
                if (openForm != null)
                {
                    NativeMethods.Flash(openForm, 10);
                }
            }

            // The dialog check is repeated rather than placed in an else branch, so the import
            // still runs only when no dialog is open at this point.
            if (!UiServices.IsAnyDialogOpen())
            {
                if (parserResult.Command == Command.Import && IsVisible)
                {
                    RunImportWizardForFile(parserResult.BackupFileName);
                }
            }
        }

        /// <summary>
        /// Returns the last entry in the WinForms OpenForms collection, which is treated as the
        /// topmost open form.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static System.Windows.Forms.Form GetTopmostOpenForm()
        {
            return System.Windows.Forms.Application.OpenForms[System.Windows.Forms.Application.OpenForms.Count - 1];
        }

        /// <summary>
        /// Opens the import wizard for the given backup file and waits for it to close. Afterwards
        /// focus goes back to the selected profile in the explorer.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void RunImportWizardForFile(string fileName)
        {
            using (var form = new ImportWizard(fileName))
            {
                form.ShowDialog();
            }

            ProfileExplorerCtrl.SetFocusToSelectedProfile();
        }

        /// <summary>
        /// Focuses the first open window of this application and returns true, or returns false
        /// when there is none. WinForms forms are checked first and notification popups are
        /// skipped. WPF windows come next, filtered by IsNotMainOrClipboardWindow. Each loop
        /// returns on its first match.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool ActivateExistingWindow()
        {
            foreach (System.Windows.Forms.Form openForm in System.Windows.Forms.Application.OpenForms)
            {
                if (openForm is NotificationForm)
                {
                    continue;
                }
                openForm.Focus();
                return true;
            }

            foreach (var window in Application.Current.Windows.Cast<Window>().Where(IsNotMainOrClipboardWindow))
            {
                window.Focus();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Copies the profile orderings, the selected profile, the window geometry, the explorer
        /// panel state and the schedule overview state into the settings, then hands the settings
        /// to the settings manager's close handler.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SaveApplicationState()
        {
            var applicationSettings = ApplicationSettingsManager.Instance.ApplicationSettings;
            applicationSettings.QuickConnectProfileSequence = ProfileExplorerCtrl.GetQuickConnectProfileSequence();
            applicationSettings.SelectedProfileGuid = ProfileManager.Instance.SelectedProfileGuid;
            applicationSettings.AutomatedProfileSequence = ProfileExplorerCtrl.GetAutomatedProfileSequence();
            applicationSettings.ScheduleSequence = ProfileExplorerCtrl.GetScheduleSequence();
            // A minimized window is stored as the state it had before it was minimized
            // (previousWindowState). For example, a window minimized from Maximized is saved as
            // Maximized, so the next start does not open minimized.
            applicationSettings.ApplicationState.MainWindowState = (WindowState == WindowState.Minimized) ? previousWindowState : WindowState;
            applicationSettings.ApplicationState.MainWindowSize = mainWindowSize;
            applicationSettings.ApplicationState.MainWindowLocation = mainWindowLocation;

            // The width is recorded only while the explorer is expanded. When it is collapsed, the
            // width stored earlier is left unchanged instead of being overwritten by the collapsed
            // ActualWidth.
            if (ProfileExplorerCtrl.IsExpanded)
            {
                applicationSettings.ProfileExplorerControlState.Width = ProfileExplorerCtrl.ActualWidth;
            }

            applicationSettings.ProfileExplorerControlState.IsExpanded = ProfileExplorerCtrl.IsExpanded;
            applicationSettings.ProfileExplorerControlState.IsQuickConnectLvwVisible = ProfileExplorerCtrl.IsQuickConnectLvwVisible;
            applicationSettings.ProfileExplorerControlState.IsAutoTransferLvwVisible = ProfileExplorerCtrl.IsAutomatedLvwVisible;
            applicationSettings.ProfileExplorerControlState.IsScheduleLvwVisible = ProfileExplorerCtrl.IsScheduleLvwVisible;
            applicationSettings.ProfileExplorerControlState.IsQuickConnectLvwSortingEnabled = ProfileExplorerCtrl.IsQuickConnectLvwSortingEnabled;
            applicationSettings.ProfileExplorerControlState.IsAutomatedLvwSortingEnabled = ProfileExplorerCtrl.IsAutomatedLvwSortingEnabled;
            applicationSettings.ProfileExplorerControlState.IsScheduleLvwSortingEnabled = ProfileExplorerCtrl.IsScheduleLvwSortingEnabled;
            applicationSettings.ScheduleOverviewPageState = scheduleOverviewPage.GetState();
            ApplicationSettingsManager.Instance.UpdateApplicationSettingsOnApplicationClosed(applicationSettings);
        }

        /// <summary>
        /// Moves keyboard focus within a menu: Home goes to the first item and End to the last.
        /// Other keys are ignored. If the item at that end is not a MenuItem, for example a
        /// separator, the 'as' cast yields null and focus does not move.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void HandleMenuNavigationKey(KeyEventArgs e, ItemsControl mnu)
        {
            switch (e.Key)
            {
                case Key.Home:
                    var firstMenuItem = mnu.Items.GetItemAt(0) as MenuItem;
                    if (firstMenuItem != null)
                    {
                        firstMenuItem.Focus();
                    }

                    break;
                case Key.End:
                    var lastMenuItem = mnu.Items.GetItemAt(mnu.Items.Count - 1) as MenuItem;
                    if (lastMenuItem != null)
                    {
                        lastMenuItem.Focus();
                    }

                    break;
            }
        }

        /// <summary>
        /// Restores a minimized window by maximizing it. The state it had before being minimized is
        /// not used here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void RestoreIfMinimized()
        {
            if (MainWindowCtrl.WindowState == WindowState.Minimized)
            {
                MainWindowCtrl.WindowState = WindowState.Maximized;
            }
        }

        /// <summary>
        /// Handles Home/End in the File menu. While the Launch submenu is open the key is left
        /// alone, so that submenu's own handler, OnMenuItemKeyDown, moves focus inside it instead
        /// of in the File menu.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnFileMenuKeyDown(object sender, KeyEventArgs e)
        {
            if (launchMenuItem.IsSubmenuOpen)
            {
                return;
            }

            HandleMenuNavigationKey(e, this.FileMnu);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnProfileMenuKeyDown(object sender, KeyEventArgs e)
        {
            HandleMenuNavigationKey(e, this.ProfileMnu);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnHelpMenuKeyDown(object sender, KeyEventArgs e)
        {
            HandleMenuNavigationKey(e, this.HelpMnu);
        }

        /// <summary>
        /// Opens the create-profile wizard and then returns focus to the main window.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void RefreshAndFocus(object sender, EventArgs e)
        {
            ShowCreateProfileWizard();
            this.Focus();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnReportsRequested(object sender, EventArgs e)
        {
            ShowTransferReports();
            this.Focus();
        }

        /// <summary>
        /// Shows the transfer reports dialog modally, owned by the application's main window. The
        /// handler that opens the automated transfer settings page is attached just before
        /// ShowDialog and removed once the dialog closes. The dialog can therefore only request
        /// that page while it is open.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ShowTransferReports()
        {
            var form = new FileTransferReportsDialog
                       {
                           Owner = Application.Current.MainWindow
                       };

            form.ShowAutomatedTransferSettingsPageEvent += OnShowAutomatedSettings;
            form.ShowDialog();
            form.ShowAutomatedTransferSettingsPageEvent -= OnShowAutomatedSettings;
        }

        /// <summary>
        /// Opens the profile form at the automated transfer settings page for the profile named by
        /// the reports dialog.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnShowAutomatedSettings(object sender, ProfileInfoEventArgs e)
        {
            ShowProfileForm(e.ProfileGuid, PageToShow.AutomatedTransferSettings);
        }

        /// <summary>
        /// Opens the import wizard with no file preselected. When it closes, focus goes back to the
        /// selected profile in the explorer.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnImportProfilesClick(object sender, EventArgs e)
        {
            using (var form = new ImportWizard())
            {
                form.ShowDialog();
            }

            ProfileExplorerCtrl.SetFocusToSelectedProfile();
        }

        /// <summary>
        /// Does nothing when no transfer profiles exist. Otherwise it shows the export wizard and
        /// then refocuses the main window.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnExportProfilesClick(object sender, EventArgs e)
        {
            if (!HasTransferProfiles())
            {
                return;
            }

            ShowExportWizard();
            this.Focus();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ShowExportWizard()
        {
            using (var form = new ExportWizard())
            {
                form.ShowDialog();
            }
        }

        /// <summary>
        /// Shared key handler for menu items such as the Launch submenu. Senders that are not
        /// MenuItem instances are ignored.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void OnMenuItemKeyDown(object sender, KeyEventArgs e)
        {
            var mnu = sender as MenuItem;
            if (mnu != null)
            {
                HandleMenuNavigationKey(e, mnu);
            }
        }

        /// <summary>
        /// Opens the application settings on the Copy_Settings tab.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnOpenSettings(object sender, RoutedEventArgs e)
        {
            ShowApplicationSettings(ApplicationSettingsTab.Copy_Settings);
        }

        /// <summary>
        /// Exits only when CanCloseApplication allows it. ShutdownApplication runs first so its
        /// cleanup completes, and then Environment.Exit(0) ends the process with exit code 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnExitRequested(object sender, EventArgs e)
        {
            if (CanCloseApplication() == false)
            {
                return;
            }

            ShutdownApplication();
            Environment.Exit(0);
        }

        /// <summary>
        /// Decides whether the application may close. If the UI is busy, the window is brought
        /// forward and closing is refused. If a tab is running a transfer, that tab is focused and
        /// the user is asked, and only Yes allows closing. In every other case the answer is true.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool CanCloseApplication()
        {
            if (IsUiBusy())
            {
                BringToFront();
                return false;
            }

            var tItem = transferTabControl.GetFirstTabWithTransferInProgress();
            if (tItem != null)
            {
                BringToFront();
                tItem.Focus();
                return ShowTransferInProgressDialog() == CustomDialogResult.Yes;
            }
            return true;
        }

        /// <summary>
        /// Brings the window to the foreground. It first re-shows the window if it was hidden to
        /// the tray. Topmost is switched on and straight back off, which raises the window above
        /// others without leaving it pinned on top. The window then gets back the state it had
        /// before being minimized, and the tray-hidden flag is cleared.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void BringToFront()
        {
            Topmost = true;
            if (isHiddenToTray)
            {
                Show();
            }

            this.BringIntoView();
            Topmost = false;

            this.Focus();
            MainWindowCtrl.WindowState = previousWindowState;

            isHiddenToTray = false;
        }

        /// <summary>
        /// Dispose and uninitialize the tray icon.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void DisposeTrayIcon()
        {
            // The MouseDown handler is detached before Dispose, and the field is set to null
            // afterwards, so the disposed icon is not used again through this field.
            trayIcon.MouseDown -= OnOpenAutoFtpManagerClicked;
            trayIcon.Dispose();
            trayIcon = null;
        }

        /// <summary>
        /// Builds the close confirmation text with the invariant-culture pattern "{0}{1}{1}{2}".
        /// The result is the warning, a blank line made of two newlines, and then the question,
        /// shown in a Yes/No box.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static CustomDialogResult ShowTransferInProgressDialog()
        {
            var message = string.Format(CultureInfo.InvariantCulture, "{0}{1}{1}{2}",
                AutoFtpManager.StringResources.Strings.TransferIsInProgress, Environment.NewLine,
                AutoFtpManager.StringResources.Strings.WouldYouLikeToStopTransferProcessAndCloseTheApplication);
            return ShowYesNoDialog(message, AutoFtpManager.StringResources.Strings.ConfirmApplicationClose);
        }

        /// <summary>
        /// Runs the selected profile's action. With no profiles at all, it opens the create-profile
        /// wizard instead. With profiles but no selection, it does nothing. Otherwise it opens a
        /// manual transfer tab for the selected profile's GUID.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnSelectedProfileAction(object sender, RoutedEventArgs e)
        {
            if (!HasTransferProfiles())
            {
                ShowCreateProfileWizard();
                return;
            }

            if (ProfileManager.Instance.GetSelectedProfile() == null)
            {
                return;
            }

            OpenManualTransferTab(ProfileManager.Instance.GetSelectedProfile().ProfileGuid);
        }

        /// <summary>
        /// Opens the profile form at the General page for the currently selected profile.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnEditProfileClick(object sender, RoutedEventArgs e)
        {
            ShowProfileForm(ProfileManager.Instance.SelectedProfileGuid, PageToShow.General);
        }

        /// <summary>
        /// This menu handler delegates to EditSelectedSchedule.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnOpenFileManagerClick(object sender, RoutedEventArgs e)
        {
            EditSelectedSchedule();
        }

        /// <summary>
        /// Passes the selected profile to HandleProfileSelection.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnQuickConnectClick(object sender, RoutedEventArgs e)
        {
            HandleProfileSelection(ProfileManager.Instance.SelectedProfileGuid);
        }

        /// <summary>
        /// Duplicates the profile when IsProfileFreeToUse allows it. Otherwise it shows the
        /// purchase reminder and creates nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HandleProfileSelection(string profileGuid)
        {
            if (IsProfileFreeToUse(profileGuid))
            {
                CloneProfile(profileGuid);
                return;
            }

            ShowPurchaseReminder();
        }

        /// <summary>
        /// Returns true when the profile is a QuickConnectProfile, when the license is activated,
        /// or when there are no automated profiles. For example, an automated profile on an
        /// unactivated install passes only while the automated profile count is 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsProfileFreeToUse(string profileGuid)
        {
            var transferProfile = ProfileManager.Instance.GetProfile(profileGuid);
            return transferProfile is QuickConnectProfile
                || IsLicenseActivated()
                || ProfileManager.Instance.GetAutomatedProfilesCount() == 0;
        }

        /// <summary>
        /// Clones the profile, strips schedules from an automated clone, gives the clone a unique
        /// name and adds it through ProfileManager. Adding it there raises ProfileAdded, to which
        /// this window subscribes.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void CloneProfile(string profileGuid)
        {
            var transferProfile = ProfileManager.Instance.GetProfile(profileGuid);
            // Clone returns object, so the result is cast back to ITransferProfile before use.
            var clonedProfile = (ITransferProfile)transferProfile.Clone();
            var automatedTransferProfile = clonedProfile as IAutomatedTransferProfile;
            if (automatedTransferProfile != null)
            {
                // remove the schedules
                automatedTransferProfile.Schedules.Clear();
            }

            // get an unique name for the duplicate
            clonedProfile.Name = GetUniqueCloneName(clonedProfile);
            ProfileManager.Instance.AddProfile(clonedProfile);
        }

        /// <summary>
        /// Chooses a clone name. The manager's unique variant of the original name is used when it
        /// is at most 221 characters. For example, a 230-character result is rejected. The fallback
        /// is the default name built from the left and right file manager settings, used as is when
        /// no profile has it yet. Otherwise MakeUniqueProfileName derives a unique form of that
        /// default.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string GetUniqueCloneName(ITransferProfile profile)
        {
            var uniqueName = ProfileManager.Instance.GetUniqueProfileName(profile.Name);
            if (uniqueName.Length <= 221)
            {
                return uniqueName;
            }

            uniqueName = GetDefaultProfileName(profile);
            if (!ProfileNameExists(uniqueName))
            {
                return uniqueName;
            }

            return MakeUniqueProfileName(uniqueName);
        }

        /// <summary>
        /// Builds the default profile name from the profile's left and right file manager settings.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string GetDefaultProfileName(ITransferProfile profile)
        {
            return ProfileNameCreator.CreateDefaultProfileName(profile.LeftFileManagerSettings, profile.RightFileManagerSettings);
        }

        /// <summary>
        /// Deletes the currently selected profile through DeleteSelectedProfile.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnProfileActionClick(object sender, RoutedEventArgs e)
        {
            DeleteSelectedProfile(ProfileManager.Instance.SelectedProfileGuid);
        }

        /// <summary>
        /// Looks up the selected schedule and passes it to DeleteSchedules.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OnScheduleActionClick(object sender, RoutedEventArgs e)
        {
            var schedule = ProfileManager.Instance.GetSelectedSchedule();
            DeleteSchedules(schedule);
        }

        /// <summary>
        /// Deletes schedules after confirmation and returns true when the deletion completed. With
        /// exactly one selected explorer item, the given schedule is the one deleted. With several,
        /// each item is confirmed and deleted in turn, and the first No or failed check returns
        /// false. Items deleted before that point stay deleted. With no selected items, the loop
        /// runs zero times and the method returns true.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool DeleteSchedules(ITransferSchedule schedule)
        {
            var selectedItems = ProfileExplorerCtrl.SelectedSchedulesItems
                .Cast<object>().Select(CastListViewItemEx).ToList();
            if (selectedItems.Count == 1)
            {
                var dialogResult = ShowDeleteScheduleConfirmation(schedule);
                if (dialogResult != CustomDialogResult.Yes)
                {
                    return false;
                }

                // A Windows task schedule can only be deleted after the tasks directory validates,
                // unless the Windows task scheduler is disabled. If validation fails, the error is
                // shown and nothing is deleted.
                if (schedule is WindowsTaskSchedule && !ProfileManager.Instance.IsWindowsTaskSchedulerDisabled())
                {
                    var validationResult = ProfileManager.Instance.ValidateTasksDir();
                    if (validationResult.Result != ValidationResult.Valid)
                    {
                        ShowTaskValidationErrorMessage(validationResult);
                        return false;
                    }
                }
                ProfileManager.Instance.DeleteSchedule(schedule.Guid);
            }
            else
            {
                foreach (var item in selectedItems)
                {
                    // Each item is looked up again by GUID so that the confirmation shows the
                    // stored schedule.
                    var itemDialogResult = ShowDeleteScheduleConfirmation(ProfileManager.Instance.GetSchedule(item.Guid));
                    if (itemDialogResult != CustomDialogResult.Yes)
                    {
                        return false;
                    }

                    if ((item as ITransferSchedule) is WindowsTaskSchedule && !ProfileManager.Instance.IsWindowsTaskSchedulerDisabled())
                    {
                        var validationResult = ProfileManager.Instance.ValidateTasksDir();
                        if (validationResult.Result != ValidationResult.Valid)
                        {
                            ShowTaskValidationErrorMessage(validationResult);
                            return false;
                        }
                    }

                    ProfileManager.Instance.DeleteSchedule(item.Guid);
                }
            }

            return true;
        }
    }
}
