/*
 * Handles the main window's menu, profile-explorer, window and notification events, mostly by
 * forwarding to methods elsewhere in the partial class with the GUID or profile currently selected
 * in ProfileManager.Instance. A selection change stores the new GUID and then rebuilds which menu
 * items are visible and enabled for a schedule, a quick-connect profile or an automated profile. A
 * settings change reapplies the theme, the Windows startup entry and the remote-transfer server
 * state. InitializeRemotePcServer must run before any settings change is handled, because
 * ApplyRemoteTransferSettings uses remotePcServer. Deletion notifications that arrive off the UI
 * thread are re-posted to the dispatcher before any control is touched.
 */
using System;
using System.Windows;
using System.Windows.Threading;
using AfmDatabaseLayer;
using DSUtilities;
using DSUtilities.Controls.Themes;
using DSUtilities.SystemInformation;
using DSUtilities.Updater;
using AFMUIControls.ConnectionProfile;
using AFMUIControls.ConnectionProfile.EditConnectionProfile;
using AFMUIControls.ProfileExplorerControl;
using AFMUIControls.Settings;
using TransferProfiles;
using TransferProfiles.Schedules;
using System.Windows.Media;
using RebexFtpComponent;
using Scheduler;
using DSUtilities.CustomMessageBox;

namespace ApplicationShell
{
    internal sealed partial class MainWindow2 : Window
    {
        #region Events

		/// <summary>
		/// Builds the deletion error from resource-table format 1046, which takes five arguments in
		/// order: the failure text, a line break, the access-denied text, another line break and
		/// the path from the validation result.
		/// </summary>
		private static void ShowScheduleDeletionAccessDenied(ScheduleValidationResult result)
		{
			string newLine = System.Environment.NewLine;
			string message = string.Format(ResourceLookup.StringTable.GetString(1046), new object[] { AutoFtpManager.StringResources.Strings.UnableToDeleteSchedule, newLine, AutoFtpManager.StringResources.Strings.AccessDeniedOnFollowingPath, newLine, result.Path });
			string caption = AutoFtpManager.StringResources.Strings.ScheduleDeletionFailed;
			MainWindow2.ShowErrorMessage(message, caption);
		}

		/// <summary>
		/// Builds the prompt in two steps: format 1370 makes the question from the two strings,
		/// then format 1430 nests that question with a line break and the schedule name. The yes/no
		/// choice is returned unchanged for the caller to act on.
		/// </summary>
		private static CustomDialogResult ConfirmScheduleDeletion(ITransferSchedule schedule)
		{
			string question = string.Format(ResourceLookup.StringTable.GetString(1370), AFMUIControls.StringResources.Strings.AreYouSureYouWantToDeleteTheSelected, AutoFtpManager.StringResources.Strings.Schedule);
			string message = string.Format(ResourceLookup.StringTable.GetString(1430), question, System.Environment.NewLine, schedule.Name);
			return MainWindow2.ShowYesNoDialog(message, AFMUIControls.StringResources.Strings.ConfirmDelete);
		}

		private void MainWindow2_OpenProfileClicked(object sender, RoutedEventArgs e)
		{
			this.ShowSelectedProfile();
		}

		private void MainWindow2_HelpRequested(object sender, System.EventArgs e)
		{
			ProductServices.Instance.ShowHelpGuide((string)null);
		}

		private void MainWindow2_SupportForumClicked(object sender, RoutedEventArgs e)
		{
			ProductServices.Instance.OpenSupportForumPage();
		}

		private void MainWindow2_TechnicalSupportClicked(object sender, RoutedEventArgs e)
		{
			ProductServices.Instance.OpenTechnicalSupportWebPage();
		}

		private void MainWindow2_NewsletterClicked(object sender, RoutedEventArgs e)
		{
			ProductServices.Instance.OpenTalneVelNewsLetterWebPage();
		}

		private void MainWindow2_CheckForUpdatesClicked(object sender, RoutedEventArgs e)
		{
			ProductServices.Instance.CheckForUpdates();
		}
		
		private void MainWindow2_AboutDialogRequested(object sender, System.EventArgs e)
		{
			// The window is raised before the busy check, so it comes to the front even when the
			// About dialog is then not shown.
			this.BringToFront();
			if (this.IsUiBusy())
				return;
			ProductServices.Instance.ShowAboutDialog();
		}

        private void MainWindow2_SettingsClicked(object sender, RoutedEventArgs e)
        {

			MainWindow2.ShowApplicationSettings(ApplicationSettingsTab.General);
        }

