/*
 * Holds one alert's data: recipient name, mobile number and email address, the SMS and email
 * bodies, an OTP and a user name or password. Every member is a plain settable string with no
 * checks, so unset members stay null.
 */
namespace CyreVan
{
    public class AlertSMSEmail
    {
        public string Name
        {
            get;
            set;
        }
        public string MobileNo
        {
            get;
            set;
        }
        public string ToEmail
        {
            get;
            set;
        }
        public string EmailBody
        {
            get;
            set;
        }
        public string SMSBody
        {
            get;
            set;
        }
        public string OTP
        {
            get;
            set;
        }
        public string UserNameOrPassword
        {
            get;
            set;
        }
    }
}
