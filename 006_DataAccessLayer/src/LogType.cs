/*
 * Declares three log entry kinds: informational, message and exception.
 */
using System;
using System.Data.SqlClient;
using System.Web;

namespace DataAccessLayer
{
    enum LogType
    {
        Info,
        Message,
        Exception
    }
}
