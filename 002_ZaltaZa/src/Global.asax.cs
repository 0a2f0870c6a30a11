/*
 * Handles application events, of which only start-up and request start do any work. At start-up
 * the generated settings are read once so their values are loaded from Web.config. Each request
 * then gets CORS headers when the AccessControlAllowOriginUrl setting is present and non-empty. A
 * missing or empty setting leaves requests untouched.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Configuration;

namespace ZaltaZa
{
    public class Global : System.Web.HttpApplication
    {

        protected void Application_Start(object sender, EventArgs e)
        {
            // Settings are read here, where Web.config is at hand; on Mono a first read from a WCF
            // operation's thread misses it and keeps the defaults.
            string licenceServiceUrl = Properties.Settings.Default.ZaltaZa_getfaith_GetFaith;
        }

        protected void Session_Start(object sender, EventArgs e)
        {

        }

        protected void Application_BeginRequest(object sender, EventArgs e)
        {
            // The setting is read on every request, so a change in Web.config takes effect on the
            // next request. An empty value skips all the headers below.
            if (ConfigurationManager.AppSettings["AccessControlAllowOriginUrl"] != null)
            {
                string origin = ConfigurationManager.AppSettings["AccessControlAllowOriginUrl"].ToString();

                if (origin != string.Empty)
                {
                    HttpContext.Current.Response.AddHeader("Access-Control-Allow-Origin", origin);

                    // A preflight OPTIONS request is answered here, and Response.End stops the
                    // pipeline so no service or handler runs for it. Max-Age 172800 seconds lets
                    // the browser cache the preflight for 48 hours.
                    if (HttpContext.Current.Request.HttpMethod == "OPTIONS")
                    {
                        HttpContext.Current.Response.AddHeader("Access-Control-Allow-Headers", "Accept, Content-Type,customHeader");
                        HttpContext.Current.Response.AddHeader("Access-Control-Allow-Methods", "POST,GET,OPTIONS");
                        HttpContext.Current.Response.AddHeader("Access-Control-Max-Age", "172800");
                        HttpContext.Current.Response.AddHeader("Access-Control-Allow-Credentials", "true");
                        HttpContext.Current.Response.AddHeader("Access-Control-Expose-Headers", "customHeader");
                        HttpContext.Current.Response.AddHeader("Content-type", "application/json");
                        HttpContext.Current.Response.End();
                    }
                    else
                    {
                        // Other requests carry on to their handler with these headers already
                        // added.
                        HttpContext.Current.Response.AddHeader("Access-Control-Allow-Headers", "Accept, Content-Type,customHeader");
                        HttpContext.Current.Response.AddHeader("Access-Control-Expose-Headers", "customHeader");
                        HttpContext.Current.Response.AddHeader("Content-type", "application/json");
                    }
                }
            }

        }

        /// <summary>
        /// This handler and the other empty ones take no action, so authentication, unhandled
        /// errors and session events fall to ASP.NET defaults.
        /// </summary>
        protected void Application_AuthenticateRequest(object sender, EventArgs e)
        {

        }

        protected void Application_Error(object sender, EventArgs e)
        {

        }

        protected void Session_End(object sender, EventArgs e)
        {

        }

        protected void Application_End(object sender, EventArgs e)
        {

        }

    }
}
