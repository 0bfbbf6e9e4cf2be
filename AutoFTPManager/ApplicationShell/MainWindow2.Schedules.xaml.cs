/*
 * Connects the main window to schedule and automated-transfer events from the profile explorer,
 * the schedule overview page, the profile manager and the automated transfer hub. Enabling,
 * disabling and editing a schedule work on a copy: the copy keeps the old schedule's guid, last
 * run time, status and report, and then replaces the old schedule in its reloaded profile before
 * the profile and the Windows Task Scheduler are updated. Run requests from the hub are moved onto
 * the UI thread and handled under scheduleLock. Each run request opens, resumes or reopens the
 * profile's automated tab, or marks the schedule Missed. The shared fields
 * automatedTransferProfile and hasLocalFileManager are set before the add or edit schedule dialog
 * opens, and OnConfigureActionsRequested reads them while that dialog is open.
 */
using System;
using System.Linq;
using System.Threading;
using AFMUIControls.AutomatedTransfers;
using AFMUIControls.ConnectionProfile;
using AFMUIControls.ConnectionProfile.BeforeAfterTransferActions;
using AFMUIControls.ConnectionProfile.Schedule;
using AFMUIControls.ProfileExplorerControl;
using AFMUIControls.ScheduleOverview;
using AFMUIControls.TransferTabControl;
using AfmDatabaseLayer;
using Automation;
using AutoFtpManager;
using AutoFtpManager.StringResources;
using Configuration;
using DSUtilities.CustomMessageBox;
using FtpTransferCore.ClientSettings;
using TransferProfiles;
using TransferProfiles.Schedules;
using Forms = System.Windows.Forms;

namespace ApplicationShell
{
    internal sealed partial class MainWindow2
    {
        /// <summary>
        /// Subscribes every handler in this window to its event source. C# events keep each
        /// subscription, so a second call would make each handler run twice per event.
        /// </summary>
        private void WireUpEvents()
        {
            ProfileExplorerCtrl.AddNewConnectionProfileRequested += OnAddNewConnectionProfileRequested;
            ProfileExplorerCtrl.OpenFileManagerRequested += OnOpenFileManagerRequested;
            ProfileExplorerCtrl.StartAutomatedTransferRequested += OnStartAutomatedTransferRequested;
            ProfileExplorerCtrl.StopAutomatedTransferRequested += OnStopAutomatedTransferRequested;
            ProfileExplorerCtrl.DeleteProfileRequested += OnDeleteProfileRequested;
            ProfileExplorerCtrl.SelectedProfileChanged += OnSelectedProfileChanged;
            ProfileExplorerCtrl.DuplicateProfileRequested += OnDuplicateProfileRequested;
            ProfileExplorerCtrl.EditProfileRequested += OnEditProfileRequested;
            ProfileExplorerCtrl.RenameProfileRequested += HandleRenamedProfileRequested;
            ProfileExplorerCtrl.ShowProfileInfoRequested += OnShowProfileInfoRequested;

            // Schedule related
            ProfileExplorerCtrl.DeleteScheduleRequested += OnDeleteScheduleFromExplorer;
            ProfileExplorerCtrl.EditScheduleRequested += OnEditScheduleFromExplorer;
            ProfileExplorerCtrl.EnableDisableScheduleRequested += OnEnableDisableScheduleFromExplorer;

            ProfileExplorerCtrl.CreateScheduleRequested += OnCreateScheduleRequested;
            ProfileExplorerCtrl.AddAutomatedTransferRulesRequested += OnAddAutomatedTransferRulesRequested;
            ProfileExplorerCtrl.ConfigureScheduleRequested += OnConfigureScheduleRequested;

            // These profile manager events keep the explorer, overview page and folder watchers in
            // step with profiles and schedules as the manager reports them added, deleted or
            // updated.
            ProfileManager.Instance.ProfileAdded += OnProfileCreated;
            ProfileManager.Instance.ProfileDeleted += OnProfileManagerProfileDeleted;

            ProfileManager.Instance.ScheduleDeleted += OnProfileManagerScheduleDeleted;
            ProfileManager.Instance.ScheduleAdded += OnScheduleAdded;
            ProfileManager.Instance.ScheduleUpdated += OnScheduleUpdated;

            WireTransferTabEvents();

            profileInfoPage.LinkClicked += OnProfileInfoLinkClicked;
            profileInfoPage.ShowScheduleOverviewPageRequested += OnShowScheduleOverviewRequested;

            startupPage.AddNewConnectionProfileRequested += OnStartupPageAddNewConnectionProfileRequested;
            startupPage.ImportProfilesRequested += OnStartupPageImportProfilesRequested;
            startupPage.OpenApplicationSettingsRequested += OnStartupPageOpenApplicationSettingsRequested;
            startupPage.ViewUserGuideRequested += OnStartupPageViewUserGuideRequested;

            appearanceMonitor.SystemColorChanged += OnSystemColorChanged;
            ApplicationSettingsManager.Instance.ApplicationSettingsUpdated += OnApplicationSettingsUpdated;
            ApplicationSettingsWatcher.Instance.PropertyChanged += HandleLicenseChanged;
            // This handler can be raised off the UI thread. OnRunAutomatedTransferRequested checks
            // Dispatcher.CheckAccess and re-posts itself, so both cases are handled.
            AutomatedTransferHub.AddRunAutomatedTransferRequestedHandler(OnRunAutomatedTransferRequested);

            scheduleOverviewPage.SelectedScheduleChanged += OnScheduleSelectionChanged;
            scheduleOverviewPage.DeleteScheduleRequested += OnDeleteScheduleRequested;
            scheduleOverviewPage.EnableDisableScheduleRequested += OnEnableDisableScheduleRequested;
            scheduleOverviewPage.EditScheduleRequested += OnEditScheduleRequested;
            scheduleOverviewPage.ViewScheduleReportRequested += OnViewScheduleReportRequested;
        }