		/// <summary>
		/// This and the following menu handlers act on whatever ProfileManager.Instance currently
		/// holds as the selection, not on the sender.
		/// </summary>
		private void MainWindow2_StartAutomatedTransferClicked(object sender, RoutedEventArgs e)
		{
			this.ActivateAutomatedTransfer(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid);
		}

		private void MainWindow2_StopAutomatedTransferClicked(object sender, RoutedEventArgs e)
		{
			this.StopAutomatedTransfer(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid, false);
		}

		private void MainWindow2_ChangeProfileNameClicked(object sender, RoutedEventArgs e)
		{
			ITransferProfile selectedProfile = AfmDatabaseLayer.ProfileManager.Instance.GetSelectedProfile();
			this.ProfileExplorerCtrl.RenameProfile(selectedProfile);
		}

		private void MainWindow2_EnableDisableScheduleClicked(object sender, RoutedEventArgs e)
		{
			ITransferSchedule selectedSchedule = AfmDatabaseLayer.ProfileManager.Instance.GetSelectedSchedule();
			this.ToggleScheduleEnabled(selectedSchedule);
		}

		private void MainWindow2_AddAutomatedRulesClick(object sender, RoutedEventArgs e)
		{
			this.AddAutomatedTransferRules(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid);
		}

		private void MainWindow2_DuplicateProfileClicked(object sender, RoutedEventArgs e)
		{
			this.DuplicateProfile(AfmDatabaseLayer.ProfileManager.Instance.GetSelectedProfile());
		}

        private void MainWindow2_EditProfileClicked(object sender, RoutedEventArgs e)
        {
			this.EditProfile(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid, EditConnectionProfile.PageToShow.ProfileDetails);
        }

		/// <summary>
		/// Every setting is reapplied on each change, whichever one changed. The theme goes first
		/// and InvalidateVisual follows so the window redraws with the new resources. The remote
		/// server is updated last.
		/// </summary>
		private void MainWindow2_ApplicationSettingsChanged(object sender, EventArgs e)
		{
			this.ApplyTheme();
			this.InvalidateVisual();
			MainWindow2.SetLaunchOnWindowsStartup();
			this.ApplyRemoteTransferSettings();
		}

		/// <summary>
		/// Enabling passes both the entry name and the executable path, while disabling passes only
		/// the name. Both come from GetStartupEntryName, so the disable call finds the entry that
		/// the enable call created.
		/// </summary>
		private static void SetLaunchOnWindowsStartup()
		{
			if (ApplicationSettingsManager.Instance.ApplicationSettings.LaunchOnWindowsStart)
			{
				SystemUtilities.EnableLaunchAppOnWindowsStartup(MainWindow2.CreateLaunchParameter());
				return;
			}
			SystemUtilities.DisableLaunchAppOnWindowsStartup(MainWindow2.GetStartupEntryName());
		}

		/// <summary>
		/// When called from another thread, this re-invokes itself synchronously at DataBind
		/// priority, so the caller blocks until the theme is applied. High contrast, or visual
		/// styles being off, forces the high-contrast dictionary whatever theme the settings hold.
		/// ThemeTracker is notified only after the dictionaries have been swapped.
		/// </summary>
		private void ApplyTheme()
		{
			if (this.Dispatcher.CheckAccess())
			{
				if (this.appearanceMonitor.IsHighContrastEnabled || !this.appearanceMonitor.IsVisualStyleOn)
				{
					// Clearing removes every merged dictionary of the application, not only the
					// previous theme.
					System.Windows.Application.Current.Resources.MergedDictionaries.Clear();
					System.Windows.Application.Current.Resources.MergedDictionaries.Add(new ResourceDictionary { Source = ThemeResources.ThemeUris.HighContrastTheme });
				}
				else
				{
					MainWindow2.ApplyControlsTheme(ApplicationSettingsManager.Instance.ApplicationSettings.ApplicationTheme);
				}
				AFMUIControls.ThemeTracker.RaiseApplicationThemeChanged(this.appearanceMonitor.IsHighContrastEnabled);
				return;
			}
			this.Dispatcher.Invoke(DispatcherPriority.DataBind, (Delegate)new Action(this.ApplyTheme));
		}

