using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Timers;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using AfmDatabaseLayer;
using AFMUIControls;
using AFMUIControls.ConnectionProfile.CreateProfileWizard;
using AFMUIControls.ConnectionProfile.EditConnectionProfile;
using AFMUIControls.ExcludeFileFolderDialog;
using AFMUIControls.ProfileExplorerControl;
using AFMUIControls.ScheduleOverview;
using AFMUIControls.Settings;
using AFMUIControls.TransferTabControl;
using AutoFtpManager;
using CommandLineParser;
using DSUtilities.CustomMessageBox;
using DSUtilities.Templates.Wizard;
using FtpTransferCore.UiControls;
using Scheduler;
using SettingsContract;
using TransferProfiles;
using TransferProfiles.Schedules;
using Form = System.Windows.Forms.Form;
using Timer = System.Timers.Timer;
using Trigger = Scheduler.Trigger;

namespace ApplicationShell
{
	internal sealed partial class MainWindow2 : Window
	{
		/// <summary>
		/// Set up the connection profile control and its items.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void RestoreExplorerState()
		{
			ProfileExplorerControlState ProfileExplorerControlState = ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState;
			ProfileExplorerCtrl.IsExpanded = ProfileExplorerControlState.IsExpanded;
			if (ProfileExplorerCtrl.IsExpanded)
			{
				// The saved width is restored only when the explorer is expanded. A collapsed
				// explorer always gets the fixed narrow width instead.
				SetConnectionColumnWidth(ProfileExplorerControlState.Width);
			}
			else
			{
				CollapseConnectionColumn();
			}
			ApplyExplorerVisibility(ProfileExplorerControlState);
		}
		/// <summary>
		/// Updates the column containing the connection profile control, making it wider.
		/// </summary>
		/// <param name="width">The new column width.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void SetConnectionColumnWidth(double width)
		{
			ConnectionProfileCtrlClmn.Width = new GridLength(width);
		}