        private void OnSystemColorChanged(object sender, EventArgs e)
        {
            ApplyTheme();
        }

        private void OnConfigureScheduleRequested(object sender, EventArgs e)
        {
            // Opens the profile editor on its Schedules page for whatever guid is currently
            // selected in the profile manager.
            ShowConfigureScheduleWindow(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid, EditConnectionProfile.PageToShow.Schedules);
        }

        private void OnScheduleSelectionChanged(object sender, ScheduleInfoEventArgs e)
        {
            // Acts only while the overview page is a child of MainCtrlGrd. It also returns when
            // the guid is already the selection, which avoids re-selecting the same item.
            if (!MainCtrlGrd.Children.Contains(scheduleOverviewPage) || e.ScheduleGuid.Equals(ProfileManager.Instance.SelectedProfileGuid))
            {
                return;
            }

            // SelectedProfileGuid holds a schedule guid here, so the selection can point at either
            // a profile or a schedule. SelectItemWithoutGivingFocus leaves keyboard focus on the
            // overview page.
            ProfileManager.Instance.SelectedProfileGuid = e.ScheduleGuid;
            ProfileExplorerCtrl.SelectItemWithoutGivingFocus(e.ScheduleGuid);

            // Both menus are refreshed after the selection moves so that they offer Disable for an
            // enabled schedule and Enable for a disabled one.
            UpdateEnableDisableMenuHeader();
            RefreshEnableDisableContextMenu();
        }

        private void UpdateEnableDisableMenuHeader()
        {
            var selectedSchedule = ProfileManager.Instance.GetSelectedSchedule();
            // GetSelectedSchedule returns null when the selection is not a schedule, for example a
            // profile. In that case the header keeps its previous text.
            if (selectedSchedule == null)
            {
                return;
            }

            // IsToPerformAutomatedTransfer set to true means the schedule is enabled, so the menu
            // offers DisableSchedule; when it is false, the menu offers EnableSchedule.
            EnableDisableScheduleMnu.Header = selectedSchedule.IsToPerformAutomatedTransfer ? Strings.DisableSchedule : Strings.EnableSchedule;
        }

