/*
 * Builds and runs the application's main WPF window, whose constructor performs a fixed startup
 * sequence. It first initializes the database and, if that fails, shows a dialog and ends the
 * process. It then sets the thread culture from the chosen or stored language, loads the XAML,
 * adds a system tray icon with its own context menu, and creates the content pages. The window
 * shares state through process-wide singletons for the database layer, profile manager,
 * application settings and product services. Most later steps rely on the database layer that the
 * first step initialized.
 */
#pragma warning disable 1591

namespace ApplicationShell {
    
    
    /// <summary>
    /// MainWindow2
    /// </summary>
    internal sealed partial class MainWindow2 : System.Windows.Window, System.IDisposable, System.Windows.Markup.IComponentConnector {
        
        #pragma warning disable 1591
    
        /// <summary>
        /// Set during construction by CreatePages, together with the next three page fields; none
        /// of them exists before that call.
        /// </summary>
        private AFMUIControls.TransferTabControl.TransferTabControl transferTabControl;
        
        private AFMUIControls.ProfileInformationPage.ProfileInformationPage profileInfoPage;
        
        private AFMUIControls.ScheduleOverview.ScheduleOverviewPage scheduleOverviewPage;
        
        private AFMUIControls.StartupPage startupPage;
        
        private CommandLineParser.ParserResult parserResult;
        
        private System.Drawing.Point mainWindowLocation;
        
        private System.Drawing.Size mainWindowSize;
        
        /// <summary>
        /// Filled in by InitializeAppearanceMonitor from the shared factory instance, near the end
        /// of construction.
        /// </summary>
        private DSUtilities.IWindowsAppearanceMonitor appearanceMonitor;
        
        private System.Windows.Controls.MenuItem launchMenuItem;
        
        private bool isClosing;
        
        private DSUtilities.Updater.AutoUpdater autoUpdater;
        
        private System.Windows.WindowState previousWindowState;
        
        private System.Threading.Thread turnOffComputerThread;
        
        private System.Threading.Thread closeApplicationThread;
        
        /// <summary>
        /// Created and made visible by InitializeTrayIcon. Its context menu's items are looked up
        /// by index, so GetSecondTrayMenuItem depends on the order that CreateTrayMenuItems uses.
        /// </summary>
        private System.Windows.Forms.NotifyIcon trayIcon;
        
        private bool isExitRequested;
        
        private System.Timers.Timer idleTimer;
        
        /// <summary>
        /// Set once in the constructor to true when the process has no interactive user session,
        /// because it is the negation of Environment.UserInteractive.
        /// </summary>
        private readonly bool autoExitWhenIdle;
        
        private bool isHiddenToTray;
        
        private bool isDisposed;
        
        private bool IsAutoRunDisabled;
        
        private FtpTransferCore.FtpComponentContract.IRemotePcServer remotePcServer;
        
        /// <summary>
        /// Starts as true, set as the first statement of the constructor.
        /// </summary>
        private bool IsTaskRunning;
        
        /// <summary>
        /// Lock object created in the constructor. It is readonly, so every caller that locks on it
        /// shares the same instance for the window's lifetime.
        /// </summary>
        private readonly object scheduleLock;

        /// <summary>
        /// Raised when new connection profiles needed to be created.
        /// </summary>
        public static readonly System.Windows.Input.RoutedCommand NewConnectionProfilesCmd;

        /// <summary>
        /// Raised when connection profile information needs to be imported.
        /// </summary>
        public static readonly System.Windows.Input.RoutedCommand ImportProfilesCmd;

        /// <summary>
        /// Raised when connection profiles need to be exported.
        /// </summary>
        public static readonly System.Windows.Input.RoutedCommand ExportProfilesCmd;
        
        /// <summary>
        /// Raised when help needs to be shown.
        /// </summary>
        public static readonly System.Windows.Input.RoutedCommand OpenHelpCmd;
        
        private bool hasLocalFileManager;
        
        private TransferProfiles.AutomatedTransferProfile automatedTransferProfile;
        
        private System.Timers.Timer TimeLimitTimer;
        
        private string timeLimitedProfileGuid;
        
        internal MainWindow2 MainWindowCtrl;
        
