/*
 * Exposes connection strings from the application's configuration file as static properties, one
 * per named entry, so data classes can build a SqlHelper without reading configuration themselves.
 * Each getter looks its entry up every time it is read, and nothing is stored in the class.
 */
using System.Configuration;

namespace DataAccessLayer
{
    public class PelnoZo
    {
        public static string AdminConnectionString
        {
            get
            {
                // ConnectionStrings gives null for a missing name, so reading ConnectionString
                // then throws NullReferenceException. This holds for every property here.
                return ConfigurationManager.ConnectionStrings["AdminConnectionString"].ConnectionString;
            }
        }
        public static string EngineeringConnectionString
        {
            get
            {
                // The property name and the configuration key differ here: the entry read is
                // "EngConnectionString".
                return ConfigurationManager.ConnectionStrings["EngConnectionString"].ConnectionString;
            }

        }

        public static string ErrorHandlerConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["AdminToolConnectionString"].ConnectionString;
            }
        }

        public static string HRConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["HRConnectionString"].ConnectionString;
            }
        }

        public static string ContractingConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["ContractingConnectionString"].ConnectionString;
            }
        }

        public static string AdminToolConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["AdminToolConnectionString"].ConnectionString;
            }
        }
        public static string AccountConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["AccountConnectionString"].ConnectionString;
            }
        }

        public static string HighriseCustomConnectionString
        {
            get
            {
                return ConfigurationManager.ConnectionStrings["HighriseCustomConnectionString"].ConnectionString;
            }
        }

        public static string PurchaseConnectionString
        {
            get
            {
                // Likewise, the key read is "PurConnectionString", not the property name.
                return ConfigurationManager.ConnectionStrings["PurConnectionString"].ConnectionString;
            }
        }
    }
}
