/*
 * Handles the main window's reactions to the transfer tab control, plus startup and profile
 * housekeeping that shares the same page and menu state. WireTransferTabEvents must run before any
 * tab event reaches these handlers. Two background watcher threads, kept in turnOffComputerThread
 * and closeApplicationThread, poll the UI thread until transfers finish and then offer a shutdown
 * or exit the process. The other handlers swap pages in MainCtrlGrd, refresh profileInfoPage and
 * the automated-transfer menus, send settings requests to the edit-profile or application-settings
 * dialogs, rename profiles, and restore the explorer lists and window placement from saved
 * settings.
 */
namespace ApplicationShell
{
    using DSUtilities;
    using DSUtilities.CustomMessageBox;
    using AFMUIControls.AutomatedTransfers.AutomatedTransferGroupScheduling;
    using AFMUIControls.ConnectionProfile;
    using AFMUIControls.ConnectionProfile.EditConnectionProfile;
    using AFMUIControls.ProfileExplorerControl;
    using AFMUIControls.ProfileInformationPage;
    using AFMUIControls.ProfileInformationPage.QuickConnect;
    using AFMUIControls.Settings;
    using AFMUIControls.SftpSettings;
    using AFMUIControls.TransferTabControl;
    using ApplicationServices;
    using DSErrorReporter;
    using DSRenderer;
    using FtpTransferCore.ClientSettings;
    using FtpTransferCore.FtpComponentContract;
    using AFMLicensor;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using AfmDatabaseLayer;
    using ApplicationServices.Model;
    using AFMUIControls;
    using TransferProfiles;
    using AFMUIControls.AutomatedTransfers;
    using System.ComponentModel;
    using System.Threading;

    internal sealed partial class MainWindow2 : Window
    {
        /// <summary>
        /// Subscribes each handler to the tab control. Calling this twice would subscribe every
        /// handler twice, so each would run twice per event.
        /// </summary>
        private void WireTransferTabEvents()
        {
            transferTabControl.SelectionChanged += this.HandleTabSelectionChanged;
            transferTabControl.TabItemRemoved += this.HandleLastTabRemoved;
            transferTabControl.ShowEditProfileForm += this.HandleShowEditProfileForm;
            transferTabControl.ShowSftpSettingsDialog += this.HandleShowSftpSettingsDialog;
            this.transferTabControl.ShowFtpServerSettingsPage += this.HandleShowFtpServerSettingsPage;
            transferTabControl.ShowProxySettingsDialog += this.HandleShowProxySettingsDialog;
            transferTabControl.ShowApplicationSettingsForm += this.HandleShowApplicationSettings;
            transferTabControl.TurnOffComputerRequested += this.HandleTurnOffComputerRequested;
            transferTabControl.CloseApplicationRequested += this.HandleCloseApplicationRequested;
            transferTabControl.UpdateLastConnectedDetailsRequested += this.HandleUpdateLastConnectedDetailsRequested;
            this.transferTabControl.AutomatedTransferStatusChanged += this.HandleAutomatedTransferStatusChanged;
        }

        #region TurnOffComputerAfterTransfers

        /// <summary>
        /// At most one turn-off watcher exists at a time. A request while the thread is alive is
        /// dropped, so the profile from the first request is the one checked.
        /// </summary>
        private void HandleTurnOffComputerRequested(object sender, ProfileInfoEventArgs e)
        {
            if (IsTurnOffComputerWatcherRunning())
            {
                return;
            }
            
            StartTurnOffComputerWatcher(e.ProfileGuid);
        }

        /// <summary>
        /// The field is null until the first watcher starts. Once that thread ends, IsAlive is
        /// false and a new request may start another watcher.
        /// </summary>
        private bool IsTurnOffComputerWatcherRunning()
        {
            return this.turnOffComputerThread != null && this.turnOffComputerThread.IsAlive; 
        }

        #region StartTurnOffComputerWatcher
        
        /// <summary>
        /// SetApartmentState has to be called before Start, so the STA setting is applied first. As
        /// a background thread, the watcher does not keep the process alive when the window closes.
        /// The lambda captures profileGuid for the whole wait.
        /// </summary>
        private void StartTurnOffComputerWatcher(string profileGuid)
        {
            this.turnOffComputerThread = new Thread(() => WaitForTransfersToTurnOffComputer(profileGuid))
            {
                Name = "Turn Off Computer After Transfer Start",
                IsBackground = true
            };
            turnOffComputerThread.SetApartmentState(ApartmentState.STA);
            this.turnOffComputerThread.Start();
        }