        internal System.Windows.Controls.MenuItem FileMnu;
        
        internal System.Windows.Controls.MenuItem OpenTransferReportsMnu;
        
        internal System.Windows.Controls.MenuItem ExportProfileMnu;
        
        internal System.Windows.Controls.MenuItem ProfileMnu;
        
        internal System.Windows.Controls.MenuItem OpenFileManagerMnu;
        
        internal System.Windows.Controls.MenuItem StartAutomatedTransferMnu;
        
        internal System.Windows.Controls.MenuItem StopAutomatedTransferMnu;
        
        internal System.Windows.Controls.Separator MnuSeparator1;
        
        internal System.Windows.Controls.MenuItem EditProfileMnu;
        
        internal System.Windows.Controls.MenuItem EditScheduleMnu;
        
        internal System.Windows.Controls.MenuItem DeleteScheduleMnu;
        
        internal System.Windows.Controls.MenuItem EnableDisableScheduleMnu;
        
        internal System.Windows.Controls.MenuItem DeleteProfileMnu;
        
        internal System.Windows.Controls.MenuItem DuplicateProfileMnu;
        
        internal System.Windows.Controls.MenuItem RenameProfileMnu;
        
        internal System.Windows.Controls.Separator MnuSeprator2;
        
        internal System.Windows.Controls.MenuItem ConfigureScheduleMnu;
        
        internal System.Windows.Controls.MenuItem CreateNewScheduleMnu;
        
        internal System.Windows.Controls.Separator MnuSeparator3;
        
        internal System.Windows.Controls.MenuItem AddAutomatedTransferRulesMnu;

        internal System.Windows.Controls.MenuItem ProfileInfoMnu;
        
        internal System.Windows.Controls.MenuItem HelpMnu;
        
        internal System.Windows.Controls.ColumnDefinition ConnectionProfileCtrlClmn;
        
        private AFMUIControls.ProfileExplorerControl.ProfileExplorerControl ProfileExplorerCtrl;
        
        internal System.Windows.Controls.Grid MainCtrlGrd;
        
        private bool connectUnhandled;

        /// <summary>
        /// Startup order matters. The database must be initialized before the profile manager is
        /// given DatabaseLayer.Instance, and the culture must be set before InitializeComponent so
        /// the XAML loads under the chosen language. If database setup fails, the process exits
        /// with code 0 before any UI is built.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MainWindow2(AfmDatabaseLayer.ApplicationLanguage language) {
            this.IsTaskRunning = true;
            this.scheduleLock = new object();
            // Example: when the process runs without a user session, UserInteractive is false, so
            // autoExitWhenIdle becomes true.
            this.autoExitWhenIdle = !System.Environment.UserInteractive;
            // TryInitializeDatabase has already shown the user an explanatory dialog before
            // returning false, so exiting here adds no further message.
            if (!this.TryInitializeDatabase()) {
                System.Environment.Exit(0);
            }
            AfmDatabaseLayer.ProfileManager.Instance.IsLicenseActivated = Configuration.ApplicationSettingsWatcher.Instance.IsLicenseActivated;
            // Runs before InitializeComponent so that resources resolved while the XAML loads use
            // the culture set by ApplyLanguage.
            MainWindow2.ApplyLanguage(language);
            this.InitializeComponent();
            // SystemEvents.TimeChanged is a static event. The handler is also static, so the
            // subscription holds no reference to this window.
            Microsoft.Win32.SystemEvents.TimeChanged += new System.EventHandler(MainWindow2.OnSystemTimeChanged);
            this.SetWindowIcon();
            this.InitializeTrayIcon();
            this.SetMinimumWindowHeight();
            this.GetOwnerWindow();
            // Hands the database layer initialized at the start of construction to the profile
            // manager. This must run before CreatePages and the later profile-related steps.
            MainWindow2.InitializeProfileManager();
            this.CreatePages();
            this.InitializeProductServices();
            MainWindow2.ApplyToolStripRenderer();
            this.InitializeAppearanceMonitor();
            this.WireUpEvents();
            this.LoadProfileExplorerState();
            this.RestoreWindowPlacement();
            this.RestoreExplorerState();
            this.FinishInitialization();
            this.FinalizeStartup();
        }