        private void RefreshEnableDisableContextMenu()
        {
            var selectedSchedule = ProfileManager.Instance.GetSelectedSchedule();
            if (selectedSchedule == null)
            {
                return;
            }

            ProfileExplorerCtrl.UpdateEnableDisableContextMenuItemHeader(selectedSchedule);
        }

        private void OnDeleteScheduleRequested(object sender, EventArgs e)
        {
            DeleteSchedule(ProfileManager.Instance.GetSelectedSchedule());
        }

        private static void OnEnableDisableScheduleRequested(object sender, EventArgs e)
        {
            ToggleScheduleEnabled(ProfileManager.Instance.GetSelectedSchedule());
        }

        /// <summary>
        /// Returns false only when a Windows Task Scheduler schedule fails the tasks directory
        /// check while the scheduler is enabled. Every other schedule is flipped, replaced and
        /// persisted, and the method returns true.
        /// </summary>
        private static bool ToggleScheduleEnabled(ITransferSchedule schedule)
        {
            if (schedule is WindowsTaskSchedule && ProfileManager.Instance.IsWindowsTaskSchedulerDisabled() == false)
            {
                var validationResult = ProfileManager.Instance.ValidateTasksDir();
                if (validationResult.Result != Scheduler.ValidationResult.Success)
                {
                    ShowScheduleAccessDenied(validationResult);                    
                    return false;
                }
            }

            // The flag is flipped on a clone, so the stored schedule stays untouched and can still
            // be passed to ReplaceScheduleInProfile as the one to remove.
            var editedSchedule = (ITransferSchedule)schedule.Clone();
            editedSchedule.IsToPerformAutomatedTransfer = !schedule.IsToPerformAutomatedTransfer;

            // Without this step, the clone would lose the original's identity and run history.
            // With it, a toggled schedule keeps its guid, last runtime, last status and report.
            CopyScheduleState(schedule, editedSchedule);
            ReplaceScheduleInProfile(schedule, editedSchedule);
            return true;
        }

        private static void ShowScheduleAccessDenied(Scheduler.ScheduleValidationResult validationResult)
        {
            var lineChar = Environment.NewLine;
            // Builds three lines: the cannot-edit text, the access-denied text, and the path that
            // failed validation.
            var message = String.Format(Strings.UnableToEditSchedule + lineChar + Strings.AccessDeniedOnFollowingPath + lineChar + validationResult.Path);
            ShowErrorMessage(message, Strings.ScheduleModificationFailed);
        }

        private static void ShowErrorMessage(string message, string title)
        {
            var okMsgBox = new OkMsgBox(message, title, Forms.MessageBoxIcon.Warning);
            okMsgBox.ShowDialog();
        }
                
        /// <summary>
        /// Copies the identity and run history that the dialogs and Clone do not carry over. It
        /// must run before ReplaceScheduleInProfile so that the new schedule is stored with the old
        /// guid.
        /// </summary>
        private static void CopyScheduleState(ITransferSchedule oldSchedule, ITransferSchedule newSchedule)
        {
            newSchedule.Guid = oldSchedule.Guid;
            newSchedule.LastRuntime = oldSchedule.LastRuntime;
            newSchedule.LastRunStatusEnum = oldSchedule.LastRunStatusEnum;
            newSchedule.Report = oldSchedule.Report;
        }

        private static void ReplaceScheduleInProfile(ITransferSchedule oldSchedule, ITransferSchedule newSchedule)
        {
            // The profile is reloaded through the old schedule's ProfileGuid. The swap therefore
            // happens on the profile the manager returns, not on a copy held by this window.
            var profile = LoadAutomatedProfile(oldSchedule.ProfileGuid);
            profile.RemoveSchedule(oldSchedule);
            profile.AddSchedule(newSchedule);

            // The Task Scheduler entry is updated before the profile is written.
            AfmDatabaseLayer.ProfileManager.Instance.UpdateToWindowsTaskScheduler(newSchedule);
            AfmDatabaseLayer.ProfileManager.Instance.UpdateProfile(profile);
        }

        private void OnEditScheduleRequested(object sender, EventArgs e)
        {
            EditSelectedSchedule();
        }