        /// <summary>
        /// Checks every 500 ms whether a transfer is still running. If the profile is deleted while
        /// it waits, the watcher ends without prompting. When transfers stop and the profile still
        /// exists, BringTransferToFront asks the user about shutting down. If the profile is gone
        /// by then, the watcher ends silently.
        /// </summary>
        private void WaitForTransfersToTurnOffComputer(string profileGuid)
        {
            while (TransferIsInProgress())
            {
                if (ProfileExists(profileGuid))
                {
                    Thread.Sleep(500);
                }
                else
                {
                    this.turnOffComputerThread.Abort();
                    return;
                }
            }

            if (ProfileExists(profileGuid))
            {
                BringTransferToFront(ProfileManager.Instance.GetProfile(profileGuid).Name);
                return;
            }

            this.turnOffComputerThread.Abort(); 
        }

        /// <summary>
        /// Dispatcher.Invoke blocks the watcher until the UI thread has evaluated
        /// IsTransferInProgress. Its object result is cast back to bool.
        /// </summary>
        private bool TransferIsInProgress()
        {
            return (bool)this.Dispatcher.Invoke(new Func<bool>(IsTransferInProgress));
        }

        /// <summary>
        /// A null from GetProfile is read as a deleted profile, and that ends both watchers.
        /// </summary>
        private static bool ProfileExists(string profileGuid)
        {
            return ProfileManager.Instance.GetProfile(profileGuid) != null;
        }

        /// <summary>
        /// On the watcher thread CheckAccess is false, so the method invokes itself on the UI
        /// thread and waits there until the dialog is closed. On the UI thread it raises the window
        /// and asks the user. It starts the shutdown helper with Global.SHUT_DOWN_ARGUMENTS only
        /// when the user confirms, then ends the turn-off watcher whatever the answer.
        /// </summary>
        private void BringTransferToFront(string profileName)
        {
            if (this.Dispatcher.CheckAccess())
            {
                ActivateWindow();
                if (ConfirmShutDownWithUser(profileName))
                {
                    Process.Start(Global.HANDLE_SHUT_DOWN_STARTED_TRANSFER_EXE_FILE_NAME, Global.SHUT_DOWN_ARGUMENTS);
                }

                this.Focus();
                this.turnOffComputerThread.Abort();
                return;
            }

            this.Dispatcher.Invoke(new Action(() => this.BringTransferToFront(profileName)));
        }

        /// <summary>
        /// Setting Topmost to true and then back to false lifts the window above others without
        /// leaving it pinned on top. RestoreIfMinimized runs in between.
        /// </summary>
        private void ActivateWindow()
        {
            Topmost = true;
            RestoreIfMinimized();
            Topmost = false;
        }

        /// <summary>
        /// The dialog is modal, owned by this window and kept off the taskbar. DialogResult is a
        /// nullable bool, so a dialog closed without a result counts as a refusal.
        /// </summary>
        private bool ConfirmShutDownWithUser(string profileName)
        {
            var confirmShutDown = new AutoFtpManager.ConfirmShutDownDialog(profileName)
            {
                ShowInTaskbar = false,
                Owner = this
            };
            confirmShutDown.ShowDialog();

            return confirmShutDown.DialogResult ?? false;
        }
        #endregion

        #endregion

        #region CloseApplicationOnTransferEnd

        /// <summary>
        /// A running turn-off watcher blocks close requests, and only one close watcher runs at a
        /// time. The reverse is not checked, so a turn-off request can still start while a close
        /// watcher is waiting.
        /// </summary>
        private void HandleCloseApplicationRequested(object sender, CloseApplicationInfoEventArgs e)
        {
            if (IsTurnOffComputerWatcherRunning() || IsCloseApplicationWatcherRunning())
            {
                return;
            }

            StartCloseApplicationWatcher(e.ProfileGuid);
        }

        private bool IsCloseApplicationWatcherRunning()
        {
            return this.closeApplicationThread != null && this.closeApplicationThread.IsAlive;
        }

        #region StartCloseApplicationWatcher