		/// <summary>
		/// The dictionaries are cleared before the switch, so a theme value other than Blue, Silver
		/// or Black leaves no merged dictionary at all.
		/// </summary>
		private static void ApplyControlsTheme(ControlsTheme theme)
		{
			System.Windows.Application.Current.Resources.MergedDictionaries.Clear();
			switch (theme)
			{
				case ControlsTheme.Blue:
					System.Windows.Application.Current.Resources.MergedDictionaries.Add(new ResourceDictionary { Source = ThemeResources.ThemeUris.BlueTheme });
					return;
				case ControlsTheme.Silver:
					System.Windows.Application.Current.Resources.MergedDictionaries.Add(new ResourceDictionary { Source = ThemeResources.ThemeUris.SilverTheme });
					return;
				case ControlsTheme.Black:
					System.Windows.Application.Current.Resources.MergedDictionaries.Add(new ResourceDictionary { Source = ThemeResources.ThemeUris.BlackTheme });
					return;
			}
		}

		private static LaunchParameter CreateLaunchParameter()
		{
			return new LaunchParameter { ApplicationName = MainWindow2.GetStartupEntryName(), ApplicationPath = System.Windows.Forms.Application.ExecutablePath };
		}

		private static string GetStartupEntryName()
		{
			// Only the major version goes into the name, so any two builds with the same major
			// version share one startup entry.
			return string.Format(ResourceLookup.StringTable.GetString(1480), AutoFtpManager.ProductInformation.ShortName, AutoFtpManager.ProductInformation.ProductVersion.Major);
		}

		/// <summary>
		/// The server is built with the product's long name and major version, and current settings
		/// are applied at once, so it starts only if remote transfer is enabled.
		/// </summary>
		private void InitializeRemotePcServer()
		{
			this.remotePcServer = new RemotePcServer(AutoFtpManager.ProductInformation.LongName, AutoFtpManager.ProductInformation.ProductVersion.Major);
			this.ApplyRemoteTransferSettings();
		}

		private void ApplyRemoteTransferSettings()
		{
			IRemoteTransferSettings remoteTransferSettings = ApplicationSettingsManager.Instance.ApplicationSettings.RemoteTransferSettings;
			// The password and accessible paths are pushed before start or stop, so a started
			// server runs with the current values. Start or stop is called on every settings
			// change, even when the server is already in that state.
			this.remotePcServer.UpdateUserPreferences(remoteTransferSettings.Password, remoteTransferSettings.AccessiblePaths);
			if (remoteTransferSettings.IsToEnableRemoteTransfer)
			{
				this.remotePcServer.StartServer();
				return;
			}
			this.remotePcServer.StopServer();
		}

		/// <summary>
		/// The theme is applied before the default width is computed, and the width uses
		/// ActualWidth, which has a value once the window has loaded.
		/// </summary>
		private void MainWindow2_LoadWindow(object sender, RoutedEventArgs e)
		{
			this.ApplyTheme();
			this.AddLaunchMenuItem();
			base.Focus();
			System.Windows.Application.Current.SessionEnding += this.OnSessionEnding;
			this.StartAutoUpdater();
			if (MainWindow2.IsProfileExplorerWidthUnset())
				this.SetDefaultProfileExplorerWidth();
		}

		private static bool IsProfileExplorerWidthUnset()
		{
			// The cast truncates, so a stored width such as 0.6 also counts as unset.
			return (int)ApplicationSettingsManager.Instance.ApplicationSettings.ProfileExplorerControlState.Width == 0;
		}

		private void SetDefaultProfileExplorerWidth()
		{
			// The default is 15 percent of the window plus 2; for example, an ActualWidth of 1000
			// gives 150 and a column width of 152.
			double width = this.ActualWidth * 0.15;
			double columnWidth = width + 2d;
			this.SetConnectionColumnWidth(columnWidth);
		}

		private void StartAutoUpdater()
		{
			DSUtilities.ProductInformation productInformation = this.CreateProductInformation();
			// UpdateHelper derives the notification links from the same product information, and
			// the updater starts immediately when the window loads.
			NotificationFormLinks notificationFormLinks = new UpdateHelper(productInformation).NotificationFormLinks;
			this.autoUpdater = new AutoUpdater(productInformation, notificationFormLinks);
			this.autoUpdater.Start();
		}
		
		private void MainWindow2_SaveWindowLocation(object sender, EventArgs e)
		{
			// A negative coordinate keeps the previously stored location. Otherwise, fractional
			// values are truncated, so a Left of 12.7 is stored as 12.
			if (this.Left < 0d || this.Top < 0d)
				return;
			WindowLocation = new System.Drawing.Point((int)this.Left, (int)this.Top);
		}

