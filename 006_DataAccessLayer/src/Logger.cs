/*
 * Appends timestamped lines to a per-day text file under the web application's AppLog folder, but
 * only while the IsTrackActive app setting reads as true. One process-wide instance is handed out
 * through GetInstance. A single lock object serialises both that lazy creation and the file
 * writes.
 */
using System;
using System.IO;
using System.Web.Hosting;
using System.Configuration;

namespace DataAccessLayer
{
    sealed class Logger
    {
        private Logger()
        {
        }
        public bool IsTrackActive;
        private static Logger logInstance = null;
        private static readonly object padlock = new object();
        /// <summary>
        /// Every read takes the lock, so the first caller creates the instance and every later
        /// caller gets the same one.
        /// </summary>
        public static Logger GetInstance
        {
            get
            {
                lock (padlock)
                {
                    if (logInstance == null)
                    {
                        logInstance = new Logger();
                    }
                    return logInstance;
                }
            }
        }
        public void Log(String strContent)
        {
            // The setting is re-read on each call. A missing key gives null, which
            // Convert.ToBoolean turns into false; a value other than true or false throws
            // FormatException.
            if (Convert.ToBoolean(System.Configuration.ConfigurationManager.AppSettings["IsTrackActive"]))
            {

                #region  Code to make Log file

                string errorDir = Path.Combine(HostingEnvironment.ApplicationPhysicalPath, "AppLog");
                if (!Directory.Exists(errorDir))
                {
                    Directory.CreateDirectory(errorDir);
                }

                // The name is the current local date in year-month-day form plus a fixed suffix,
                // so writes move to a new file when the date changes.
                string logFile = Path.Combine(HostingEnvironment.ApplicationPhysicalPath, "AppLog", String.Format("{0:yyyy-MM-dd}",
                                 DateTime.Now) + " LogMarketingAppService.log");
                // One writer at a time: a second open of the file while the first writes throws.
                lock (padlock)
                {
                    // The first write of a day creates the file; later writes append to it. Each
                    // line is the timestamp, " __ ", then the content.
                    if (!System.IO.File.Exists(logFile))
                    {
                        using (StreamWriter writer = System.IO.File.CreateText(logFile))
                        {
                            writer.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss} __ {1}", DateTime.Now,
                                                     strContent));
                        }
                    }
                    else
                    {
                        using (StreamWriter writer = System.IO.File.AppendText(logFile))
                        {
                            writer.WriteLine(String.Format("{0:yyyy-MM-dd HH:mm:ss} __ {1}", DateTime.Now,
                                                     strContent));
                        }
                    }
                }
                #endregion

            }
        }
    }
}
