/*
 * Connects the main window's markup-created elements to fields and event handlers, and supplies
 * small helpers and holder objects used elsewhere in the window's class. While the window's markup
 * loads, WPF calls Connect once for each numbered element. Each case stores that element in a
 * field, attaches handlers to it, or both. Each nested holder class keeps the owning window plus
 * captured values, so a method with no arguments or one argument can later forward them to one of
 * the window's handlers. The static constructor creates the four routed commands before any window
 * instance exists.
 */
namespace ApplicationShell
{
    using AFMUIControls.AutomatedTransfers;
    using AFMUIControls.ProfileExplorerControl;
    using AfmDatabaseLayer;
    using System;
    using System.Diagnostics;
    using System.Runtime.CompilerServices;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Input;
    using System.Windows.Markup;
    using TransferProfiles;
    using TransferProfiles.Schedules;

    internal sealed partial class MainWindow2 : Window, IDisposable, IComponentConnector
    {
        /// <summary>
        /// NoInlining keeps this helper as its own stack frame. The result comes entirely from the
        /// transfer tab control, so transferTabControl must be assigned before this runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool IsTransferInProgress()
        {
            return this.transferTabControl.IsAnyTransferInProgress();
        }

        /// <summary>
        /// Runtime type test: true for a QuickConnectProfile or any subclass of it, false for any
        /// other profile and for null.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsQuickConnectProfile(ITransferProfile profile)
        {
            return profile is QuickConnectProfile;
        }

        /// <summary>
        /// Same kind of type test as IsQuickConnectProfile; a null profile gives false.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsAutomatedTransferProfile(ITransferProfile profile)
        {
            return profile is AutomatedTransferProfile;
        }

        /// <summary>
        /// The as operator returns null instead of throwing when item is not a ListViewItemEx, so
        /// callers must check the result; a string item, for example, yields null.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static ListViewItemEx AsListViewItemEx(object item)
        {
            return item as ListViewItemEx;
        }

        /// <summary>
        /// Same null-on-mismatch conversion as AsListViewItemEx; a null item also yields null.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static ListViewItemEx TryCastListViewItemEx(object item)
        {
            return item as ListViewItemEx;
        }

        /// <summary>
        /// True only when the window is neither a MainWindow2 nor a ClipboardManager, so it picks
        /// out every other window. A null window matches neither type test, so it also returns
        /// true.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsNotMainOrClipboardWindow(Window window)
        {
            return (!(window is MainWindow2)) && (!(window is AFMUIControls.ClipboardMonitor.ClipboardManager));
        }

        /// <summary>
        /// Captures a sender and event args together with the owning window, so InvokeOwnerHandler
        /// can replay the automated transfer request where a parameterless delegate is required.
        /// </summary>
        private sealed class RunTransferRequestedHandler
        {
            /// <summary>
            /// Window whose handler receives the replayed call; it must be set before
            /// InvokeOwnerHandler runs.
            /// </summary>
            public MainWindow2 Owner;

            public object sender;

            public AutoFtpManager.RunAutomatedTransferRequestedEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void InvokeOwnerHandler()
            {
                Owner.OnRunAutomatedTransferRequested(this.sender, Args);
            }
        }

        /// <summary>
        /// Holds one schedule guid so MatchesScheduleGuid can serve as a one-argument predicate
        /// over schedules.
        /// </summary>
        private sealed class ScheduleGuidMatcher
        {
            public string scheduleGuid;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public bool MatchesScheduleGuid(ITransferSchedule sch)
            {
                // String == compares by value and is case-sensitive, so "ab" does not match "AB";
                // two null guids do match.
                return sch.Guid == scheduleGuid;
            }
        }

        /// <summary>
        /// Pairs the window with one schedule so RegisterSchedule can pass that schedule to
        /// RegisterAddedSchedule later without arguments.
        /// </summary>
        private sealed class ScheduleActionContext
        {
            public MainWindow2 Owner;

            public ITransferSchedule schedule;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void RegisterSchedule()
            {
                Owner.RegisterAddedSchedule(this.schedule);
            }
        }

        /// <summary>
        /// Holds the profile guid for the owner's WaitForTransfersToTurnOffComputer call.
        /// </summary>
        private sealed class AutomatedTransferContext
        {
            /// <summary>
            /// Both fields must be set before ApplyProfileGuidAction runs, because the guid is read
            /// only at call time.
            /// </summary>
            public MainWindow2 Owner;

            public string profileGuid;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void ApplyProfileGuidAction()
            {
                Owner.WaitForTransfersToTurnOffComputer(this.profileGuid);
            }
        }

        /// <summary>
        /// Keeps a profile name, not a guid, because BringTransferToFront takes the name.
        /// </summary>
        private sealed class ProfileNameActionContext
        {
            public MainWindow2 Owner;