		private void MainWindow2_WindowSizeChanged(object sender, SizeChangedEventArgs e)
		{
			// previousWindowState records only Normal or Maximized, never Minimized.
			if (base.WindowState != WindowState.Minimized)
				this.previousWindowState = WindowState;
			// The size is stored only in the Normal state, so mainWindowSize keeps the last normal
			// size rather than the maximized one.
			if (base.WindowState == WindowState.Minimized || base.WindowState == WindowState.Maximized)
				return;
			if (Width < 0d || Height < 0d)
				return;
			this.mainWindowSize = new System.Drawing.Size((int)Width, (int)Height);
		}

		private void MainWindow2_WindowStateChanged(object sender, EventArgs e)
		{
			// The tray menu item is enabled exactly while the window is minimized, and focus is
			// taken back after every state change.
			this.UpdateRestoreTrayMenuItem();
			base.Focus();
		}

		private void UpdateRestoreTrayMenuItem()
		{
			if (base.WindowState == WindowState.Minimized)
			{
				this.EnableRestoreTrayMenuItem();
				return;
			}
			this.DisableRestoreTrayMenuItem();
		}

		private void EnableRestoreTrayMenuItem()
		{
			// The tray icon may not exist yet, so the check prevents a null dereference. The item
			// is addressed by its position, index 4.
			if (this.trayIcon != null)
				this.trayIcon.ContextMenu.MenuItems[4].Enabled = true;
		}

		private void DisableRestoreTrayMenuItem()
		{
			if (this.trayIcon != null)
				this.trayIcon.ContextMenu.MenuItems[4].Enabled = false;
		}
		
		private void MainWindow2_WindowStateRefreshRequested(object sender, EventArgs e)
		{
			this.UpdateRestoreTrayMenuItem();
		}

		private void MainWindow2_OpenProfileRequested(object sender, EventArgs e)
		{
			this.ShowSelectedProfile();
		}

		private void MainWindow2_DeleteScheduleEvent(object sender, DeleteScheduleEventArgs e)
		{
			// The event arguments are ignored, so the schedule that is deleted is the one selected
			// in ProfileManager.
			ITransferSchedule selectedSchedule = AfmDatabaseLayer.ProfileManager.Instance.GetSelectedSchedule();
			this.DeleteSchedule(selectedSchedule);
		}
		
		private void MainWindow2_ProfileClicked(object sender, ProfileInfoEventArgs e)
		{
			this.HandleProfileSelection(e.ProfileGuid);
		}
		
		private void MainWindow2_SelectedProfileChanged(object sender, ProfileInfoEventArgs e)
		{
			// Reselecting the current GUID does nothing, so repeated selection events do not
			// rebuild the menus or reopen tabs.
			if (e.ProfileGuid.Equals(AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid))
				return;
			AfmDatabaseLayer.ProfileManager.Instance.SelectedProfileGuid = e.ProfileGuid;
			// For a schedule, the GUID stored as the selected profile GUID is the schedule's GUID.
			// The profile menus are cleared before the schedule items are shown.
			if (e.Type == ProfileListviewItemType.Schedule)
			{
				this.SetProfileContextMenuNoProfileSelected();
				this.SetMenuForScheduleSelected();
				this.RefreshEnableDisableContextMenu();
				this.ShowSchedule(e.ProfileGuid);
				return;
			}
			ITransferProfile selectedProfile = AfmDatabaseLayer.ProfileManager.Instance.GetProfile(e.ProfileGuid);
			// An unknown GUID stops here after the selection has already been stored, so the menus
			// stay as they were.
			if (selectedProfile == null)
				return;
			this.SetMenuForProfile(selectedProfile);
			// An open tab is reused rather than opened again. Only when no tab exists does
			// ShowSelectedProfile open one.
			if (this.transferTabControl.IsTabOpen(e.ProfileGuid))
			{
				this.transferTabControl.SelectTabItem(e.ProfileGuid);
				this.RefreshTransferLayout();
				return;
			}
			this.ShowSelectedProfile();
		}

		private void SetMenuForProfile(ITransferProfile profile)
		{
			// Every profile that is not QuickConnectProfile goes down the automated-profile path
			// through an as-cast.
			if (profile is QuickConnectProfile)
			{
				this.SetMenuForQuickConnectProfile();
				return;
			}
			this.SetMenuForAutomatedProfileSelected(profile as IAutomatedTransferProfile);
		}