        /// <summary>
        /// Unlike the turn-off watcher, no apartment state is set. The thread runs in the
        /// background and captures profileGuid.
        /// </summary>
        private void StartCloseApplicationWatcher(string profileGuid)
        {
            this.closeApplicationThread = new Thread(() => WaitForTransfersToCloseApplication(profileGuid))
            {
                Name = "Close Application On Transfer End",
                IsBackground = true
            };
            closeApplicationThread.Start();
        }

        /// <summary>
        /// Polls every 500 ms. It gives up if a turn-off watcher has started since or the profile
        /// was deleted. Example: a close is requested, then a turn-off request arrives; on the next
        /// poll this watcher ends, and the turn-off watcher handles the end of transfers. When no
        /// transfer is left, the exit decision is made on the UI thread.
        /// </summary>
        private void WaitForTransfersToCloseApplication(string profileGuid)
        {
            while (TransferIsInProgress())
            {
                if (!IsTurnOffComputerWatcherRunning() && ProfileExists(profileGuid))
                {
                    Thread.Sleep(500);
                }
                else
                {
                    this.closeApplicationThread.Abort();
                    return;
                }
            }
            this.Dispatcher.Invoke(new Action(ExitApplicationIfAllowed));
        }

        /// <summary>
        /// Runs on the UI thread through Dispatcher.Invoke. When CanClose allows it,
        /// Environment.Exit(0) ends the process and does not return. Otherwise the close watcher
        /// that is waiting on this call is ended.
        /// </summary>
        private void ExitApplicationIfAllowed()
        {
            if (CanClose())
            {
                Environment.Exit(0);
                return;
            }
            
            this.closeApplicationThread.Abort();
        }
         
        #endregion

        #endregion

        /// <summary>
        /// BeginInvoke queues the refresh on the UI thread without blocking the thread that raised
        /// the event. The empty array supplies no extra arguments.
        /// </summary>
        private void HandleUpdateLastConnectedDetailsRequested(object sender, ProfileEventArgs e)
        {
            this.Dispatcher.BeginInvoke(new Action(()=>this.RefreshProfileInformation(e.ProfileGuid)), new object[]{});
        }

        /// <summary>
        /// Reloads the profile from ProfileManager so the page shows its current stored values,
        /// then updates the link text. This happens only when the page shows this profile or no
        /// profile at all.
        /// </summary>
        private void RefreshProfileInformation(string profileGuid)
        {
            if (IsShowingProfile(profileGuid))
            {
                this.profileInfoPage.TransferProfile = ProfileManager.Instance.GetProfile(profileGuid);
                UpdateProfileLinkText();
            }
        }

        /// <summary>
        /// An empty page counts as a match, so a refresh fills an empty info page with the given
        /// profile.
        /// </summary>
        private bool IsShowingProfile(string profileGuid)
        {
            return this.profileInfoPage.TransferProfile == null || this.profileInfoPage.TransferProfile.ProfileGuid == profileGuid;
        }

        /// <summary>
        /// Quick-connect profiles have their own link text. Any other profile type goes down the
        /// automated-transfer path.
        /// </summary>
        private void UpdateProfileLinkText()
        {
            if (this.profileInfoPage.TransferProfile is QuickConnectProfile)
            {
                this.profileInfoPage.UpdateQuickConnectProfileLinkText();
                return;
            }
            UpdateAutomatedTransferLinkText();
        }

        /// <summary>
        /// The link text depends on whether the profile has an automated tab that is currently
        /// processing. If no such tab exists, the profile counts as not processing.
        /// </summary>
        private void UpdateAutomatedTransferLinkText()
        {
            string profileGuid = this.profileInfoPage.TransferProfile.ProfileGuid;
            AutomatedTransferTabItem automatedTab = FindAutomatedTabFor(profileGuid);
            this.profileInfoPage.UpdateAutomatedTranferLinkText(IsTransferProcessing(automatedTab));
        }

        /// <summary>
        /// A null tab counts as not processing, so callers do not need their own null check.
        /// </summary>
        private static bool IsTransferProcessing(TransferTabItem tabItem)
        {
            return tabItem != null && tabItem.IsProcessing();
        }

        /// <summary>
        /// The menus only reflect the selected profile, so status changes for other profiles are
        /// ignored. Dispatcher.Invoke moves the update onto the UI thread whichever thread raised
        /// the event.
        /// </summary>
        private void HandleAutomatedTransferStatusChanged(object sender, AutomatedTransferStatusChangedEventArgs e)
        {
            if (e.ProfileGuid == ProfileManager.Instance.SelectedProfileGuid)
            {
                this.Dispatcher.Invoke(new Action(() => this.RefreshAutomatedTransferMenus(e.ProfileGuid)));
            }
        }

