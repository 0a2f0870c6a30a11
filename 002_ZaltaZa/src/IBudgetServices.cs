/*
 * Declares budget operations for a WCF REST endpoint: header and balance reads, lock configuration
 * by project or company, and recording consumption, with every reply written as JSON. Two method
 * names are overloaded, so each second overload carries its own operation name, which also becomes
 * its URL segment.
 */
using System.Collections.Generic;
using System.ServiceModel;
using System.ServiceModel.Web;
using CyreVan.BudgetManagement;
using HighriseResponse;

namespace ZaltaZa
{
    /// <summary>
    /// webHttp JSON contract: one parameter comes wrapped in a JSON POST body; several come in the
    /// query string of a GET.
    /// </summary>
    [ServiceContract]
    public interface IBudgetServices
    {
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        string getVersion();

        /// <summary>
        /// Called as GetBudgetHeader?ProjNo=5&amp;TaskNo=2; a value that does not parse as an
        /// integer fails the request before the service runs.
        /// </summary>
        [OperationContract]
        [WebGet(ResponseFormat = WebMessageFormat.Json)]
        BudgetHeaderResponse GetBudgetHeader(int ProjNo, int TaskNo);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BudgetBalanceResponse GetBudgetBalance(string BudgetHeadId);

        /// <summary>
        /// WCF rejects two operations with one name, so this overload is posted to
        /// GetBudgetBalanceById with a number, {"BudgetHeadId":12}, while the string one takes
        /// {"BudgetHeadId":"12"} at GetBudgetBalance.
        /// </summary>
        [OperationContract(Name = "GetBudgetBalanceById")]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BalanceBudgetEntity GetBudgetBalance(int BudgetHeadId);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BudgetLockResponse GetBudgetConfig(int ProjNo);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BudgetLockResponse GetCompanyBudgetConfig(int Company_No);

        [OperationContract]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse ConsumeBudget(BudgetConsumeRecovery _BudgetConsumeRecovery);

        [OperationContract(Name = "ConsumeBudgetList")]
        [WebInvoke(Method = "POST", BodyStyle = WebMessageBodyStyle.WrappedRequest, RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        BaseResponse ConsumeBudget(List<BudgetConsumeRecovery> _lstBudgetConsumeRecovery);
    }
}