		private void SetMenuForScheduleSelected()
		{
			// Profile items are collapsed first. Then the file manager is hidden, reports are
			// enabled and the three schedule items are shown with a header matching the schedule's
			// state.
			this.HideProfileMenuItems();
			this.OpenFileManagerMnu.Visibility = System.Windows.Visibility.Collapsed;
			this.OpenTransferReportsMnu.IsEnabled = true;
			System.Windows.Visibility visibility = System.Windows.Visibility.Visible;
			this.EditScheduleMnu.Visibility = this.DeleteScheduleMnu.Visibility = (this.EnableDisableScheduleMnu.Visibility = visibility);
			this.UpdateEnableDisableMenuHeader();
		}

		private void HideProfileMenuItems()
		{
			System.Windows.Visibility visibility = System.Windows.Visibility.Collapsed;
			this.EditProfileMnu.Visibility = this.DeleteProfileMnu.Visibility = this.DuplicateProfileMnu.Visibility = this.RenameProfileMnu.Visibility = this.AddAutomatedTransferRulesMnu.Visibility = this.MnuSeprator2.Visibility = this.ProfileInfoMnu.Visibility = this.StartAutomatedTransferMnu.Visibility = this.StopAutomatedTransferMnu.Visibility = this.CreateNewScheduleMnu.Visibility = this.MnuSeparator3.Visibility = this.MnuSeparator1.Visibility = (this.ConfigureScheduleMnu.Visibility = visibility);
		}

		private void SetMenuForQuickConnectProfile()
		{
			// Quick-connect profiles have reports disabled but can add automated rules. Schedule,
			// configure and start/stop items are collapsed after the shared profile items are
			// shown.
			this.OpenTransferReportsMnu.IsEnabled = false;
			this.EnableProfileMenuItems();
			this.AddAutomatedTransferRulesMnu.IsEnabled = true;
			this.ShowProfileMenuItems();
			this.AddAutomatedTransferRulesMnu.Visibility = System.Windows.Visibility.Visible;
			this.HideScheduleMenuItems();
			System.Windows.Visibility visibility = System.Windows.Visibility.Collapsed;
			this.MnuSeprator2.Visibility = (this.CreateNewScheduleMnu.Visibility = (this.ConfigureScheduleMnu.Visibility = (this.StartAutomatedTransferMnu.Visibility = (this.StopAutomatedTransferMnu.Visibility = visibility))));
		}

		private void HideScheduleMenuItems()
		{
			System.Windows.Visibility visibility = System.Windows.Visibility.Collapsed;
			this.EditScheduleMnu.Visibility = (this.DeleteScheduleMnu.Visibility = (this.EnableDisableScheduleMnu.Visibility = visibility));
		}

		private void SetMenuForAutomatedProfileSelected(IAutomatedTransferProfile profile)
		{
			// This mirrors the quick-connect case: reports and new-schedule are enabled, add-rules
			// is collapsed, and start/stop visibility is left to RefreshAutomatedTransferMenus for
			// this profile's GUID.
			this.EnableProfileMenuItems();
			this.SetConfigureScheduleVisibility(profile);
			this.OpenTransferReportsMnu.IsEnabled = (this.CreateNewScheduleMnu.IsEnabled = true);
			this.ShowProfileMenuItems();
			this.HideScheduleMenuItems();
			this.MnuSeprator2.Visibility = this.CreateNewScheduleMnu.Visibility = System.Windows.Visibility.Visible;
			this.AddAutomatedTransferRulesMnu.Visibility = System.Windows.Visibility.Collapsed;
			this.RefreshAutomatedTransferMenus(((ITransferProfile)profile).ProfileGuid);
		}

		private void SetConfigureScheduleVisibility(IAutomatedTransferProfile profile)
		{
			// The main menu and the profile explorer's context menu get the same visibility, so
			// both show Configure Schedule only when the profile has schedules.
			System.Windows.Visibility visibility = profile.HasSchedules ? System.Windows.Visibility.Visible : System.Windows.Visibility.Collapsed;
			this.ConfigureScheduleMnu.Visibility = (this.ProfileExplorerCtrl.ConfigureScheduleCmnuVisibility = visibility);
		}

