/*
 * Hosts the periodic synchronization as a Windows service and records its lifecycle in a dedicated
 * event log. The constructor registers the event source if needed. OnStart reads the interval,
 * starts a repeating timer and then runs a first sync itself, and each OnTimer tick runs another.
 * Every sync path catches its own errors into the service log and removes the desktop notification
 * afterwards, so one failing run does not stop later ticks.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.ServiceProcess;
using System.Timers;
using LanteNoDll;

namespace LanteNoService
{
    /// <summary>
    /// Windows service that syncs once at start, then again on every timer tick; the interval comes
    /// from LanteNoService.config under _baseDir, or 60 minutes when absent.
    /// </summary>
    public class ServiceLanteNo : ServiceBase
    {
        private System.Diagnostics.EventLog myEventLog;
        /// <summary>
        /// Incremented after each entry is written, so entries get ids 0, 1, 2 in write order for
        /// the life of this instance.
        /// </summary>
        private int eventId = 0;
        private IContainer components;

        private string eventSourceName = "LanteNo";
        private string logName = "LanteNo Event Log";

        private static string _baseDir = @"C:\Users\Public\LanteNo";

        public ServiceLanteNo()
        {
            InitializeComponent();

            myEventLog = new System.Diagnostics.EventLog();
            // The source is created only when missing, and CreateEventSource binds it to logName,
            // creating that log if needed.
            if (!System.Diagnostics.EventLog.SourceExists(eventSourceName))
            {
                System.Diagnostics.EventLog.CreateEventSource(
                    eventSourceName, logName);
            }

            myEventLog.Source = eventSourceName;
            myEventLog.Log = logName;
            myEventLog.WriteEntry("Creating service", EventLogEntryType.Information, eventId++);
        }

        protected override void OnStart(string[] args)
        {
            try
            {
                LanteNoLogger.MyLogger.InfoService("STARTED");
                myEventLog.WriteEntry("Starting service", EventLogEntryType.Information, eventId++);

                string configFile = Path.Combine(_baseDir, @"LanteNoService.config");
                // Default used when the file is absent or holds no INTERVAL line.
                int minutes = 60;

                if (File.Exists(configFile))
                {
                    LanteNoLogger.MyLogger.InfoService("Config file found.");
                    LanteNoLogger.MyLogger.InfoService("Reading config file...");

                    string[] configLines = File.ReadAllLines(configFile);
                    for (int k = 0; k < configLines.Length; k++)
                    {
                        string configLine = configLines[k];
                        if (configLine.Length > 0)
                        {
                            // lignes non commentées
                            if (!configLine.Contains("//"))
                            {
                                // Any line containing "//" anywhere was skipped above. Here the
                                // key matches in any case and at any position, and a later
                                // matching line overrides an earlier one.
                                if (configLine.ToUpper().Contains("INTERVAL="))
                                {
                                    // Takes the text between the first and second '=', so
                                    // "Interval=15" gives 15 minutes. TryParse sets minutes to 0
                                    // on failure, so the reset to 60 is needed, as for
                                    // "INTERVAL=abc".
                                    if (!Int32.TryParse(configLine.Split('=')[1], out minutes))
                                    {
                                        minutes = 60;
                                    }
                                    LanteNoLogger.MyLogger.InfoService("Setting INTERVAL = " + minutes.ToString());
                                }
                            }
                        }
                    }
                }
                else
                {
                    LanteNoLogger.MyLogger.InfoService("Any config file found.");
                }

                System.Timers.Timer timer = new System.Timers.Timer();
                // Converts minutes to milliseconds: 15 gives 900000 ms, and the default 60 gives
                // 3600000 ms.
                timer.Interval = 60000 * minutes;
                timer.Elapsed += new ElapsedEventHandler(this.OnTimer);
                // Started before the first sync, so the first tick is counted from this point
                // rather than from when that sync ends.
                timer.Start();

                // Runs on the service start thread, so OnStart returns only after this first sync
                // finishes or fails.
                SuiteEntrepriseManager.ExecuteSync(null);
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.InfoService("ERROR SERVICE void OnStart(string[] args)");
                LanteNoLogger.MyLogger.InfoService(ex.Message);
            }
            finally
            {
                SuiteEntrepriseManager.RemoveDesktopNotification();
            }
        }

        /// <summary>
        /// Raised by the timer on a thread-pool thread. Errors are logged and swallowed so the
        /// timer keeps firing.
        /// </summary>
        public void OnTimer(object sender, System.Timers.ElapsedEventArgs args)
        {
            try
            {
                SuiteEntrepriseManager.ExecuteSync(null);
            }
            catch (Exception ex)
            {
                LanteNoLogger.MyLogger.InfoService("ERROR SERVICE void OnTimer(object sender, System.Timers.ElapsedEventArgs args)");
                LanteNoLogger.MyLogger.InfoService(ex.Message);
            }
            finally
            {
                SuiteEntrepriseManager.RemoveDesktopNotification();
            }
        }

        protected override void OnStop()
        {
            LanteNoLogger.MyLogger.InfoService("STOPPED");
            LanteNoLogger.MyLogger.InfoService(" ");
            myEventLog.WriteEntry("Stopping service", EventLogEntryType.Information, eventId++);
        }

        protected override void OnShutdown()
        {
            myEventLog.WriteEntry("Shutdown service", EventLogEntryType.Information, eventId++);
            base.OnShutdown();
        }

        protected override void Dispose(bool disposing)
        {
            // components is created in InitializeComponent and is disposed only on an explicit
            // Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ServiceName = "ServiceLanteNo";
        }
    }
}