        /// <summary>
        /// The main menu and the explorer's context menu are set from the same isProcessing value,
        /// so the two always agree.
        /// </summary>
        private void RefreshAutomatedTransferMenus(string profileGuid)
        {
            AutomatedTransferTabItem automatedTab = FindAutomatedTabFor(profileGuid);
            bool isProcessing = IsTransferProcessing(automatedTab);
            SetAutomatedTransferMenuVisibility(isProcessing);
            ProfileExplorerCtrl.UpdateAutomatedTransferCmnuItems(isProcessing);
        }

        /// <summary>
        /// Exactly one of Start and Stop is visible: Stop while processing, Start otherwise.
        /// </summary>
        private void SetAutomatedTransferMenuVisibility(bool isProcessing)
        {
            if (isProcessing)
            {
                StartAutomatedTransferMnu.Visibility = Visibility.Collapsed;
                StopAutomatedTransferMnu.Visibility = Visibility.Visible;
                return;
            }
            StopAutomatedTransferMnu.Visibility = Visibility.Collapsed;
            StartAutomatedTransferMnu.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Ignores selections that are not a TabItemEx, such as null when no tab is selected.
        /// Otherwise it selects the tab's profile in the explorer without moving keyboard focus,
        /// takes the info page out of the grid and enables the profile-info menus.
        /// </summary>
        private void HandleTabSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var selectedTab = this.transferTabControl.SelectedItem as TabItemEx;
            if (selectedTab == null)
            {
                return;
            }
            ProfileExplorerCtrl.SelectItemWithoutGivingFocus(selectedTab.ProfileGuid);
            MainCtrlGrd.Children.Remove(this.profileInfoPage);
            EnableProfileInfoMenus();
        }

        /// <summary>
        /// Acts only when the last tab is gone and at least one profile remains. It then shows the
        /// selected profile's page and puts focus back on the explorer.
        /// </summary>
        private void HandleLastTabRemoved(object sender, EventArgs e)
        {
            if (this.transferTabControl.TabCount > 0 || !HasTransferProfiles())
            {
                return;
            }
            ShowSelectedProfile();
            ProfileExplorerCtrl.SetFocusToSelectedProfile();
        }

        private static bool HasTransferProfiles()
        {
            return ProfileManager.Instance.TransferProfiles.Any();
        }

        private void HandleShowEditProfileForm(object sender, ProfileInfoEventArgs e)
        {
            this.ShowEditProfileDialog(e.ProfileGuid, PageToShow.General);
        }

        /// <summary>
        /// The pane location from the event picks which side's file-transfer settings open. The
        /// profile is always the selected one, not one carried by the event.
        /// </summary>
        private void HandleShowSftpSettingsDialog(object sender, ShowSftpSettingsDialogEventArgs e)
        {
            this.ShowEditProfileDialog(ProfileManager.Instance.SelectedProfileGuid, PageToShow.FileTransferSettings, e.FileExplorerLocation);
        }

        private void HandleShowFtpServerSettingsPage(object sender, EventArgs e)
        {
            this.ShowEditProfileDialog(ProfileManager.Instance.SelectedProfileGuid, PageToShow.TransferToFTPServerSettings, FileExplorerLocation.None);
        }

        private void HandleShowApplicationSettings(object sender, EventArgs e)
        {
            // Opens application settings on the file-size tab.
            this.ShowApplicationSettings(ApplicationSettingsTab.FileSize);
        }

        /// <summary>
        /// LocalDirectory uses the left pane's connection settings, and every other location uses
        /// the right pane's. Example: if the right pane's settings use the application's proxy,
        /// application settings open on the proxy tab; otherwise the profile's own proxy page opens
        /// for that pane.
        /// </summary>
        private void HandleShowProxySettingsDialog(object sender, ShowProxySettingsDialogEventArgs e)
        {
            var selectedProfile = ProfileManager.Instance.GetSelectedProfile();
            IFtpConnectionSettings selectedFtpConnectionSettings = e.FileExplorerLocation == FileExplorerLocation.LocalDirectory ? selectedProfile.LeftFileManagerSettings.FtpConnectionSettings : selectedProfile.RightFileManagerSettings.FtpConnectionSettings;
            
            if(selectedFtpConnectionSettings.UseApplicationsProxySettings)
            {
                this.ShowApplicationSettings(ApplicationSettingsTab.ProxyServer);
                return;
            }
            this.ShowEditProfileDialog(ProfileManager.Instance.SelectedProfileGuid, PageToShow.ProxyServerSettings, e.FileExplorerLocation);
        }

