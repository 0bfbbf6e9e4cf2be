/*
 * Prepares and runs a scheduled transfer from the console. Run initializes the database layer and
 * the profile manager, then sets the current thread's culture from the stored application
 * language. If initialization fails, Run returns early and the culture is left unchanged.
 * RunScheduledTransfer looks up a schedule by id and resolves its profile through the profile
 * manager that Run initializes. It then runs that profile through an AutomatedTransferControl and
 * prints the control's status events to the console.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AfmDatabaseLayer;
using AFMUIControls.AutomatedTransfers;
using AutoFtpManager;
using AutoFtpManager.StringResources;
using DSUtilities.Database;
using TransferProfiles;
using TransferProfiles.Schedules;

namespace ScheduledTransfers
{
    using System.Threading;

    internal class ScheduledTransferRunner
    {
        public static void Run()
        {
            if (!TryInitializeDatabase())
            {
                return;
            }

            SetDefaultCulture();
        }

        /// <summary>
        /// Returns true only when both initialization calls complete. Each of the three caught
        /// exceptions prints a localized message and yields false, while any other exception
        /// propagates to the caller.
        /// </summary>
        private static bool TryInitializeDatabase()
        {
            try
            {
                var productName = ProductInformation.LongName;
                var majorVersion = ProductInformation.ProductVersion.Major;
                var loggerName = Strings.Scheduler_MainWindow_Logger;
                // The database layer is initialized first because ProfileManager.Initialize
                // receives it.
                DatabaseLayer.Instance.Init(productName, majorVersion, loggerName);
                ProfileManager.Instance.Initialize(DatabaseLayer.Instance);
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                Console.WriteLine(Strings.YouDoNotHaveEnoughPermissionsTo + Strings.TheSettingsFolder);
            }
            catch (DbFileAccessDeniedException)
            {
                Console.WriteLine(Strings.YouDoNotHaveEnoughPermissionsToAccessTheApplicationDatabaseFile);
            }
            catch (DbFileInUseException)
            {
                Console.WriteLine(Strings.ApplicationDatabaseFileIsOpenByAnotherProgram);
            }
            return false;
        }

        private static void SetDefaultCulture()
        {
            var settings = ApplicationSettingsManager.Instance.ApplicationSettings;
            // Each application language maps to the FtpLanguage value of the same name.
            switch (settings.Language)
            {
                case ApplicationLanguage.English:
                    SetCulture(FtpLanguage.English);
                    break;
                case ApplicationLanguage.Japanese:
                    SetCulture(FtpLanguage.Japanese);
                    break;
                case ApplicationLanguage.Devide:
                    SetCulture(FtpLanguage.Devide);
                    break;
                case ApplicationLanguage.French:
                    SetCulture(FtpLanguage.French);
                    break;
                case ApplicationLanguage.Spanish:
                    SetCulture(FtpLanguage.Spanish);
                    break;
                case ApplicationLanguage.German:
                    SetCulture(FtpLanguage.German);
                    break;
                default:
                    // Any language value not listed above throws here, so a new
                    // ApplicationLanguage member needs its own case.
                    throw new ArgumentOutOfRangeException();
            }
        }

        private static void SetCulture(string cultureName)
        {
            // Setting both CurrentCulture and CurrentUICulture affects formatting and UI-culture
            // resource lookups on this thread only.
            Thread.CurrentThread.CurrentCulture = Thread.CurrentThread.CurrentUICulture =
                new System.Globalization.CultureInfo(cultureName);
        }

        public static void RunScheduledTransfer(string scheduleId)
        {
            var schedule = ProfileManager.Instance.GetSchedule(scheduleId) as WindowsTaskSchedule;
            var selectedProfile = (IAutomatedTransferProfile)ProfileManager.Instance.GetProfile(schedule.ProfileGuid);

            // The name check is case-insensitive and covers automated profiles only, so a profile
            // named "Nightly" matches "NIGHTLY". If no profile matches, nothing is printed and no
            // transfer runs.
            if (ProfileExists(selectedProfile.Name))
            {
                var settings = ApplicationSettingsManager.Instance.ApplicationSettings;
                using (var transferControl = new AutomatedTransferControl(selectedProfile, settings))
                {
                    // The handler is detached before the using block disposes the control.
                    transferControl.StatusChanged += TransferStatusChanged;
                    transferControl.StartTransferInCommandLineMode(true);
                    transferControl.StatusChanged -= TransferStatusChanged;
                }
            }
        }

        private static bool ProfileExists(string profileName)
        {
            return GetProfiles().Any(profile => profile.Name.Equals(profileName, StringComparison.OrdinalIgnoreCase));
        }

        private static IEnumerable<ITransferProfile> GetProfiles() { 
            var profiles = ProfileManager.Instance.TransferProfiles;
            // Filters by runtime type, keeping only AutomatedTransferProfile instances and their
            // subclasses.
            return profiles.Where(profile => profile is AutomatedTransferProfile);
        }

        private static void TransferStatusChanged(object sender, AutomatedTransferStatusChangedEventArgs e)
        {
            // Statuses without a case here print nothing.
            switch (e.Status)
            {
                case Status.Committing:
                    Console.WriteLine(Strings.Transferring);
                    break;
                case Status.Connecting:
                    Console.WriteLine(Strings.Connecting);
                    break;
                // A proxy authentication failure falls through and prints the same
                // connection-failed message.
                case Status.ProxyAuthenticationFailed:
                case Status.ConnectionFailed:
                    Console.WriteLine(Strings.ConnectionFailed);
                    break;
                case Status.Complete:
                    // The sender is cast back to the control so that Complete can report whether
                    // any file was transferred.
                    var transferControl = (AutomatedTransferControl) sender;
                    Console.WriteLine(transferControl.IsAnyFileTransferred ? Strings.TransferCompleted : Strings.NoFilesToTransfer);
                    break;
            }
        }
    }
}