        /// <summary>
        /// Calls the database layer's Init with the product's long name, major version and a
        /// string-table value. It returns true only when Init completes. Three specific failures
        /// each show their own dialog and make it return false. Any other exception propagates to
        /// the constructor.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool TryInitializeDatabase() {
            // Resolved before the try block so that both access-denied handlers can build the full
            // database path from it plus the database layer's relative path.
            string directoryPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData);
            try {
                AfmDatabaseLayer.DatabaseLayer.Instance.Init(AutoFtpManager.ProductInformation.LongName, AutoFtpManager.ProductInformation.ProductVersion.Major, ResourceLookup.StringTable.GetString(0));
                return true;
            } catch (System.UnauthorizedAccessException) {
                // For an OS-level access denial, the full path is passed along so the user can be
                // offered the folder whose permissions block access.
                MainWindow2.ShowAccessDeniedDialog(System.IO.Path.Combine(directoryPath, MainWindow2.GetDatabaseRelativePath()));
            } catch (DSUtilities.Database.DbFileAccessDeniedException) {
                // The dialog is disposed as soon as it closes. Its owner is a Win32 wrapper around
                // this window's handle.
                using (DatabaseErrorDialog errorDialog = new DatabaseErrorDialog(System.IO.Path.Combine(directoryPath, MainWindow2.GetDatabaseRelativePath()))) {
                    errorDialog.ShowDialog(this.GetOwnerWindow());
                }
            } catch (DSUtilities.Database.DbFileInUseException) {
                // Shown when the database file is held by another program. It offers a system
                // restart.
                MainWindow2.ShowDatabaseInUseDialog();
            }

            // Reached after any of the three handled failures, including after the user agrees to
            // a restart.
            return false;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string GetDatabaseRelativePath() {
            return AfmDatabaseLayer.DatabaseLayer.Instance.GetPathAfterLocalAppData();
        }

        /// <summary>
        /// Acts only when the user answers OK. It then asks a directory validator which folder on
        /// the database path denies access, and opens that folder through the shell with
        /// Process.Start. Cancel or closing the box does nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void ShowAccessDeniedDialog(string databasePath) {
            DSUtilities.CustomMessageBox.CustomMessageBox messageBox = MainWindow2.CreateAccessDeniedMessageBox();
            DSUtilities.CustomMessageBox.CustomDialogResult result = messageBox.ShowDialog();
            if (result != DSUtilities.CustomMessageBox.CustomDialogResult.OK) {
                return;
            }

            // The validator comes from the IO factory singleton, so a new instance is created on
            // each call.
            DSUtilities.IO.IDirectoryValidator validator = DSUtilities.IO.IOFactory.Instance.CreateDirectoryValidator();
            string folderPath = validator.GetAccessDeniedFolderPath(databasePath);
            System.Diagnostics.Process.Start(folderPath);
        }

        /// <summary>
        /// Composes the message by filling a string-table format string with four arguments, in
        /// order: the permission text, a newline, the settings-folder text and the question. The
        /// box offers OK and Cancel, which ShowAccessDeniedDialog checks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static DSUtilities.CustomMessageBox.CustomMessageBox CreateAccessDeniedMessageBox() {
            string message = string.Format(ResourceLookup.StringTable.GetString(866), new object[] {
                    AutoFtpManager.StringResources.Strings.YouDoNotHaveEnoughPermissionsTo,
                    System.Environment.NewLine,
                    AutoFtpManager.StringResources.Strings.TheSettingsFolder,
                    AutoFtpManager.StringResources.Strings.WouldYouLikeToChangeItsAccessPermission
                });

            DSUtilities.CustomMessageBox.CustomMessageBox messageBox = new DSUtilities.CustomMessageBox.CustomMessageBox();
            messageBox.Title = AutoFtpManager.StringResources.Strings.ChangeAccessPermission;
            messageBox.Message = message;
            messageBox.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Exclamation;
            messageBox.DialogButtons = DSUtilities.CustomMessageBox.CustomMessageBoxButtons.OKCancel;
            return messageBox;
        }

        /// <summary>
        /// Wraps the current native handle of this window each time it is called. Before the window
        /// has a handle, the wrapped value is IntPtr.Zero.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private Win32Window GetOwnerWindow() {
            return new Win32Window(new System.Windows.Interop.WindowInteropHelper(this).Handle);
        }

        /// <summary>
        /// Only a Yes answer leads to RebootSystem being called with flag value 2. Any other answer
        /// just returns, and startup still ends because TryInitializeDatabase returns false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void ShowDatabaseInUseDialog() {
            DSUtilities.CustomMessageBox.CustomMessageBox messageBox = MainWindow2.CreateDatabaseInUseMessageBox();
            DSUtilities.CustomMessageBox.CustomDialogResult result = messageBox.ShowDialog();
            if (result == DSUtilities.CustomMessageBox.CustomDialogResult.Yes) {
                MainWindow2.RebootSystem(2);
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static DSUtilities.CustomMessageBox.CustomMessageBox CreateDatabaseInUseMessageBox() {
            string message = string.Format(ResourceLookup.StringTable.GetString(906), AutoFtpManager.StringResources.Strings.ApplicationDatabaseFileIsOpenByAnotherProgram, System.Environment.NewLine, AutoFtpManager.StringResources.Strings.PleaseRestartYourSystemAndTryAgain);
            DSUtilities.CustomMessageBox.CustomMessageBox messageBox = new DSUtilities.CustomMessageBox.CustomMessageBox();
            messageBox.Message = message;
            messageBox.Title = AutoFtpManager.StringResources.Strings.RebootSystem;
            messageBox.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Exclamation;
            messageBox.DialogButtons = DSUtilities.CustomMessageBox.CustomMessageBoxButtons.YesNo;
            return messageBox;
        }

        /// <summary>
        /// Opens the current process token, and enables in it one privilege whose name is read from
        /// the string table. It then calls ExitWindowsEx with the given exitFlags. The results of
        /// the native calls are not checked, so ExitWindowsEx runs even if an earlier step did not
        /// succeed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void RebootSystem(int exitFlags) {
            NativeMethods2.NativeTokenPrivileges privileges;
            System.IntPtr tokenHandle = System.IntPtr.Zero;
            NativeMethods2.OpenProcessToken(NativeMethods2.GetCurrentProcess(), 40, ref tokenHandle);
            privileges.Count = 1;
            // Luid is given a value before it is passed by ref to LookupPrivilegeValue, because C#
            // requires a struct field to be definitely assigned before it can be passed by ref.
            privileges.Luid = 0L;
            privileges.Attr = 2;
            NativeMethods2.LookupPrivilegeValue(null, ResourceLookup.StringTable.GetString(934), ref privileges.Luid);
            NativeMethods2.AdjustTokenPrivileges(tokenHandle, false, ref privileges, 0, System.IntPtr.Zero, System.IntPtr.Zero);
            // The second argument, the reason code, is passed as 0.
            NativeMethods2.ExitWindowsEx(exitFlags, 0);
        }

        /// <summary>
        /// Clears the cached time zone data so that later local-time conversions pick up the new
        /// system clock and zone settings instead of stale cached values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void OnSystemTimeChanged(object sender, System.EventArgs args) {
            System.TimeZoneInfo.ClearCachedData();
        }

        /// <summary>
        /// Default means "use the stored setting". Any explicit language is written to the settings
        /// first, so a later start with Default reuses it. Only the six listed languages are
        /// accepted. Any other value, including a stored value of Default, hits the switch's
        /// default case and throws ArgumentOutOfRangeException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void ApplyLanguage(AfmDatabaseLayer.ApplicationLanguage language) {
            AfmDatabaseLayer.ApplicationLanguage selectedLanguage;
            if (language == AfmDatabaseLayer.ApplicationLanguage.Default) {
                selectedLanguage = AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings.Language;
            } else {
                selectedLanguage = language;
                // Persisting the explicit choice here makes it the stored language from then on,
                // even though this call already applies it.
                MainWindow2.SaveLanguageSetting(language);
            }

            AfmDatabaseLayer.ApplicationLanguage effectiveLanguage = selectedLanguage;
            switch (effectiveLanguage) {
                case AfmDatabaseLayer.ApplicationLanguage.English:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(26));
                    break;
                case AfmDatabaseLayer.ApplicationLanguage.French:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(40));
                    break;
                case AfmDatabaseLayer.ApplicationLanguage.German:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(54));
                    break;
                case AfmDatabaseLayer.ApplicationLanguage.Japanese:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(68));
                    break;
                case AfmDatabaseLayer.ApplicationLanguage.Russian:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(82));
                    break;
                case AfmDatabaseLayer.ApplicationLanguage.Spanish:
                    MainWindow2.SetCulture(ResourceLookup.StringTable.GetString(96));
                    break;
                // Thrown during construction, before the window is built, so an unrecognized
                // language stops startup.
                default:
                    throw new System.ArgumentOutOfRangeException();
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void SaveLanguageSetting(AfmDatabaseLayer.ApplicationLanguage language) {
            AfmDatabaseLayer.IApplicationSettings settings = AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings;
            settings.Language = language;
            AfmDatabaseLayer.ApplicationSettingsManager.Instance.UpdateApplicationSettings(settings);
        }

        /// <summary>
        /// Sets both the formatting culture and the UI (resource) culture of the calling thread to
        /// the same new CultureInfo. Other threads are not affected.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void SetCulture(string cultureName) {
            System.Threading.Thread.CurrentThread.CurrentCulture = (System.Threading.Thread.CurrentThread.CurrentUICulture = new System.Globalization.CultureInfo(cultureName));
        }

        /// <summary>
        /// The icon is set only for OS versions newer than 6.0. Example: 6.1 passes because its
        /// minor version is above 0, 10.0 passes because its major version is above 6, and 6.0 or
        /// 5.1 keep the default icon.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetWindowIcon() {
            System.Version osVersion = System.Environment.OSVersion.Version;
            if (osVersion.Major > 6 || (osVersion.Major == 6 && osVersion.Minor > 0)) {
                System.Uri iconUri = new System.Uri(ResourceLookup.StringTable.GetString(976), System.UriKind.RelativeOrAbsolute);
                this.Icon = System.Windows.Media.Imaging.BitmapFrame.Create(iconUri);
            }
        }

        /// <summary>
        /// Builds the tray's WinForms context menu from CreateTrayMenuItems, shows the icon with
        /// the product's long name as its tooltip, and listens for mouse presses on it. This must
        /// run before GetSecondTrayMenuItem is used, because that method reads this icon's menu.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void InitializeTrayIcon() {
            System.Windows.Forms.ContextMenu contextMenu = new System.Windows.Forms.ContextMenu();
            System.Collections.Generic.List<System.Windows.Forms.MenuItem> menuItems = this.CreateTrayMenuItems();
            contextMenu.MenuItems.AddRange(menuItems.ToArray());
            this.trayIcon = new System.Windows.Forms.NotifyIcon();
            this.trayIcon.Icon = AutoFtpManager.Properties.Resources.AFMSysTryIcon;
            this.trayIcon.ContextMenu = contextMenu;
            this.trayIcon.Text = AutoFtpManager.ProductInformation.LongName;
            this.trayIcon.Visible = true;
            this.trayIcon.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnTrayIconMouseDown);
            // Index 1 is the Purchase entry, so the Purchase item appears only while the license
            // is not activated.
            this.GetSecondTrayMenuItem().Visible = !MainWindow2.IsLicenseActivated();
        }

        /// <summary>
        /// Handles only the left button; a null args value is treated like a left click. The window
        /// is brought forward, and the profile wizard opens only when there are no transfer
        /// profiles and no dialog or secondary window is already open.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void OnTrayIconMouseDown(object sender, System.Windows.Forms.MouseEventArgs args) {
            if (args != null && args.Button != System.Windows.Forms.MouseButtons.Left) {
                return;
            }

            this.BringToFront();
            if (!this.HasTransferProfiles() && !MainWindow2.IsUiBusy()) {
                this.ShowCreateProfileWizard();
            }
        }

        /// <summary>
        /// True when the UI services report an open dialog, or when other application windows are
        /// open. This stops the profile wizard from opening on top of them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static bool IsUiBusy() {
            return FtpTransferCore.UiControls.UiServices.IsAnyDialogOpen() || MainWindow2.HasOpenSecondaryWindows();
        }

        /// <summary>
        /// Counts the application's WPF windows. Example: one window, the main one, returns false.
        /// Two windows where the second is the clipboard manager also return false. Two windows
        /// with any other second window, three or more windows, or zero windows return true.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static bool HasOpenSecondaryWindows() {
            System.Windows.Application application = System.Windows.Application.Current;
            if (application.Windows.Count == 1 || application.Windows.Count == 2 && application.Windows[1] is AFMUIControls.ClipboardMonitor.ClipboardManager) {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Item order is fixed: Help, Purchase, About, a string-table entry, Open and Exit.
        /// InitializeTrayIcon relies on Purchase being at index 1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private System.Collections.Generic.List<System.Windows.Forms.MenuItem> CreateTrayMenuItems() {
            System.Collections.Generic.List<System.Windows.Forms.MenuItem> menuItems = new System.Collections.Generic.List<System.Windows.Forms.MenuItem>();
            menuItems.Add(new System.Windows.Forms.MenuItem(AutoFtpManager.StringResources.Strings.Help3, new System.EventHandler(this.OnHelpMenuClicked)));
            menuItems.Add(new System.Windows.Forms.MenuItem(AutoFtpManager.StringResources.Strings.Purchase, new System.EventHandler(this.OpenPurchasePage)));
            menuItems.Add(new System.Windows.Forms.MenuItem(AutoFtpManager.StringResources.Strings.About, new System.EventHandler(this.OnAboutMenuClicked)));
            // This entry is created with text only and no click handler, so selecting it runs no
            // code here.
            menuItems.Add(new System.Windows.Forms.MenuItem(ResourceLookup.StringTable.GetString(1040)));
            menuItems.Add(new System.Windows.Forms.MenuItem(AutoFtpManager.StringResources.Strings.OpenAutoFTPManager, new System.EventHandler(this.OnOpenAutoFtpManagerClicked)));
            menuItems.Add(new System.Windows.Forms.MenuItem(AutoFtpManager.StringResources.Strings.ExitAutoFTPManager, new System.EventHandler(this.OnExitRequested)));
            return menuItems;
        }

        /// <summary>
        /// Same behavior as a left click on the tray icon: the window comes forward, and the
        /// profile wizard opens only if there are no profiles and no other UI is open.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void OnOpenAutoFtpManagerClicked(object sender, System.EventArgs args) {
            this.BringToFront();
            if (!this.HasTransferProfiles() && !MainWindow2.IsUiBusy()) {
                this.ShowCreateProfileWizard();
            }
        }

        /// <summary>
        /// Depends on the item order from CreateTrayMenuItems, and on trayIcon already being
        /// created.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private System.Windows.Forms.MenuItem GetSecondTrayMenuItem() {
            return this.trayIcon.ContextMenu.MenuItems[1];
        }

        /// <summary>
        /// The preferred minimum is 600 scaled by the vertical DPI factor. If the primary screen is
        /// shorter than that, the minimum becomes the screen height less the taskbar height.
        /// Example: with a factor of 1.25 the target is 750. On a 720-high screen whose working
        /// area ends at 680, the taskbar is 40, so MinHeight becomes 680.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetMinimumWindowHeight() {
            double minimumHeight = 600 * DSUtilities.DpiScaleFactors.ScaleFactorY;
            if (System.Windows.SystemParameters.PrimaryScreenHeight < minimumHeight) {
                System.Drawing.Rectangle screenBounds = System.Windows.Forms.Screen.PrimaryScreen.Bounds;
                int taskbarHeight = screenBounds.Bottom - System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Bottom;
                this.MinHeight = System.Windows.SystemParameters.PrimaryScreenHeight - taskbarHeight;
            } else {
                this.MinHeight = minimumHeight;
            }
        }

        /// <summary>
        /// Gives the shared profile manager the database layer instance that TryInitializeDatabase
        /// initialized.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void InitializeProfileManager() {
            AfmDatabaseLayer.ProfileManager.Instance.Initialize(AfmDatabaseLayer.DatabaseLayer.Instance);
        }

        /// <summary>
        /// Only creates the page objects. Nothing here places them in the window's grid.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void CreatePages() {
            this.startupPage = MainWindow2.CreateStartupPage();
            this.transferTabControl = new AFMUIControls.TransferTabControl.TransferTabControl();
            this.profileInfoPage = new AFMUIControls.ProfileInformationPage.ProfileInformationPage();
            // The schedule overview page starts from the page state saved in the application
            // settings.
            this.scheduleOverviewPage = new AFMUIControls.ScheduleOverview.ScheduleOverviewPage(MainWindow2.GetScheduleOverviewPageState());
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static AfmDatabaseLayer.ScheduleOverviewPageState GetScheduleOverviewPageState() {
            return AfmDatabaseLayer.ApplicationSettingsManager.Instance.ApplicationSettings.ScheduleOverviewPageState;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static AFMUIControls.StartupPage CreateStartupPage() {
            AFMUIControls.StartupPage page = new AFMUIControls.StartupPage();
            page.Content = AutoFtpManager.StringResources.Strings.AutoFtpManagerMakesItEasy;
            return page;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void InitializeProductServices() {
            DSUtilities.ProductServices.Instance.Initialize(this.CreateProductInformation());
        }

        /// <summary>
        /// Gathers images, identifiers, names, links and license details into one object for the
        /// product services singleton. IsRegistered, UserName and SerialNumber are read once, when
        /// this object is built. CurrentVersion comes from the assembly that declares this window's
        /// runtime type, which is this sealed class's assembly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private DSUtilities.ProductInformation CreateProductInformation() {
            DSUtilities.ProductInformation productInformation = new DSUtilities.ProductInformation {
                AboutDlgSideBarImage = AutoFtpManager.Properties.Resources.AfmSidebar_117x268,
                Icon = AutoFtpManager.Properties.Resources.AFMIcon_32x32,
                ProductID = (int)AutoFtpManager.ProductInformation.Id,
                ShoppingCartId = AutoFtpManager.ProductInformation.ShoppingCartId,
                IsRegistered = MainWindow2.IsLicenseActivated(),
                SupplementaryInstruction = AFMUIControls.StringResources.Strings.AdvanceFtpClientToAutomateYouFileTransfer,
                LongName = AutoFtpManager.ProductInformation.LongName,
                ProductShortName = AutoFtpManager.ProductInformation.ShortName,
                Version = AutoFtpManager.ProductInformation.VersionForTalneVelLinks,
                SupportForumURL = AutoFtpManager.ProductInformation.SupportForumLink,
                ShowSystemInformationLink = true,
                ShowTechnicalSupportLink = true,
                IsUpgradeDiscounted = true,
                CurrentVersion = this.GetType().Assembly.GetName().Version,
                UserName = Configuration.ApplicationSettingsWatcher.Instance.GetUserName(),
                SerialNumber = Configuration.ApplicationSettingsWatcher.Instance.GetSerialNumber()
            };
            return productInformation;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static bool IsLicenseActivated() {
            return Configuration.ApplicationSettingsWatcher.Instance.IsLicenseActivated;
        }

        /// <summary>
        /// Sets the process-wide WinForms ToolStripManager renderer. This affects every WinForms
        /// tool strip and menu strip that uses the manager's renderer, not just this window's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void ApplyToolStripRenderer() {
            Themes.DSRenderer renderer = new Themes.DSRenderer {
                ThemeType = Themes.ThemeStyle.Custom_2
            };

            renderer.SetTheme(Themes.RendererTheme.CustomTheme_1);
            renderer.ShowToolStripBorder = false;
            // Border drawing is turned off before the renderer is installed globally.
            System.Windows.Forms.ToolStripManager.Renderer = renderer;
        }

        /// <summary>
        /// Obtains the appearance monitor from the factory's shared instance and keeps it in
        /// appearanceMonitor for the window's lifetime.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void InitializeAppearanceMonitor() {
            this.appearanceMonitor = DSUtilities.WindowsAppearanceMonitorFactory.Instance.GetWindowsAppearanceMonitor();
        }
    }
}