        /// <summary>
        /// Compares the proposed settings' language with the one currently stored by
        /// ApplicationSettingsManager.
        /// </summary>
        private static bool IsLanguageChanged(IApplicationSettings appSettings)
        {
            return appSettings.Language != ApplicationSettingsManager.Instance.ApplicationSettings.Language;
        }

        private static void ShowLanguageChangeRestartMessage()
        {
            string message = StringResources.Strings.AutoFTPManagerNeedsToBeRestartedForTheLanguageChangeToTakeEffect;
            string messageTitle = StringResources.Strings.LanguageChanged;
            new OkMsgBox(message, messageTitle, System.Windows.Forms.MessageBoxIcon.Information).ShowDialog();
        }

        /// <summary>
        /// Finds the profile by its old name first. An unchanged or blank new name ends the rename.
        /// If the new name is taken, a unique variant is worked out, and if that falls back to the
        /// old name nothing changes. The order is: update the stored profile, then the open tab,
        /// then the info page, then the explorer entry, all keyed by the guid.
        /// </summary>
        private void HandleRenamedProfileRequested(object sender, RenamedProfileRequestedEventArgs e)
        {
            var oldProfileGuid = GetProfileGuidByName(e.OldName);

            if (e.OldName.Equals(e.NewName) || string.IsNullOrWhiteSpace(e.NewName))
            {
                return;
            }

            var newName = ProfileNameExists(e.NewName) ? GetUniqueNameForRename(oldProfileGuid, e.NewName) : e.NewName;
            
            if (newName.Equals(e.OldName))
            {
                return;
            }

            RenameProfile(oldProfileGuid, newName);
            RenameOpenTab(oldProfileGuid, newName);
            this.RefreshProfileInformation(oldProfileGuid);
            this.ProfileExplorerCtrl.UpdateProfileName(oldProfileGuid, newName);
        }

        /// <summary>
        /// Returns the first profile whose name matches exactly. string.Equals(string) is ordinal
        /// and case-sensitive.
        /// </summary>
        private static string GetProfileGuidByName(string oldName)
        {
            var profile = ProfileManager.Instance.TransferProfiles.FirstOrDefault(x => x.Name.Equals(oldName));
            return profile.ProfileGuid;
        }

        /// <summary>
        /// A unique form of the requested name is accepted while it is 221 characters or fewer.
        /// Example: 221 characters are kept, but 222 fall back to the profile's existing name from
        /// GetDefaultProfileName, made unique only if another profile already uses it. A fallback
        /// equal to the old name makes the caller skip the rename.
        /// </summary>
        private static string GetUniqueNameForRename(string oldProfileGuid, string newName)
        {
            var uniqueName = MakeUniqueProfileName(newName);
            if (uniqueName.Length <= 221)
            {
                return uniqueName;
            }

            var oldProfileName = GetExistingProfileName(oldProfileGuid);
            return ProfileNameExists(oldProfileName) ? MakeUniqueProfileName(oldProfileName) : oldProfileName;
        }

        private static string GetExistingProfileName(string profileGuid)
        {
            var profile = ProfileManager.Instance.GetProfile(profileGuid);
            return GetDefaultProfileName(profile);
        }

        private static bool ProfileNameExists(string profileName)
        {
            return ProfileManager.Instance.ProfileWithSameNameAlreadyExists(profileName);
        }

        private static string MakeUniqueProfileName(string profileName)
        {
            return ProfileManager.Instance.GetUniqueProfileName(profileName);
        }

        /// <summary>
        /// Changes the name on the stored profile object and then saves it through UpdateProfile.
        /// </summary>
        private static void RenameProfile(string oldProfileGuid, string uniqueName)
        {
            var oldProfile = ProfileManager.Instance.GetProfile(oldProfileGuid);
            oldProfile.Name = uniqueName;
            ProfileManager.Instance.UpdateProfile(oldProfile);
        }

