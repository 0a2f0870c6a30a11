/*
 * Appends timestamped lines to a per-day log file under the application's AppLog folder, reached
 * through one lazily created shared instance. GetInstance and Log lock the same static padlock
 * object, so creating the instance and writing to the file cannot run at the same time across
 * threads. Logging is switched on or off by the IsTrackActive app setting, which Log reads on
 * every call.
 */
using System;
using System.Configuration;
using System.IO;
using System.Web;
using System.Web.Hosting;
using System.Web.Security;
using System.Web.UI;
namespace ZaltaZa
{
    internal sealed class Logger
    {
        private Logger()
        {

        }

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
        public bool IsTrackActive = false;
        //log functions

        public void Log(string strContent)
        {
            // A missing setting gives null, which Convert.ToBoolean turns into false, so nothing
            // is logged; a value other than true or false throws FormatException to the caller.
            if (Convert.ToBoolean(ConfigurationManager.AppSettings["IsTrackActive"]) )
            {   //Access the AppLog Folder
                string directoryPath = Path.Combine(HostingEnvironment.ApplicationPhysicalPath, "AppLog");
                if (!Directory.Exists(directoryPath))
                {
                    Directory.CreateDirectory(directoryPath);
                }
                //Create the Log Files in AppLog
                string fileName = Path.Combine(HostingEnvironment.ApplicationPhysicalPath, "AppLog", (string.Format("{0:yyyy-MM-dd}", DateTime.Now) + " LogMarketingAppService.log"));
                // Each line is local time to the second, two underscores, then the message.
                string stringToWrite = string.Format("{0:yyyy-MM-dd HH:mm:ss} __ {1}", DateTime.Now, strContent);

                // One writer at a time: a second open of the file while the first writes throws.
                lock (padlock)
                {
                    if (!File.Exists(fileName))
                    {
                        using (StreamWriter streamwriter = File.CreateText(fileName))
                        {
                            streamwriter.WriteLine(stringToWrite);
                        }
                    }

                    else
                    {

                        using (StreamWriter w = File.AppendText(fileName))
                        {
                            w.WriteLine(stringToWrite);
                        }

                    }
                }

            }
        }

        static Logger logInstance = null;

        static readonly object padlock = new object();
    }
}
