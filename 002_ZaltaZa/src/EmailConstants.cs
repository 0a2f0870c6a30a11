/*
 * Holds mail settings read from appSettings once, on first use of the class. A missing string key
 * makes ToString throw, which surfaces as a TypeInitializationException, while a missing
 * Server_Port becomes 0.
 */
using System;
using System.Configuration;

namespace ZaltaZa
{
    public static class EmailConstants
    {
        public static string Email_Id = ConfigurationManager.AppSettings["Email_Id"].ToString();
        public static string Subject = ConfigurationManager.AppSettings["Subject"].ToString();
        public static string Server_Name = ConfigurationManager.AppSettings["Server_Name"].ToString();

        public static int Server_Port = Convert.ToInt32(ConfigurationManager.AppSettings["Server_Port"]);

        public static string Password = ConfigurationManager.AppSettings["Password"].ToString();


    }
}