        /// <summary>
        /// A tab is renamed only when one is open for the profile.
        /// </summary>
        private void RenameOpenTab(string oldProfileGuid, string uniqueName)
        {
            if (transferTabControl.IsAnyTabOpenFor(oldProfileGuid))
            {
                transferTabControl.RenameTab(oldProfileGuid, uniqueName);
            }
        }

        /// <summary>
        /// Changes that leave the license unactivated are ignored. On activation, ProfileManager is
        /// flagged, product services are initialized and the error reporter's registration is
        /// updated. Only after that flag is set are hidden profiles restored.
        /// </summary>
        private void HandleLicenseChanged(object sender, PropertyChangedEventArgs e)
        {
            if (!IsLicenseActivated())
            {
                return;
            }

            ProfileManager.Instance.IsLicenseActivated = true;
            InitializeProductServices();
            ApplicationErrorReporter.GetInstance().IsRegistered = IsLicenseActivated();

            ProfileManager.Instance.TryRestoreHiddenProfiles();
        }

        /// <summary>
        /// The info page gets its profile and link text first, then a top margin of 26. Every main
        /// page is removed before the info page is added, because WPF throws when an element that
        /// is already a child of the grid is added again.
        /// </summary>
        private void ShowProfileInformation(ITransferProfile profile)
        {
            this.profileInfoPage.TransferProfile = profile;
            this.UpdateProfileLinkText();
            this.profileInfoPage.Margin = new Thickness(0, 26, 0, 0);
            HideAllMainPages();
            ShowProfileInfoPage();
        }

        private void HideAllMainPages()
        {
            MainCtrlGrd.Children.Remove(this.startupPage);
            MainCtrlGrd.Children.Remove(this.transferTabControl);
            MainCtrlGrd.Children.Remove(this.profileInfoPage);
            MainCtrlGrd.Children.Remove(this.scheduleOverviewPage);
        }

        private void ShowProfileInfoPage()
        {
            MainCtrlGrd.Children.Add(this.profileInfoPage);
        }
        
        /// <summary>
        /// Sets the overview page's margin to 24 while any tab is open and to 0 otherwise, then
        /// selects the schedule by id. The page is added only if it is not already a child of the
        /// grid, so repeated calls do not add it twice.
        /// </summary>
        private void ShowSchedule(string id)
        {
            MainCtrlGrd.Children.Remove(this.profileInfoPage);

            this.scheduleOverviewPage.WindowMargin = this.transferTabControl.Items.Count > 0 ? 24 : 0;

            this.scheduleOverviewPage.SelectSchedule(id);

            if (!MainCtrlGrd.Children.Contains(this.scheduleOverviewPage))
            {
                MainCtrlGrd.Children.Add(this.scheduleOverviewPage);
            }
        }

        /// <summary>
        /// Each chained assignment sets the explorer flag to false and then the menu's IsEnabled to
        /// that same false.
        /// </summary>
        private void DisableProfileInfoMenus()
        {
            ProfileInfoMnu.IsEnabled = ProfileExplorerCtrl.IsQuickConnectProfileInfoCmnuEnabled = false;
            ProfileInfoMnu.IsEnabled = ProfileExplorerCtrl.IsAutomatedProfileInfoCmnuEnabled = false;
        }

        /// <summary>
        /// Sorting flags load first, then the quick-connect list, then the automated list.
        /// </summary>
        private void LoadProfileExplorerState()
        {
            LoadSortingSettings();
            LoadQuickConnectProfiles();
            LoadAutomatedProfiles();
        }

        #region LoadSortingSettings

        /// <summary>
        /// Each sorting flag is nullable. A saved null leaves the explorer's current setting in
        /// place.
        /// </summary>
        private void LoadSortingSettings()
        {
            AfmDatabaseLayer.ProfileExplorerControlState profileExplorerControlState = AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState;
            if (profileExplorerControlState.IsQuickConnectLvwSortingEnabled.HasValue)
            {
               ProfileExplorerCtrl.IsQuickConnectLvwSortingEnabled = profileExplorerControlState.IsQuickConnectLvwSortingEnabled.Value;
            }

            if(profileExplorerControlState.IsAutomatedLvwSortingEnabled.HasValue)
            {
                ProfileExplorerCtrl.IsAutomatedLvwSortingEnabled = profileExplorerControlState.IsAutomatedLvwSortingEnabled.Value;
            }

            if (profileExplorerControlState.IsScheduleLvwSortingEnabled.HasValue)
            {
                ProfileExplorerCtrl.IsScheduleLvwSortingEnabled = profileExplorerControlState.IsScheduleLvwSortingEnabled.Value;
            }
        }
        #endregion