        /// <summary>
        /// Checks task directory access, shows the edit dialog, and stops if the dialog was
        /// cancelled or the critical settings are unchanged. Otherwise it carries the state over
        /// and replaces the schedule.
        /// </summary>
        private void EditSelectedSchedule()
        {
            var selectedSchedule = ProfileManager.Instance.GetSelectedSchedule();

            // Schedules with windows Task Schedular are updated when Disable/Enabled.
            // Editing also requires Task Directory to be present.
            if (selectedSchedule is WindowsTaskSchedule 
                && ProfileManager.Instance.IsWindowsTaskSchedulerDisabled() == false)
            {
                var validationResult = ProfileManager.Instance.ValidateTasksDir();
                if (validationResult.Result != Scheduler.ValidationResult.Success)
                {
                    ShowScheduleAccessDenied(validationResult);                    
                    return;
                }
            }
            
            var editScheduleWindow = ShowEditScheduleWindow(selectedSchedule);

            // DialogResult is a nullable bool. It is null when the window closed without a result
            // and false when the edit was cancelled, and only true goes on.
            if (editScheduleWindow.DialogResult == null || !editScheduleWindow.DialogResult.GetValueOrDefault())
            {
                return;
            }
            var schedule = editScheduleWindow.GetSchedule();

            // When AreCriticalSettingsEqual reports no change, nothing is replaced, so neither the
            // Task Scheduler nor the profile is written.
            if (selectedSchedule.AreCriticalSettingsEqual(schedule))
            {
                 return;
            }
           
            CopyScheduleState(selectedSchedule, schedule);
            ReplaceScheduleInProfile(selectedSchedule, schedule);
        }

        /// <summary>
        /// Sets the shared fields before the modal dialog opens, because
        /// OnConfigureActionsRequested reads automatedTransferProfile while the dialog is showing.
        /// hasLocalFileManager is true when either the left or the right side uses
        /// LocalClientSettings.
        /// </summary>
        private EditScheduleWindow ShowEditScheduleWindow(ITransferSchedule transferSchedule)
        {
            automatedTransferProfile = LoadAutomatedProfile(transferSchedule.ProfileGuid);
            hasLocalFileManager = automatedTransferProfile.LeftFileManagerSettings is LocalClientSettings ||
                                              automatedTransferProfile.RightFileManagerSettings is LocalClientSettings;
            var isAnyActionToPerform = automatedTransferProfile.IsAnyActionToPerform();

            var editScheduleWindow = new EditScheduleWindow(transferSchedule, GetAllNotSelectedSchedules(), 
                isAnyActionToPerform, hasLocalFileManager)
                {
                    Owner = this
                };
            // The handler is attached only for the duration of the modal ShowDialog call and
            // detached right after it returns.
            editScheduleWindow.DeleteActionsToPerformRequested += OnConfigureActionsRequested;

            editScheduleWindow.ShowDialog();

            editScheduleWindow.DeleteActionsToPerformRequested -= OnConfigureActionsRequested;

            return editScheduleWindow;
        }

        /// <summary>
        /// Lets the user edit the shared profile's ActionsToPerform in a modal form, then reports
        /// back whether any actions remain. For example, deleting every action sets
        /// IsAnyActionsToPerform to false.
        /// </summary>
        private void OnConfigureActionsRequested(object sender, DeleteActionsToPerformEventArgs e)
        {
            var configureActionsForm = new ConfigureActionsForm(automatedTransferProfile.ActionsToPerform);
            configureActionsForm.ShowDialog();
            e.IsAnyActionsToPerform = automatedTransferProfile.ActionsToPerform.Any();
        }

        private static AutomatedTransferProfile LoadAutomatedProfile(string guid)
        {
            // The cast throws InvalidCastException when the guid belongs to a profile that is not
            // an AutomatedTransferProfile.
            return (AutomatedTransferProfile)ProfileManager.Instance.GetProfile(guid);
        }

        private static void OnViewScheduleReportRequested(object sender, EventArgs e)
        {
            var schedule = ProfileManager.Instance.GetSelectedSchedule();
            // Opens the report stored on the selected schedule under that schedule's guid.
            TransferReportHelper.OpenTransferReport(schedule.Guid, schedule.Report);
        }