            public string profileName;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void ApplyProfileNameAction()
            {
                Owner.BringTransferToFront(this.profileName);
            }
        }

        /// <summary>
        /// Holds the profile guid for the owner's WaitForTransfersToCloseApplication call.
        /// </summary>
        private sealed class ProfileGuidOperationContext
        {
            /// <summary>
            /// The guid is read when RunProfileGuidOperation runs, so a change to this field before
            /// then changes which profile is passed.
            /// </summary>
            public MainWindow2 Owner;

            public string profileGuid;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void RunProfileGuidOperation()
            {
                Owner.WaitForTransfersToCloseApplication(this.profileGuid);
            }
        }

        /// <summary>
        /// Holds the event args whole and reads ProfileGuid only when ApplyProfileEventGuid runs.
        /// The guid used is therefore whatever the args hold at that moment.
        /// </summary>
        private sealed class ProfileEventContext
        {
            public MainWindow2 Owner;

            public ProfileEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void ApplyProfileEventGuid()
            {
                Owner.RefreshProfileInformation(this.Args.ProfileGuid);
            }
        }

        /// <summary>
        /// Same deferred read as ProfileEventContext, but it forwards the status-change guid to
        /// RefreshAutomatedTransferMenus.
        /// </summary>
        private sealed class AutomatedTransferStatusContext
        {
            public MainWindow2 Owner;

            public AutomatedTransferStatusChangedEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void ApplyStatusChangedProfileGuid()
            {
                Owner.RefreshAutomatedTransferMenus(this.Args.ProfileGuid);
            }
        }

        /// <summary>
        /// Behaves like AsListViewItemEx: input that is not a ListViewItemEx, including null, gives
        /// null.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static ListViewItemEx CastListViewItemEx(object item)
        {
            return item as ListViewItemEx;
        }

        /// <summary>
        /// Looks the schedule up through the shared ProfileManager instance, so the result reflects
        /// that single store rather than anything held by this window.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static ITransferSchedule FindSchedule(string scheduleGuid)
        {
            return ProfileManager.Instance.GetSchedule(scheduleGuid);
        }

        /// <summary>
        /// Treats a null schedule as absent, so callers can test the result of FindSchedule with
        /// it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool HasSchedule(ITransferSchedule schedule)
        {
            return schedule != null;
        }

        /// <summary>
        /// Holds a name to compare profiles against; MatchesOldName ignores case.
        /// </summary>
        private sealed class OldNameMatcher
        {
            public string oldName;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public bool MatchesOldName(ITransferProfile profile)
            {
                // OrdinalIgnoreCase compares characters without culture rules, so "Backup" matches
                // "BACKUP". profile.Name must not be null, while a null oldName simply gives
                // false.
                return profile.Name.Equals(oldName, StringComparison.OrdinalIgnoreCase);
            }
        }

        /// <summary>
        /// Same capture pattern as RunTransferRequestedHandler, but it forwards the stored sender
        /// and args to OnProfileChanged.
        /// </summary>
        private sealed class ProfileChangedHandlerContext
        {
            public MainWindow2 Owner;

            public object sender;
            public ProfileEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void InvokeProfileChangedHandler()
            {
                Owner.OnProfileChanged(this.sender, Args);
            }
        }

        /// <summary>
        /// Captures a delete-schedule request so it can be forwarded later, unchanged, to
        /// OnDeleteScheduleRequested.
        /// </summary>
        private sealed class DeleteScheduleHandlerContext
        {
            public MainWindow2 Owner;

            public object sender;
            public DeleteScheduleEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void InvokeDeleteScheduleHandler()
            {
                Owner.OnDeleteScheduleRequested(this.sender, Args);
            }
        }

        /// <summary>
        /// Although the name is general, this class forwards only to OnProfileCreated.
        /// </summary>
        private sealed class DispatchContext
        {
            public MainWindow2 Owner;

            public object sender;
            public ProfileEventArgs Args;

            [MethodImpl(MethodImplOptions.NoInlining)]
            public void InvokeProfileEventHandler()
            {
                Owner.OnProfileCreated(this.sender, Args);
            }
        }