		/// <summary>
		/// Collapses the column containing the connection profile control.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void CollapseConnectionColumn()
		{
			// Fixed width of the collapsed explorer column, in device-independent units.
			ConnectionProfileCtrlClmn.Width = new GridLength(37);
		}
		/// <summary>
		/// Shows the profile lists depending on the saved state and the selected profile.
		/// </summary>
		/// <param name="state">Saved state of the profile explorer control.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ApplyExplorerVisibility(ProfileExplorerControlState state)
		{
			string selectedProfileGuid = GetSelectedProfileGuid();
			ITransferProfile ProfileByGuid = ProfileManager.Instance.GetProfile(selectedProfileGuid);
			// The list that holds the selected profile is forced visible even if the saved state
			// hid it, so the selection can always be seen.
			ProfileExplorerCtrl.IsQuickConnectLvwVisible = ProfileByGuid is QuickConnectProfile || state.IsQuickConnectLvwVisible;
			ProfileExplorerCtrl.IsAutomatedLvwVisible = ProfileByGuid is AutomatedTransferProfile || state.IsAutoTransferLvwVisible;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string GetSelectedProfileGuid()
		{
			return ApplicationSettingsManager.Instance.ApplicationSettings.SelectedProfileGuid;
		}
		/// <summary>
		/// Perform actions that need to be executed depending on the App command.
		/// </summary>
		/// <param name="result">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public void HandleCommandLine(ParserResult result)
		{
			// The result is stored in a field because CanRunScheduleCommand and RunScheduledTask
			// read it from there and not from a parameter.
			parserResult = result;
			// Activate always brings the window forward. Every other command falls through to
			// the schedule check.
			if (IsActivateCommand(result))
			{
				BringWindowToFront();
			}
			else if (CanRunScheduleCommand())
			{
				RunScheduledTask();
			}
		}
		/// <summary>
		/// Determines whether the App command is activate.
		/// </summary>
		/// <param name="result">Parameter</param>
		/// <returns>True if activate command</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private bool IsActivateCommand(ParserResult result)
		{
			return result.Command == Command.Activate;
		}
		/// <summary>
		/// Check if it needs to handle transfer command from the command line interface (CLI).
		/// </summary>
		/// <returns>True if it handles transfer command.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private bool CanRunScheduleCommand()
		{
			// When auto-run is disabled, CLI transfer commands are ignored.
			if (IsAutoRunDisabled)
			{
				return false;
			}
			// A collapsed window does not run the scheduled transfer, even when the command is
			// Transfer.
			return parserResult.Command == Command.Transfer && !(Visibility == System.Windows.Visibility.Collapsed);
		}
		/// <summary>
		/// Handle scheduled transfer sent from CLI transfer command.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void RunScheduledTask()
		{
			// Retrieve schedule using GUID from CLI command arguments.
			WindowsTaskSchedule WindowsTaskSchedule = ProfileManager.Instance.GetSchedule(this.parserResult.ScheduleGuid) as WindowsTaskSchedule;
			// Check if schedule is a Windows task schedule and the execution duration limit is enabled.
			if (WindowsTaskSchedule != null)
			{
				// First() throws if the schedule has no triggers. Only the first trigger's time
				// limit is honoured, even when there are more.
				Trigger Trigger = WindowsTaskSchedule.Triggers.First<Trigger>();
				if (Trigger.EnableExecutionTimeLimit)
				{
					// Set up a timer to handle Windows task schedule scheduled to stop within a set duration.
					if (this.TimeLimitTimer != null)
					{
						this.TimeLimitTimer.Stop();
						this.TimeLimitTimer.Elapsed -= this.OnTimeLimitElapsed;
						this.TimeLimitTimer.Dispose();
					}
					this.TimeLimitTimer = new Timer(GetTimeLimitMilliseconds(Trigger.ExecutionTimeLimit));
					this.TimeLimitTimer.Elapsed += this.OnTimeLimitElapsed;
					// OnTimeLimitElapsed passes it on as the key of the transfer to stop.
					this.timeLimitedProfileGuid = WindowsTaskSchedule.ProfileGuid;
					this.TimeLimitTimer.Start();
				}
			}
			// This second null check lets the last-runtime update and the transfer start happen
			// even when no time limit is set.
			if (WindowsTaskSchedule != null)
			{
				// Update Windows Task schedule's last run time.
				try
				{
					WindowsTaskSchedule.LastRuntime = GetScheduleLastRuntime(WindowsTaskSchedule);
				}
				catch (TaskNotFoundException)
				{
					return;
				}
				// Start transfer on scheduled profile.
				HandleScheduledTransferStart(WindowsTaskSchedule.ProfileGuid, WindowsTaskSchedule.Guid);
			}
		}
		/// <summary>
		/// Calculates the durations in milliseconds from the given timespan.
		/// </summary>
		/// <param name="timeLimit">Execution time limit of the schedule.</param>
		/// <returns>The time limit in milliseconds.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private double GetTimeLimitMilliseconds(TimeSpan timeLimit)
		{
			// The whole duration counts, days, hours and minutes together. A limit of 2 h 30 min
			// gives 9,000,000 ms, and 45 min gives 45 × 60 × 1000 = 2,700,000 ms.
			// A zero duration returns 0. System.Timers.Timer throws for an
			// interval that is not greater than zero.
			return timeLimit.TotalMilliseconds;
		}
		/// <summary>
		/// Handle the elapsed event once the timer is up.
		/// </summary>
		/// <param name="sender">Parameter</param>
		/// <param name="e">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void OnTimeLimitElapsed(object sender, ElapsedEventArgs e)
		{
			this.TimeLimitTimer.Stop();
			this.StopAutomatedTransfer(this.timeLimitedProfileGuid, true);
			// Clear the running flag before StartCloseApplicationWatcher, which is given the same profile
			// key that was stopped.
			this.IsTaskRunning = false;
			this.StartCloseApplicationWatcher(this.timeLimitedProfileGuid);
		}
		/// <summary>
		/// Retrieves last run time for scheduled transfer.
		/// </summary>
		/// <param name="schedule">Windows Task Scheduler schedule.</param>
		/// <returns></returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static DateTime GetScheduleLastRuntime(Schedule schedule)
		{
			IScheduleManager ScheduleManager = ScheduleManagerFactory.Instance.GetScheduleManager();
			return ScheduleManager.GetScheduleLastRuntime(schedule, false);
		}
		/// <summary>
		/// Launch the Create Profile wizard.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ShowCreateProfileWizard()
		{
			using (CreateConnectionProfileWizard CreateConnectionProfileWizard = new CreateConnectionProfileWizard())
			{
				CreateConnectionProfileWizard.ShowProxySettingsDialogRequested += OnProxySettingsRequested;
				CreateConnectionProfileWizard.ShowPurchaseReminderRequested += this.OnPurchaseReminderRequested;
				CreateConnectionProfileWizard.DeleteScheduleRequested += this.OnDeleteScheduleRequested;
				CreateConnectionProfileWizard.EnableDisableScheduleRequested += OnEnableDisableScheduleRequested;
				// Cancel returns here before the unsubscriptions below run. The wizard is disposed
				// by the using block either way.
				if (CreateConnectionProfileWizard.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				{
					return;
				}
				// Save the list order before acting on the result, because acting on it can open
				// another wizard or change the selection.
				this.SaveExplorerSequences();
				this.HandleWizardResult(CreateConnectionProfileWizard);
				CreateConnectionProfileWizard.ShowPurchaseReminderRequested -= this.OnPurchaseReminderRequested;
				CreateConnectionProfileWizard.ShowProxySettingsDialogRequested -= OnProxySettingsRequested;
				CreateConnectionProfileWizard.DeleteScheduleRequested -= this.OnDeleteScheduleRequested;
				CreateConnectionProfileWizard.EnableDisableScheduleRequested -= OnEnableDisableScheduleRequested;
			}
		}
		/// <summary>
		/// Launches purchase reminder counterpart.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void OnPurchaseReminderRequested(object sender, EventArgs e)
		{
			this.ShowPurchaseReminder();
		}
		/// <summary>
		/// Shows the proxy settings of the application settings form and passes back the current proxy settings.
		/// </summary>
		/// <param name="sender">Parameter</param>
		/// <param name="e">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void OnProxySettingsRequested(object sender, ShowProxySettingsDialogRequestedEventArgs e)
		{
			ShowApplicationSettings(ApplicationSettingsTab.ProxySettings);
			// The settings are read after the dialog closes, so the wizard gets the proxy settings
			// whether the user saved them or cancelled.
			e.UpdatedProxySettings = ApplicationSettingsManager.Instance.ApplicationSettings.ProxySettings;
		}
		/// <summary>
		/// Handles the delete schedule request.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="e">Delete schedule event arguments.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void OnDeleteScheduleRequested(object sender, DeleteScheduleEventArgs e)
		{
			ITransferSchedule Schedule = ProfileManager.Instance.GetSchedule(e.ScheduleGuid);
			// The wizard learns through the event arguments whether the database row was removed.
			e.IsScheduleDeletedFromDb = DeleteSchedule(Schedule);
		}
		/// <summary>
		/// Handles the enable or disable schedule request.
		/// </summary>
		/// <param name="sender">Event sender.</param>
		/// <param name="e">Enable or disable schedule event arguments.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void OnEnableDisableScheduleRequested(object sender, EnableDisableScheduleEventArgs e)
		{
			ITransferSchedule Schedule = ProfileManager.Instance.GetSchedule(e.ScheduleGuid);
			e.IsScheduleStateChanged = ToggleScheduleEnabled(Schedule);
		}
		/// <summary>
		/// Save the items in quick connect and automated connection profile lists.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void SaveExplorerSequences()
		{
			IApplicationSettings ApplicationSettings = ApplicationSettingsManager.Instance.ApplicationSettings;
			ApplicationSettings.QuickConnectProfileSequence = ProfileExplorerCtrl.GetQuickConnectProfileSequence();
			ApplicationSettings.AutomatedProfileSequence = ProfileExplorerCtrl.GetAutomatedProfileSequence();
			ApplicationSettingsManager.Instance.UpdateApplicationSettings(ApplicationSettings);
		}
		/// <summary>
		/// Determines what to do once the wizard completes its creation of a profile.
		/// </summary>
		/// <param name="wizard">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void HandleWizardResult(CreateConnectionProfileWizard wizard)
		{
			string TransferProfileGuid = wizard.TransferProfileGuid;
			switch (wizard.ActionAfterProfileCreation)
			{
				case ActionAfterProfileCreation.OpenManualTransfer:
					// A create wizard is never an EditConnectionProfileWizard, so after creation
					// this always opens a new manual tab.
					if (NeedsTransferTabReset(wizard))
					{
						OpenManualTransferTab(TransferProfileGuid);
					}
					else
					{
						this.transferTabControl.FocusSelectedTabItem();
					}
					break;
				case ActionAfterProfileCreation.CreateNewProfile:
					// Opens a fresh wizard while this one is still inside its using block, so
					// wizards nest one inside another on repeated "create new".
					this.ShowCreateProfileWizard();
					break;
				case ActionAfterProfileCreation.OpenAutomatedTransfer:
					this.ActivateAutomatedTransfer(TransferProfileGuid);
					break;
				case ActionAfterProfileCreation.MakeProfileActive:
					this.ProfileExplorerCtrl.SelectItem(TransferProfileGuid);
					this.ShowSelectedProfile();
					break;
			}
		}
		/// <summary>
		/// Determines whether a new manual transfer tab has to be opened instead of focusing an existing tab.
		/// </summary>
		/// <param name="navigator">The wizard that was completed.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private bool NeedsTransferTabReset(IPageNavigator navigator)
		{
			EditConnectionProfileWizard EditConnectionProfileWizard = navigator as EditConnectionProfileWizard;
			if (EditConnectionProfileWizard != null)
			{
				// A critical change closes the profile's tabs in ShowEditProfileDialog, so a new
				// tab is needed even if one was open before.
				if (EditConnectionProfileWizard.IsTransferProfileCriticallyModified)
				{
					return true;
				}
				return !this.IsManualTransferTabOpen(EditConnectionProfileWizard.TransferProfileGuid);
			}
			return true;
		}
		/// <summary>
		/// Determines whether a manual transfer tab is open for the given profile.
		/// </summary>
		/// <returns>True if a manual transfer tab is open for the profile.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private bool IsManualTransferTabOpen(string profileGuid)
		{
			return this.transferTabControl.IsAnyManualTransferTabOpen(profileGuid);
		}
		/// <summary>
		/// Opens a manual transfer tab.
		/// </summary>
		/// <param name="profileGuid">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void OpenManualTransferTab(string profileGuid)
		{
			UiServices.SetBusyState();
			ITransferProfile ProfileByGuid = ProfileManager.Instance.GetProfile(profileGuid);
			// An automated profile opened manually without an activated licence shows the reminder
			// first. The tab is still added after the reminder closes.
			if (ProfileByGuid is AutomatedTransferProfile && !IsLicenseActivated())
			{
				this.ShowPurchaseReminder();
			}
			this.transferTabControl.AddManualTransferTab(ProfileByGuid);
			this.RefreshTransferLayout();
		}
		/// <summary>
		/// Reset the state of the main program window when a new tab is opened.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void RefreshTransferLayout()
		{
			this.EnableProfileInfoMenus();
			this.HideAllMainPages();
			this.AddTabControlToMainGrid();
		}
		/// <summary>
		/// Shows the purchase reminder dialog.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ShowPurchaseReminder()
		{
			new PurchaseReminder {
				Owner = this
			}.ShowDialog();
		}
		/// <summary>
		/// Opens an automated connection transfer.
		/// </summary>
		/// <param name="profileGuid">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ActivateAutomatedTransfer(string profileGuid)
		{
			UiServices.SetBusyState();
			AutomatedTransferTabItem AutomatedTransferTabItem = this.FindAutomatedTabFor(profileGuid);
			if (AutomatedTransferTabItem == null)
			{
				this.AddAutomatedTransferTab(profileGuid);
				return;
			}
			// A transfer that is running is only focused and never restarted.
			if (AutomatedTransferTabItem.IsProcessing())
			{
				AutomatedTransferTabItem.Focus();
				return;
			}
			// A transfer the user stopped is resumed in place rather than replaced with a new tab.
			if (AutomatedTransferTabItem.IsTransferManuallyStopped())
			{
				AutomatedTransferTabItem.ResumeTransfer();
				return;
			}
			// Any other state, for example a finished transfer, gets its tab closed and reopened.
			this.RestartAutomatedTransferTab(AutomatedTransferTabItem);
		}
		/// <summary>
		/// Opens an automated connection profile transfer.
		/// </summary>
		/// <param name="profileGuid">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void AddAutomatedTransferTab(string profileGuid)
		{
			ITransferProfile ProfileByGuid = ProfileManager.Instance.GetProfile(profileGuid);
			// Each automated tab gets its own clone of the settings, so later changes to the
			// global settings do not affect a transfer that is already running.
			IApplicationSettings ClonedSettings = (IApplicationSettings)ApplicationSettingsManager.Instance.ApplicationSettings.Clone();
			this.transferTabControl.AddAutomatedTransferTab(ProfileByGuid, ClonedSettings);
			this.RefreshTransferLayout();
		}
		/// <summary>
		/// Attempts to close the specified automated transfer tab, and opens a new automated transfer tab for the corresponding profile.
		/// </summary>
		/// <param name="tabItem">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void RestartAutomatedTransferTab(TabItemEx tabItem)
		{
			// The outcome of TryCloseTab is not checked. A new tab is added even if the old one
			// stays open.
			tabItem.TryCloseTab();
			this.AddAutomatedTransferTab(tabItem.ProfileGuid);
		}
		/// <summary>
		/// Opens the application settings form.
		/// </summary>
		/// <param name="tab">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static void ShowApplicationSettings(ApplicationSettingsTab tab)
		{
			// The flag is assigned only on the path that reaches the check after the using block.
			// Every early return leaves before it is read.
			bool languageChanged;
			using (ApplicationSettingsForm ApplicationSettingsForm = new ApplicationSettingsForm(tab, true))
			{
				if (ApplicationSettingsForm.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				{
					return;
				}
				IApplicationSettings UpdatedSettings = ApplicationSettingsForm.GetUpdatedSettings();
				// Unchanged settings are not written back, and no restart message is shown.
				if (UpdatedSettings.Equals(ApplicationSettingsManager.Instance.ApplicationSettings))
				{
					return;
				}
				// The language change has to be detected before the update, because afterwards the
				// stored settings already equal the new ones.
				languageChanged = IsLanguageChanged(UpdatedSettings);
				ApplicationSettingsManager.Instance.UpdateApplicationSettings(UpdatedSettings);
			}
			if (languageChanged)
			{
				// The restart message is shown after the settings form is disposed.
				ShowLanguageChangeRestartMessage();
			}
		}
		/// <summary>
		/// Shows the transfer tab control.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void AddTabControlToMainGrid()
		{
			this.MainCtrlGrd.Children.Add(this.transferTabControl);
		}

		/// <summary>
		/// Shows the correct tabs and profile information based on the profile type.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ShowSelectedProfile()
		{
			this.DisableProfileInfoMenus();
			ITransferProfile SelectedProfile = ProfileManager.Instance.GetSelectedProfile();
			// When no profile is selected, the info menus stay disabled.
			if (SelectedProfile == null)
			{
				return;
			}
			// With tabs open, the info page is shown alongside the tab control and no tab stays
			// selected. Without tabs, only the profile information is shown.
			if (this.transferTabControl.TabCount > 0)
			{
				this.profileInfoPage.TransferProfile = SelectedProfile;
				this.UpdateProfileLinkText();
				this.HideAllMainPages();
				this.AddTabControlToMainGrid();
				this.UnselectTransferTabs();
				this.ShowProfileInfoPage();
				return;
			}
			this.ShowProfileInformation(SelectedProfile);
		}
		/// <summary>
		/// Unselects the tab header of the selected tab.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void UnselectTransferTabs()
		{
			this.transferTabControl.UnselectAllTabItems();
		}

		/// <summary>
		/// Enables menu options for editing and deleting profiles
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void EnableProfileInfoMenus()
		{
			// A chained assignment sets the main menu and both explorer context menus to true.
			this.ProfileInfoMnu.IsEnabled = (this.ProfileExplorerCtrl.IsQuickConnectProfileInfoCmnuEnabled = (this.ProfileExplorerCtrl.IsAutomatedProfileInfoCmnuEnabled = true));
		}
		/// <summary>
		/// Opens edit profile form.
		/// </summary>
		/// <param name="selectedProfileGuid">Parameter</param>
		/// <param name="pageToShow">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ShowEditProfileWizard(string selectedProfileGuid, PageToShow pageToShow = PageToShow.ProfileInformation)
		{
			this.ShowEditProfileDialog(selectedProfileGuid, pageToShow, FileExplorerLocation.Local);
		}
		/// <summary>
		/// Opens the edit profile wizard.
		/// </summary>
		/// <param name="profileGuid">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ShowEditProfileDialog(string profileGuid, PageToShow pageToShow, FileExplorerLocation location)
		{
			EditProfileInfo EditProfileInfo = new EditProfileInfo(ProfileManager.Instance.GetProfile(profileGuid), pageToShow, location);
			using (EditConnectionProfileWizard EditConnectionProfileWizard = new EditConnectionProfileWizard(EditProfileInfo))
			{
				this.SubscribeEditWizardEvents(EditConnectionProfileWizard);
				// Events are unsubscribed right after the dialog closes, so the handlers do not
				// fire during the updates that follow.
				DialogResult dialogResult = EditConnectionProfileWizard.ShowDialog();
				this.UnsubscribeEditWizardEvents(EditConnectionProfileWizard);
				if (dialogResult != System.Windows.Forms.DialogResult.OK)
				{
					// Even on cancel the information and schedule are refreshed, because schedule
					// actions such as delete or enable can already have been applied through the
					// wizard's events.
					this.RefreshProfileInformation(profileGuid);
					IAutomatedTransferProfile Profile = EditProfileInfo.TransferProfile as IAutomatedTransferProfile;
					if (Profile != null)
					{
						this.UpdateAutomatedProfileSchedule(Profile);
					}
					return;
				}
				// Close transfer tabs if critical profile settings have changed.
				if (EditConnectionProfileWizard.IsTransferProfileCriticallyModified)
				{
					// The tab's last-run status is updated before CloseTabsForProfile removes the
					// tab it writes to.
					this.UpdateScheduleRunStatus(EditProfileInfo);
					this.CloseTabsForProfile(profileGuid);
				}
				// A rename is applied to the open tab even when no critical change closed it.
				this.RenameOpenTab(profileGuid, EditProfileInfo.TransferProfile.Name);
				this.RefreshProfileInformation(profileGuid);
				this.RefreshAutomatedSchedule(profileGuid);
				this.UpdateExplorerProfileName(profileGuid, EditProfileInfo);
				// HandleWizardResult gets the edit wizard, so NeedsTransferTabReset can reuse an
				// open tab when no critical change was made.
				this.HandleWizardResult(EditConnectionProfileWizard);
			}
		}
		/// <summary>
		/// Updates the profile last run status in transfer tab.
		/// </summary>
		/// <param name="editProfileInfo"></param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void UpdateScheduleRunStatus(EditProfileInfo editProfileInfo)
		{
			AutomatedTransferTabItem AutomatedTransferTabItem = this.FindAutomatedTabFor(editProfileInfo.TransferProfile.ProfileGuid);
			if (AutomatedTransferTabItem == null)
			{
				return;
			}
			AutomatedTransferTabItem.TryUpdateScheduleLastRunStatusEnum(LastRunStatus.ProfileModified);
		}
		/// <summary>
		/// Updates the scheduled profile status when profile is modified.
		/// </summary>
		/// <param name="profileGuid">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void RefreshAutomatedSchedule(string profileGuid)
		{
			IAutomatedTransferProfile AutomatedTransferProfile = ProfileManager.Instance.GetProfile(profileGuid) as IAutomatedTransferProfile;
			if (AutomatedTransferProfile == null)
			{
				return;
			}
			this.UpdateAutomatedProfileSchedule(AutomatedTransferProfile);
			this.RefreshAutomatedTransferMenus(AutomatedTransferProfile.ProfileGuid);
		}
		/// <summary>
		/// Updates the profile name if it is modified in the wizard.
		/// </summary>
		/// <param name="profileGuid">Profile guid</param>
		/// <param name="editProfileInfo">Modified profile information.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void UpdateExplorerProfileName(string profileGuid, EditProfileInfo editProfileInfo)
		{
			this.ProfileExplorerCtrl.UpdateProfileName(profileGuid, editProfileInfo.TransferProfile.Name);
		}
		/// <summary>
		/// Subscribes to the events of the edit profile wizard.
		/// </summary>
		/// <param name="wizard"></param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void SubscribeEditWizardEvents(EditConnectionProfileWizard wizard)
		{
			wizard.ShowPurchaseReminderRequested += this.OnPurchaseReminderRequested;
			wizard.ShowProxySettingsDialogRequested += OnProxySettingsRequested;
			wizard.TransferStatusRequested += this.OnTransferStatusRequested;
			wizard.DeleteScheduleRequested += this.OnDeleteScheduleRequested;
			wizard.EnableDisableScheduleRequested += OnEnableDisableScheduleRequested;
		}
		/// <summary>
		/// Handle transfer status request.
		/// </summary>
		/// <param name="sender">Parameter</param>
		/// <param name="e">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void OnTransferStatusRequested(object sender, TransferStatusRequestedEventArgs e)
		{
			e.IsTransferInProgress = this.transferTabControl.IsTransferInProgress(e.ProfileGuid);
		}
		/// <summary>
		/// Removes the event subscriptions from the edit profile wizard.
		/// </summary>
		/// <param name="wizard"></param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void UnsubscribeEditWizardEvents(EditConnectionProfileWizard wizard)
		{
			wizard.ShowPurchaseReminderRequested -= this.OnPurchaseReminderRequested;
			wizard.ShowProxySettingsDialogRequested -= OnProxySettingsRequested;
			wizard.TransferStatusRequested -= this.OnTransferStatusRequested;
			wizard.DeleteScheduleRequested -= this.OnDeleteScheduleRequested;
			wizard.EnableDisableScheduleRequested -= OnEnableDisableScheduleRequested;
		}
		/// <summary>
		/// Closes the tab if its profile has been modified.
		/// </summary>
		/// <param name="profileGuid">The profile that got modified.</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void CloseTabsForProfile(string profileGuid)
		{
			if (this.transferTabControl.IsAnyTabOpenFor(profileGuid))
			{
				this.transferTabControl.RemoveAllTabs(profileGuid);
			}
		}
		/// <summary>
		/// Stops a transfer if it's still ongoing and then remove the profile. If the profile is a automated transfer profile with an ongoing transfer, also remove its related tab.
		/// </summary>
		/// <param name="selectedProfileGuid"></param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void DeleteSelectedProfile(string selectedProfileGuid)
		{
			// With exactly one item selected in either list, the single profile path runs, using
			// the passed GUID with its own confirmation.
			if (ProfileExplorerCtrl.SelectedQuickConnectItems.Count == 1 || ProfileExplorerCtrl.SelectedAutomatedConnectItems.Count == 1)
			{
				ITransferProfile transferProfile = ProfileManager.Instance.GetProfile(selectedProfileGuid);
				CustomDialogResult customDialogResult = this.ConfirmProfileDeletion(transferProfile);
				if (customDialogResult != CustomDialogResult.YES)
				{
					return;
				}
				// Tabs are removed before the profile, so a running transfer is stopped while its
				// profile still exists.
				this.transferTabControl.RemoveAllTabs(selectedProfileGuid);
				ProfileManager.Instance.RemoveProfile(selectedProfileGuid);
				return;
			}
			IList<ListViewItemEx> list = (from ListViewItemEx item in ProfileExplorerCtrl.SelectedQuickConnectItems
			select item).ToList<ListViewItemEx>();
			// When both lists have selections, only the automated items are deleted.
			if (ProfileExplorerCtrl.SelectedAutomatedConnectItems.Count > 0)
			{
				list = (from ListViewItemEx item in ProfileExplorerCtrl.SelectedAutomatedConnectItems
				select item).ToList<ListViewItemEx>();
			}
			this.DeleteProfiles(list);
		}
		/// <summary>
		/// Stops a transfer if it's still ongoing and then remove connection profiles. If connection profile is a automated transfer profile with an ongoing transfer, also remove its related tab.
		/// </summary>
		/// <param name="items">Parameter</param>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void DeleteProfiles(IList<ListViewItemEx> items)
		{
			// One confirmation covers the whole batch. After it, each profile with a transfer in
			// progress still asks separately, and "no" skips just that profile.
			CustomDialogResult customDialogResult = this.ShowYesNoDialog(ResourceLookup.StringTable.GetString(1212), ResourceLookup.StringTable.GetString(1338));
			if (customDialogResult != CustomDialogResult.YES)
			{
				return;
			}
			foreach (ListViewItemEx listViewItemEx in items)
			{
				if (this.transferTabControl.IsTransferInProgress(listViewItemEx.Guid))
				{
					ITransferProfile transferProfile = ProfileManager.Instance.GetProfile(listViewItemEx.Guid);
					CustomDialogResult customDialogResult2 = this.ShowYesNoDialog(MainWindow2.BuildTransferInProgressMessage(transferProfile), AutoFtpManager.StringResources.Strings.TransferInProgress);
					if (customDialogResult2 != CustomDialogResult.YES)
					{
						continue;
					}
				}
				// Unlike the single delete, the profile is removed here before its tabs.
				ProfileManager.Instance.RemoveProfile(listViewItemEx.Guid);
				this.transferTabControl.RemoveAllTabs(listViewItemEx.Guid);
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private CustomDialogResult ConfirmProfileDeletion(ITransferProfile profile)
		{
			// When a transfer is running, the "stop and delete" question takes the place of the
			// plain delete confirmation, so only one dialog is shown.
			if (!this.transferTabControl.IsTransferInProgress(profile.ProfileGuid))
			{
				return this.ShowYesNoDialog(MainWindow2.BuildDeleteConfirmMessage(profile), AFMUIControls.StringResources.Strings.ConfirmDelete);
			}
			return this.ShowYesNoDialog(MainWindow2.BuildTransferInProgressMessage(profile), AutoFtpManager.StringResources.Strings.TransferInProgress);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string BuildTransferInProgressMessage(ITransferProfile profile)
		{
			string arg = string.Format(ResourceLookup.StringTable.GetString(1370), AutoFtpManager.StringResources.Strings.WouldYouLikeToStopThisActionAndDeleteThe, MainWindow2.GetProfileKindName(profile));
			// Format arguments: the transfer notice, a line break, the "stop and delete" sentence
			// with the profile kind, and the profile name.
			return string.Format(ResourceLookup.StringTable.GetString(1390), new object[]
			{
				AutoFtpManager.StringResources.Strings.FilesAreBeingTransferred,
				Environment.NewLine,
				arg,
				profile.Name
			});
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string GetProfileKindName(ITransferProfile profile)
		{
			// Any profile that is not a quick connect profile is labelled as automated.
			if (!(profile is QuickConnectProfile))
			{
				return AutoFtpManager.StringResources.Strings.AutomatedTransferProfile;
			}
			return AutoFtpManager.StringResources.Strings.QuickConnectProfile;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string BuildDeleteConfirmMessage(ITransferProfile profile)
		{
			string arg = string.Format(ResourceLookup.StringTable.GetString(1370), AFMUIControls.StringResources.Strings.AreYouSureYouWantToDeleteTheSelected, MainWindow2.GetProfileKindName(profile));
			// Format arguments: the "are you sure" sentence with the profile kind, a line break,
			// and the profile name.
			return string.Format(ResourceLookup.StringTable.GetString(1430), arg, Environment.NewLine, profile.Name);
		}
	}
}