        private void OnEditScheduleFromExplorer(object sender, EventArgs e)
        {
            EditSelectedSchedule();
        }

        private static void OnEnableDisableScheduleFromExplorer(object sender, EventArgs e)
        {
            ToggleScheduleEnabled(ProfileManager.Instance.GetSelectedSchedule());
        }

        private void OnRunAutomatedTransferRequested(object sender, RunAutomatedTransferRequestedEventArgs e)
        {
            // While IsAutoRunDisabled is set, run requests are dropped rather than queued.
            if (IsAutoRunDisabled)
            {
                return;
            }

            if (!Dispatcher.CheckAccess())
            {
                // BeginInvoke posts the same call to the UI thread and returns at once. The posted
                // call then passes CheckAccess and carries on below.
                Dispatcher.BeginInvoke(new Action(() => OnRunAutomatedTransferRequested(sender, e)));
                return;
            }

            // Setting Topmost to true and then back to false brings the window to the front
            // without leaving it pinned above other windows.
            Topmost = true;
            RestoreIfMinimized();
            Topmost = false;

            object lockObject = null;

            bool lockTaken = false;
            try
            {
                // With the ref lockTaken overload, lockTaken becomes true only if the lock was
                // acquired, so the finally block releases scheduleLock only when it is held.
                // lockObject keeps the object that was locked for Monitor.Exit.
                Monitor.Enter(lockObject = scheduleLock, ref lockTaken);

                HandleScheduledTransferStart(e.ProfileGuid, e.ScheduleGuid);

                var schedule = ProfileManager.Instance.GetSchedule(e.ScheduleGuid);
                // The schedule is stamped with local time after the start has been handled,
                // whichever branch was taken.
                schedule.LastRuntime = DateTime.Now;
            }
            finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(lockObject);
                }
            }
        }

        /// <summary>
        /// Picks one of four outcomes. With no tab, it sets the status and opens a tab. With a busy
        /// tab, it marks the schedule Missed unless the tab is already triggered for it. With a
        /// manually stopped tab, it resumes. With an idle tab, it closes the tab and reopens it.
        /// </summary>
        private void HandleScheduledTransferStart(string profileGuid, string scheduleGuid)
        {
            var existingTab = FindAutomatedTabFor(profileGuid);
            if (existingTab == null)
            {
                var schedule = ProfileManager.Instance.GetSchedule(scheduleGuid);
                // When autoExitWhenIdle is set, Success is recorded up front; otherwise the status
                // is Started.
                schedule.LastRunStatusEnum = autoExitWhenIdle ? LastRunStatus.Success : LastRunStatus.Started;

                AddAutomatedTransferTab(profileGuid);                
                return;
            }

            if (existingTab.IsProcessing())
            {
                if (!existingTab.IsAutomatedTransferTriggeredFor(scheduleGuid))
                {
                    MarkScheduleAsTriggered(profileGuid, scheduleGuid);
                }
                return;
            }

            if (existingTab.IsTransferManuallyStopped())
            {
                existingTab.ResumeTransferFor(scheduleGuid);
                return;
            }

            StopAutomatedTransferTab(existingTab, scheduleGuid);
        }

        private AutomatedTransferTabItem FindAutomatedTabFor(string profileGuid)
        {
            return transferTabControl.GetAutomatedTransferTabItemFor(profileGuid);            
        }

        private static void MarkScheduleAsTriggered(string profileGuid, string scheduleGuid)
        {
            var profile = LoadAutomatedProfile(profileGuid);
            // First throws InvalidOperationException if the reloaded profile holds no schedule
            // with this guid.
            var thisSchedule = profile.Schedules.First(ts => ts.Guid == scheduleGuid);
            // The status is written on the profile's own schedule entry, and then the whole
            // profile is saved.
            thisSchedule.LastRunStatusEnum = LastRunStatus.Missed;
            ProfileManager.Instance.UpdateProfile(profile);
        }

        private void StopAutomatedTransferTab(TabItemEx existingTab, string scheduleGuid)
        {
            // The old tab is asked to close, and a fresh automated tab is then opened for the same
            // profile guid, read from the old tab.
            existingTab.TryCloseTab();
            
            var schedule = ProfileManager.Instance.GetSchedule(scheduleGuid);
            schedule.LastRunStatusEnum = autoExitWhenIdle ? LastRunStatus.Success : LastRunStatus.Started;
            
            AddAutomatedTransferTab(existingTab.ProfileGuid);
        }        

        /// <summary>
        /// Updates the overview page and the menu header. In the explorer it updates the schedule
        /// when its guid is already present and adds it otherwise. Folder watcher schedules are
        /// registered again with the hub.
        /// </summary>
        private void OnScheduleUpdated(object sender, AddScheduleEventArgs e)
        {
            scheduleOverviewPage.UpdateSchedule(e.Schedule);
            UpdateEnableDisableMenuHeader();

            if (ProfileExplorerCtrl.IsProfilePresent(e.Schedule.Guid))
            {
                ProfileExplorerCtrl.UpdateScheduleOnUi(e.Schedule);
            }
            else
            {
                ProfileExplorerCtrl.AddSchedule(e.Schedule);
            }

            var folderWatcherSchedule = e.Schedule as FolderWatcherSchedule;
            if (folderWatcherSchedule != null)
            {
                AutomatedTransferHub.AddFolderWatchers(folderWatcherSchedule);
            }
        }

        private void OnCreateScheduleRequested(object sender, EventArgs e)
        {
            AddSchedule(ProfileManager.Instance.GetSelectedProfile());
        }

        private void AddSchedule(ITransferProfile profile)
        {
            // Converts through object to reach the concrete AutomatedTransferProfile. A profile of
            // any other type makes the cast throw.
            var automatedTransferProfile = (AutomatedTransferProfile)(object)profile;
            
            // Without an activated license, a profile may get a schedule only while it has none;
            // once it has one, the purchase reminder is shown.
            if (!IsLicenseActivated() && automatedTransferProfile.HasSchedules)
            {
                ShowPurchaseReminder();
                return;
            }

            ShowAddScheduleWindow(automatedTransferProfile);
        }

        private void ShowAddScheduleWindow(AutomatedTransferProfile transferProfile)
        {
            // The default name is built from the profile's left and right file manager settings
            // and is passed to the dialog as its first argument.
            var pre2X = CreateDefaultProfileName(transferProfile);
            var allSchedules = GetAllNotSelectedSchedules();

            // Sets the same shared fields as ShowEditScheduleWindow, because the actions handler
            // reads them while this dialog is open.
            automatedTransferProfile = transferProfile;
            hasLocalFileManager = automatedTransferProfile.LeftFileManagerSettings is LocalClientSettings ||
                                              automatedTransferProfile.RightFileManagerSettings is LocalClientSettings;
            
            var isAnyActionToPerform = automatedTransferProfile.IsAnyActionToPerform();
            
            var addScheduleWindow = new AddScheduleWindow(pre2X, allSchedules, isAnyActionToPerform, hasLocalFileManager)
                {
                    Owner = this
                };
            addScheduleWindow.DeleteActionsToPerformRequested += OnConfigureActionsRequested;

            addScheduleWindow.ShowDialog();
            
            addScheduleWindow.DeleteActionsToPerformRequested -= OnConfigureActionsRequested;

            if (addScheduleWindow.DialogResult == null || !addScheduleWindow.DialogResult.GetValueOrDefault())
            {
                return;
            }

            var schedule = addScheduleWindow.GetSchedule();

            // The profile is saved first and the schedule is then added to the Task Scheduler, the
            // reverse of the order in ReplaceScheduleInProfile.
            transferProfile.AddSchedule(schedule);
            AfmDatabaseLayer.ProfileManager.Instance.UpdateProfile(transferProfile);

            AfmDatabaseLayer.ProfileManager.Instance.AddToWindowsTaskScheduler(schedule);
        }

        private static string CreateDefaultProfileName(ITransferProfile automatedTransferProfile)
        {
            return ProfileNameCreator.CreateDefaultProfileName(automatedTransferProfile.LeftFileManagerSettings, automatedTransferProfile.RightFileManagerSettings);
        }

        private void OnAddAutomatedTransferRulesRequested(object sender, ProfileInfoEventArgs e)
        {
            AddAutomatedTransferRules(e.ProfileGuid);
        }

        private void AddAutomatedTransferRules(string profileGuid)
        {
            // Allowed when the license is activated or when there are no automated profiles yet.
            // For example, an unlicensed install with one automated profile gets the purchase
            // reminder.
            if (IsLicenseActivated() || ProfileManager.Instance.GetAutomatedProfilesCount() == 0)
            {
                ShowConfigureScheduleWindow(profileGuid, EditConnectionProfile.PageToShow.TransferRules);
                return;
            }

            ShowPurchaseReminder();
        }

        private void OnScheduleAdded(object sender, AddScheduleEventArgs e)
        {
            RegisterAddedSchedule(e.Schedule);
        }

        private void RegisterAddedSchedule(ITransferSchedule schedule)
        {
            // When called off the UI thread, it re-posts itself through BeginInvoke and returns,
            // so the controls are touched only on the dispatcher thread.
            if (!Dispatcher.CheckAccess())
            {
                Dispatcher.BeginInvoke(new Action(() => RegisterAddedSchedule(schedule)));
                return;
            }

            scheduleOverviewPage.AddSchedule(schedule);
            ProfileExplorerCtrl.AddSchedule(schedule);

            var folderWatcherSchedule = schedule as FolderWatcherSchedule;
            if (folderWatcherSchedule != null)
            {
                // Folder watcher schedules also have their watchers registered with the hub, so
                // folder changes can trigger the schedule.
                AutomatedTransferHub.AddFolderWatchers(folderWatcherSchedule);
            }
        }

        private void OnProfileInfoLinkClicked(object sender, AFMUIControls.ProfileInformationPage.ProfileInfoPageLinkClickedEventArgs e)
        {
            // Maps each info-page link to an action. Most links open the profile editor on a given
            // page, and link types not listed here do nothing.
            switch (e.LinkType)
            {
                case AFMUIControls.ProfileInformationPage.LinkType.StartSchedule:
                    ActivateAutomatedTransfer(e.ProfileGuid);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.StopSchedule:
                    // Passes false for processKillDone, the same as the parameter's default value.
                    StopAutomatedTransfer(e.ProfileGuid, false);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.EditTransferRules:
                    ShowConfigureScheduleWindow(e.ProfileGuid, EditConnectionProfile.PageToShow.TransferRules);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.AddTransferRules:
                    AddAutomatedTransferRules(e.ProfileGuid);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.ConfigureSchedules:
                    ShowConfigureScheduleWindow(e.ProfileGuid, EditConnectionProfile.PageToShow.Schedules);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.TransferFiles:
                    OpenManualTransferTab(e.ProfileGuid);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.ManageConnections:
                    ShowConfigureScheduleWindow(e.ProfileGuid, EditConnectionProfile.PageToShow.Connections);
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.AddSchedule:
                    AddSchedule(ProfileManager.Instance.GetProfile(e.ProfileGuid));
                    break;

                case AFMUIControls.ProfileInformationPage.LinkType.ConfigureActions:
                    ShowConfigureScheduleWindow(e.ProfileGuid, EditConnectionProfile.PageToShow.Actions);
                    break;
            }
        }

        private void StopAutomatedTransfer(string profileGuid, bool processKillDone = false)
        {
            var existingTab = FindAutomatedTabFor(profileGuid);
            // Does nothing when the profile has no automated tab open.
            if (existingTab != null)
            {
                existingTab.StopTransferAsync(processKillDone);
            }
        }

        private void OnShowScheduleOverviewRequested(object sender, EventArgs e)
        {
            var profile = (IAutomatedTransferProfile)(object)profileInfoPage.TransferProfile;
            // Uses the profile's first schedule and selects it in the explorer.
            var schedule = profile.Schedules[0];
            ProfileExplorerCtrl.SelectItem(schedule.Guid);
        }
    }
}