        #region Sort LstView

        /// <summary>
        /// The saved sequence is a list of profile guids. When it is null or empty, every
        /// quick-connect profile is added in store order; otherwise the saved order is used.
        /// </summary>
        private void LoadQuickConnectProfiles()
        {
            List<string> customQuickConnectLvwOrder = AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings.QuickConnectProfileSequence;
            AddQuickConnectProfiles(IsEmptySequence(customQuickConnectLvwOrder) ? GetAllQuickConnectProfiles() : GetProfilesBySequence(customQuickConnectLvwOrder));
        }
        
        private static bool IsEmptySequence(ICollection customOrder)
        {
            return customOrder == null || customOrder.Count == 0;
        }

        /// <summary>
        /// Guids with no matching profile are skipped, and a guid listed twice is returned twice.
        /// Profiles missing from the sequence are not returned at all.
        /// </summary>
        private static IEnumerable<ITransferProfile> GetProfilesBySequence(List<string> customQuickConnectLvwOrder)
        {
            var transferProfiles = new List<ITransferProfile>();
            foreach (string profileGuid in customQuickConnectLvwOrder)
            {
                var profile = ProfileManager.Instance.GetProfile(profileGuid);
                if (profile != null)
                {
                    transferProfiles.Add(profile);
                }
            }
            return transferProfiles;
        }

        private void AddQuickConnectProfiles(IEnumerable<ITransferProfile> transferProfiles)
        {
            foreach (ITransferProfile transferProfile in transferProfiles)
            {
                ProfileExplorerCtrl.AddQuickConnectProfile(transferProfile.ProfileGuid, transferProfile.Name);
            }
        }

        /// <summary>
        /// Where is lazy, so the filter by IsQuickConnectProfile runs as AddQuickConnectProfiles
        /// iterates the result.
        /// </summary>
        private static IEnumerable<ITransferProfile> GetAllQuickConnectProfiles()
        {
            return ProfileManager.Instance.TransferProfiles.Where(IsQuickConnectProfile);
        }

        /// <summary>
        /// Follows the same rule as the quick-connect list: a null or empty saved sequence means
        /// all automated profiles in store order.
        /// </summary>
        private void LoadAutomatedProfiles()
        {
            List<string> customAutomatedLvwOrder = AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings.AutomatedProfileSequence;
            AddAutomatedTransferProfiles(IsEmptySequence(customAutomatedLvwOrder) ? GetAllAutomatedProfiles() : GetProfilesBySequence(customAutomatedLvwOrder));
        }

        private void AddAutomatedTransferProfiles(IEnumerable<ITransferProfile> profiles)
        {
            foreach (ITransferProfile automatedProfile in profiles)
            {
                ProfileExplorerCtrl.AddAutomatedProfile(automatedProfile.ProfileGuid, automatedProfile.Name);
            }
        }

        private static IEnumerable<ITransferProfile> GetAllAutomatedProfiles()
        {
            return ProfileManager.Instance.TransferProfiles.Where(IsAutomatedTransferProfile);
        }

        #endregion AdjustSortingLstViewRows
        #region configure windows position and size

        /// <summary>
        /// The window state is applied first, then the saved position and size from the stored
        /// application state.
        /// </summary>
        private void RestoreWindowPlacement()
        {
            IApplicationState appState = ApplicationSettingsManager.Instance.ApplicationSettings.ApplicationState;

            this.WindowState = GetRestoredWindowState(appState);
            this.Left = appState.MainWindowLocation.X;
            this.Top = appState.MainWindowLocation.Y;
            this.Width = appState.MainWindowSize.Width;
            this.Height = appState.MainWindowSize.Height;
        }

        /// <summary>
        /// Example: a saved Normal or Maximized state is returned unchanged, while a saved
        /// Minimized state is replaced by Maximized.
        /// </summary>
        private static WindowState GetRestoredWindowState(IApplicationState appState)
        {
            // ignore the minimize state for next appstart state
            return !(appState.MainWindowState == WindowState.Minimized) ? appState.MainWindowState : WindowState.Maximized;
        }
        #endregion
    }
}
