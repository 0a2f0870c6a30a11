/*
 * Publishes the document repository's operations as ASMX web methods for SOAP clients. Each method
 * builds its own DocumentManagementRepository from ZaltaZa.DocumentManagementDL and returns its
 * result unchanged. Validation, storage and the meaning of the positional DocParam lists therefore
 * rest with that repository. Counts and ids come back as int and queries as DataSet.
 */
using System.Collections.Generic;
using System.Data;
using System.Web;
using System.Web.Services;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using ZaltaZa.DocumentManagementDL;
using System.Xml.Serialization;
using ZaltaZa.DataService;
using System.Data.SqlClient;
using System.Data.OleDb;

namespace ZaltaZa
{
    /// <summary>
    /// Summary description for DocumentManagementService1
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class DocumentManagementService1 : System.Web.Services.WebService
    {

        /// <summary>
        /// DocParam is a positional list of strings, the same shape the sales, purchase and user
        /// log methods take, so the order of its entries must match what the repository reads.
        /// </summary>
        [WebMethod]
        public int SaveDocument(List<string> DocParam, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.SaveDocument(DocParam, GUID);
        }
        /// <summary>
        /// Takes only the record id and GUID; no file name or folder is checked at this level.
        /// </summary>
        [WebMethod]
        public int RemoveDocument(int intDocId, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.RemoveDocument(intDocId, GUID);
        }

        [WebMethod]
        public DataSet GetDocumentDetails(string strDocType, int intDocRef, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.GetDocumentDetails(strDocType, intDocRef, GUID);
        }

        [WebMethod]
        public DataSet GetDocumentPath(int intDocTypeId, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.GetDocumentPath(intDocTypeId, GUID);
        }

        [WebMethod]
        public int SaveSalesDocumentInsertUpdate(List<string> DocParam, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.SaveSalesDocumentInsertUpdate(DocParam, GUID);
        }

        /// <summary>
        /// The web method name carries a '1' suffix while the repository call does not, so SOAP
        /// clients must call GetSalesDocumentDetails1.
        /// </summary>
        [WebMethod]
        public DataSet GetSalesDocumentDetails1(int intEntityType, int intEntityId, string strDocType, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.GetSalesDocumentDetails(intEntityType, intEntityId, strDocType, GUID);
        }

        [WebMethod]
        public DataSet GetPurchaseDocumentDetails(int intDocTypeId, int intDocRef, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.GetPurchaseDocumentDetails(intDocTypeId, intDocRef, GUID);
        }


        [WebMethod]
        public int SavePurchaseDocumentInsertUpdate(List<string> DocParam, int GUID)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.SavePurchaseDocumentInsertUpdate(DocParam, GUID);
        }

        /* For User Log*/
        [WebMethod]
        public int UserLogsInsert(List<string> DocParam)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.UserLogsInsert(DocParam);
        }

        /// <summary>
        /// The result goes through ToString, so the SOAP return type is string whatever the
        /// repository yields.
        /// </summary>
        [WebMethod]
        public string UserLogsLogout(List<string> DocParam)
        {
            DocumentManagementRepository objDocument = new DocumentManagementRepository();
            return objDocument.UserLogsLogout(DocParam).ToString();
        }
    }
}