		private void ShowProfileMenuItems()
		{
			this.EditProfileMnu.Visibility = (this.DeleteProfileMnu.Visibility = (this.OpenFileManagerMnu.Visibility = (this.DuplicateProfileMnu.Visibility = (this.MnuSeparator1.Visibility = (this.ProfileInfoMnu.Visibility = (this.RenameProfileMnu.Visibility = (this.ProfileInfoMnu.Visibility = (this.MnuSeparator3.Visibility = System.Windows.Visibility.Visible))))))));
		}

		private void EnableProfileMenuItems()
		{
			this.ExportProfileMnu.IsEnabled = (this.EditProfileMnu.IsEnabled = (this.DuplicateProfileMnu.IsEnabled = (this.DeleteProfileMnu.IsEnabled = (this.OpenFileManagerMnu.IsEnabled = (this.RenameProfileMnu.IsEnabled = true)))));
		}

		private void MainWindow2_DeleteProfile(object sender, ProfileInfoEventArgs e)
		{
			this.DeleteSelectedProfile(e.ProfileGuid);
		}

		private void MainWindow2_OpenManualTransfer(object sender, ProfileInfoEventArgs e)
		{
			this.OpenManualTransferTab(e.ProfileGuid);
		}
		
		private void MainWindow2_StartAutomatedTransfer(object sender, ProfileInfoEventArgs e)
		{
			this.ActivateAutomatedTransfer(e.ProfileGuid);
		}

		private void MainWindow2_StopAutomatedTransfer(object sender, ProfileInfoEventArgs e)
		{
			this.StopAutomatedTransfer(e.ProfileGuid, false);
		}

		private void MainWindow2_CreateProfileRequested(object sender, EventArgs e)
		{
			this.ShowCreateProfileWizard();
		}

		private void MainWindow2_NewProfileRequested(object sender, EventArgs e)
		{
			this.ShowCreateProfileWizard();
		}

		private void MainWindow2_ImportProfileClicked(object sender, RoutedEventArgs e)
		{
			// The using block disposes the wizard once the modal dialog returns, and focus then
			// goes back to the selected profile in the explorer.
			using (AFMUIControls.ConnectionProfile.ImportProfile.ImportWizard.ImportWizard importWizard = new AFMUIControls.ConnectionProfile.ImportProfile.ImportWizard.ImportWizard())
			{
				importWizard.ShowDialog();
			}
			this.ProfileExplorerCtrl.SetFocusToSelectedProfile();
        }

		private static void MainWindow2_SettingClicked_ShowGeneralTab(object sender, RoutedEventArgs e)
		{
			MainWindow2.ShowApplicationSettings(ApplicationSettingsTab.General);
		}
		
		private static void MainWindow2_HelpMenuItemClicked(object sender, RoutedEventArgs e)
		{
			ProductServices.Instance.ShowHelpGuide((string)null);
		}
		
		private void MainWindow2_ProfileDeleted(object sender, ProfileEventArgs e)
		{
			// This may be raised off the UI thread. It then re-posts itself asynchronously with
			// the same arguments and returns, so the work below always runs on the dispatcher
			// thread.
			if (!this.Dispatcher.CheckAccess())
			{
				this.Dispatcher.BeginInvoke(DispatcherPriority.DataBind, (Delegate)new Action(() => this.MainWindow2_ProfileDeleted(sender, e)));
				return;
			}
			this.ProfileExplorerCtrl.RemoveProfile(e.ProfileGuid);
			// Every tab opened for the deleted profile is closed, and the empty state is shown
			// only when no transfer profile remains.
			this.transferTabControl.RemoveAllTabs(e.ProfileGuid);
			if (this.HasTransferProfiles())
				return;
			this.ShowEmptyState();
		}

		private void MainWindow2_ScheduleDeleted(object sender, DeleteScheduleEventArgs e)
		{
			// The same re-posting as for profile deletion applies, so the three removals below run
			// on the UI thread.
			if (!this.Dispatcher.CheckAccess())
			{
				this.Dispatcher.BeginInvoke(DispatcherPriority.DataBind, (Delegate)new Action(() => this.MainWindow2_ScheduleDeleted(sender, e)));
				return;
			}
			// The schedule is removed from the explorer, the overview page and the automation hub,
			// in that order, so no view keeps a deleted schedule.
			this.ProfileExplorerCtrl.RemoveSchedule(e.ScheduleGuid);
			this.scheduleOverviewPage.RemoveSchedule(e.ScheduleGuid);
			Automation.AutomatedTransferHub.RemoveSchedule(e.ScheduleGuid);
		}

        #endregion
    }      
}