        /// <summary>
        /// WPF calls this while the window's markup loads, passing the element created for each
        /// connection id. The ids follow the order of named or event-wired elements in the markup,
        /// so adding or reordering elements there renumbers them and this switch must still agree.
        /// DebuggerNonUserCode lets the debugger step over it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        [DebuggerNonUserCode]
        void IComponentConnector.Connect(int connectionId, object target)
        {
            switch (connectionId)
            {
                case 1:
                    // Id 1 is the window itself. Closing takes a CancelEventHandler, so
                    // HandleClosing can set Cancel to keep the window open.
                    this.MainWindowCtrl = (MainWindow2)target;
                    this.MainWindowCtrl.Loaded += new RoutedEventHandler(this.OnWindowLoaded);
                    this.MainWindowCtrl.Activated += new EventHandler(this.OnWindowActivated);
                    this.MainWindowCtrl.LocationChanged += new EventHandler(this.OnWindowLocationChanged);
                    this.MainWindowCtrl.SizeChanged += new SizeChangedEventHandler(this.OnWindowSizeChanged);
                    this.MainWindowCtrl.Closing += new System.ComponentModel.CancelEventHandler(this.HandleClosing);
                    // ContentRendered fires after the first render, which comes after Loaded, so
                    // OnLoaded runs after OnWindowLoaded.
                    this.MainWindowCtrl.ContentRendered += new EventHandler(this.OnLoaded);
                    this.MainWindowCtrl.Deactivated += new EventHandler(this.OnWindowDeactivated);
                    return;
                // Ids 2 to 5 are command bindings, and only their Executed event is hooked here.
                case 2:
                    ((CommandBinding)target).Executed += new ExecutedRoutedEventHandler(this.RefreshAndFocus);
                    return;
                case 3:
                    ((CommandBinding)target).Executed += new ExecutedRoutedEventHandler(this.OnImportProfilesClick);
                    return;
                case 4:
                    ((CommandBinding)target).Executed += new ExecutedRoutedEventHandler(this.OnExportProfilesClick);
                    return;
                case 5:
                    ((CommandBinding)target).Executed += new ExecutedRoutedEventHandler(this.OnOpenHelpClick);
                    return;
                // Elements the class refers to later are stored in fields. Elements that only need
                // a handler are cast inline and not kept.
                case 6:
                    this.FileMnu = (MenuItem)target;
                    this.FileMnu.KeyDown += new KeyEventHandler(this.OnFileMenuKeyDown);
                    return;
                // RefreshAndFocus handles both this menu click and the id 2 binding. That works
                // because ExecutedRoutedEventArgs derives from RoutedEventArgs, so the handler
                // must take RoutedEventArgs or a base of it.
                case 7:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.RefreshAndFocus);
                    return;
                case 8:
                    this.OpenTransferReportsMnu = (MenuItem)target;
                    this.OpenTransferReportsMnu.Click += new RoutedEventHandler(this.OnReportsRequested);
                    return;
                case 9:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnImportProfilesClick);
                    return;
                case 10:
                    this.ExportProfileMnu = (MenuItem)target;
                    this.ExportProfileMnu.Click += new RoutedEventHandler(this.OnExportProfilesClick);
                    return;
                case 11:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnOpenSettings);
                    return;
                case 12:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExitRequested);
                    return;
                case 13:
                    // SubmenuOpened runs OnSelectionChanged every time this menu opens, not only
                    // when a selection changes.
                    this.ProfileMnu = (MenuItem)target;
                    this.ProfileMnu.SubmenuOpened += new RoutedEventHandler(this.OnSelectionChanged);
                    this.ProfileMnu.KeyDown += new KeyEventHandler(this.OnProfileMenuKeyDown);
                    return;
                case 14:
                    this.OpenFileManagerMnu = (MenuItem)target;
                    this.OpenFileManagerMnu.Click += new RoutedEventHandler(this.OnSelectedProfileAction);
                    return;
                case 15:
                    this.StartAutomatedTransferMnu = (MenuItem)target;
                    this.StartAutomatedTransferMnu.Click += new RoutedEventHandler(this.OnStartAutomatedTransferClick);
                    return;
                case 16:
                    this.StopAutomatedTransferMnu = (MenuItem)target;
                    this.StopAutomatedTransferMnu.Click += new RoutedEventHandler(this.OnStopAutomatedTransferClick);
                    return;
                case 17:
                    // Separators are stored in fields, but no handlers are attached to them.
                    this.MnuSeparator1 = (Separator)target;
                    return;
                case 18:
                    this.EditProfileMnu = (MenuItem)target;
                    this.EditProfileMnu.Click += new RoutedEventHandler(this.OnEditProfileClick);
                    return;
                case 19:
                    this.EditScheduleMnu = (MenuItem)target;
                    this.EditScheduleMnu.Click += new RoutedEventHandler(this.OnOpenFileManagerClick);
                    return;
                case 20:
                    this.DeleteScheduleMnu = (MenuItem)target;
                    this.DeleteScheduleMnu.Click += new RoutedEventHandler(this.OnScheduleActionClick);
                    return;
                case 21:
                    this.EnableDisableScheduleMnu = (MenuItem)target;
                    this.EnableDisableScheduleMnu.Click += new RoutedEventHandler(this.OnEnableDisableScheduleClick);
                    return;
                case 22:
                    this.DeleteProfileMnu = (MenuItem)target;
                    this.DeleteProfileMnu.Click += new RoutedEventHandler(this.OnProfileActionClick);
                    return;
                case 23:
                    this.DuplicateProfileMnu = (MenuItem)target;
                    this.DuplicateProfileMnu.Click += new RoutedEventHandler(this.OnQuickConnectClick);
                    return;
                case 24:
                    this.RenameProfileMnu = (MenuItem)target;
                    this.RenameProfileMnu.Click += new RoutedEventHandler(this.OnRenameProfileClick);
                    return;
                case 25:
                    this.MnuSeprator2 = (Separator)target;
                    return;
                case 26:
                    this.ConfigureScheduleMnu = (MenuItem)target;
                    this.ConfigureScheduleMnu.Click += new RoutedEventHandler(this.OnConfigureScheduleClick);
                    // The id 34 menu item and the id 43 button share OpenAboutDialog, as ids 5 and
                    // 32 share OnOpenHelpClick.
                    return;
                case 27:
                    this.CreateNewScheduleMnu = (MenuItem)target;
                    this.CreateNewScheduleMnu.Click += new RoutedEventHandler(this.OnCreateNewScheduleClick);
                    return;
                case 28:
                    this.MnuSeparator3 = (Separator)target;
                    return;
                case 29:
                    this.AddAutomatedTransferRulesMnu = (MenuItem)target;
                    this.AddAutomatedTransferRulesMnu.Click += new RoutedEventHandler(this.OnAddAutomatedTransferRulesClick);
                    return;
                case 30:
                    this.ProfileInfoMnu = (MenuItem)target;
                    this.ProfileInfoMnu.Click += new RoutedEventHandler(this.OnProfileInfoClick);
                    return;
                case 31:
                    this.HelpMnu = (MenuItem)target;
                    this.HelpMnu.KeyDown += new KeyEventHandler(this.OnHelpMenuKeyDown);
                    return;
                case 32:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnOpenHelpClick);
                    return;
                case 33:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OpenPurchasePage);
                    return;
                case 34:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OpenAboutDialog);
                    return;
                case 35:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExitClicked);
                    return;
                case 36:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OpenShoppingCart);
                    return;
                case 37:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExtraMenuItem1Click);
                    return;
                case 38:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExtraMenuItem2Click);
                    return;
                case 39:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExtraMenuItem3Click);
                    return;
                case 40:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExtraMenuItem4Click);
                    return;
                case 41:
                    ((MenuItem)target).Click += new RoutedEventHandler(this.OnExtraMenuItem5Click);
                    return;
                // Ids 42 to 44 are cast to ButtonBase, so any button type placed there in the
                // markup passes the cast.
                case 42:
                    ((ButtonBase)target).Click += new RoutedEventHandler(this.OnBuyNowClicked);
                    return;
                case 43:
                    ((ButtonBase)target).Click += new RoutedEventHandler(this.OpenAboutDialog);
                    return;
                case 44:
                    ((ButtonBase)target).Click += new RoutedEventHandler(this.OnToolbarMenuButtonClick);
                    return;
                case 45:
                    // Stored only, with no handler attached; the rest of the class reads or sets
                    // it through this field.
                    this.ConnectionProfileCtrlClmn = (ColumnDefinition)target;
                    return;
                case 46:
                    // Collapsed and Expanded go to separate handlers, so each transition runs
                    // exactly one of SaveExplorerWidth or RestoreExplorerWidth.
                    this.ProfileExplorerCtrl = (AFMUIControls.ProfileExplorerControl.ProfileExplorerControl)target;
                    this.ProfileExplorerCtrl.Expanded += new EventHandler(this.RestoreExplorerWidth);
                    this.ProfileExplorerCtrl.Collapsed += new EventHandler(this.SaveExplorerWidth);
                    return;
                case 47:
                    this.MainCtrlGrd = (Grid)target;
                    return;
                // Any unlisted id sets connectUnhandled instead of throwing. An element added to
                // the markup without a matching case is therefore left unwired, and only that flag
                // records it.
                default:
                    this.connectUnhandled = true;
                    return;
            }
        }

        /// <summary>
        /// The static constructor runs once, before the first instance is created or any static
        /// member is used, so the four commands exist before any window's markup loads.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        static MainWindow2()
        {
            NewConnectionProfilesCmd = new RoutedCommand();
            ImportProfilesCmd = new RoutedCommand();
            ExportProfilesCmd = new RoutedCommand();
            OpenHelpCmd = new RoutedCommand();
        }
    }
}
