/*
 * Exposes the error log repository as three ASMX web methods, each building its own
 * ErrorLogRepository and returning its result unchanged. WriteErrorLog and WriteErrorLogging pass
 * an ErrorMessage and an opaque userState object to the repository's insert-or-update calls. The
 * first returns a bool, the second an int. GetErrorLogDetails forwards its filters and returns a
 * DataTable.
 */
using System;
using System.Data;
using System.Web.Services;
using System.Data.SqlClient;
using ZaltaZa.ErrorHandler;

namespace ZaltaZa
{
    /// <summary>
    /// Summary description for ErrorLogService
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class ErrorLogService : System.Web.Services.WebService
    {
        #region "Method to Get and Insert Error details for module"
        [WebMethod]
        public bool WriteErrorLog(ErrorMessage objErrorDetails, object userState)
        {
            ErrorLogRepository objErrorLog = new ErrorLogRepository();
            return objErrorLog.InsertUpdateErrorLog(objErrorDetails, userState);
        }
        #endregion

        #region "Method to Get and Insert Error details for module"
        [WebMethod]
        public int WriteErrorLogging(ErrorMessage objErrorDetails, object userState)
        {

            ErrorLogRepository objErrorLog = new ErrorLogRepository();
            return objErrorLog.InsertUpdateErrorLogging(objErrorDetails, userState);
        }
        #endregion

        #region "Method to Get and Insert Error details for module"
        /// <summary>
        /// The date range and other filters are passed on as given; no range, order or null check
        /// is made at this level.
        /// </summary>
        [WebMethod]
        public DataTable GetErrorLogDetails(string moduleName, int ErrorMessageID, DateTime fromdate, DateTime todate,string moduleVersion,string ErrorMessage)
        {
            ErrorLogRepository objErrorLog = new ErrorLogRepository();
            return objErrorLog.GetErrorLogDetails(moduleName, ErrorMessageID, fromdate, todate,  moduleVersion,ErrorMessage);
        }
        #endregion
    }
}
