/*
 * Lists, locates, deletes and saves document records on the admin database through one SqlHelper,
 * with each method calling one stored procedure. The list methods map result rows to Document
 * objects. SaveDocument uses an in-out parameter to hand back the record number.
 */
using System;
using System.Collections.Generic;
using CyreVan.DocumentManagement;

namespace DataAccessLayer
{
    public class DocumentManagementRepository
    {
        private SqlHelper objSqlHelper;
        public DocumentManagementRepository()
        {
            objSqlHelper = new SqlHelper(PelnoZo.AdminConnectionString);
        }
        /// <summary>
        /// Documents for one entity, chosen by entity type and id together with GUID.
        /// </summary>
        public List<Document> GetDocumentDetails(int EntityType,int EntityId,int GUID)
        {
            string strSP = @"SP_Web_GetDocumentDetails";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Entity_Type", EntityType);
            parameters.Add("@Entity_Id", EntityId);
            parameters.Add("@GUID", GUID);
            return objSqlHelper.GetSingleDataList<Document>(strSP, ref parameters);
        }
        //GetDocumentPath
        public List<Document> GetDocumentPath(int intDocTypeId, int GUID)
        {
            // Uses the same Document mapping as GetDocumentDetails, keyed by document type and
            // GUID.
            string strSP = @"SP_GetDocumentPath";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@docType_Id", intDocTypeId);
            parameters.Add("@GUID", GUID);
            return objSqlHelper.GetSingleDataList<Document>(strSP, ref parameters);
        }

        public int RemoveDocument(int SrNo, string UserName,int GUID)
        {
            // The deletion time comes from the application server's clock through DateTime.Now,
            // not from the database's clock. It is sent with the user name as who deleted the
            // record.
            string strSP = @"Sp_web_DocumentDelete";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@SrNo", SrNo);
            parameters.Add("@DeletedBy", UserName);
            parameters.Add("@DeletedDate", DateTime.Now);
            parameters.Add("@GUID", GUID);
            return objSqlHelper.ExecuteStoredProcedure(strSP, ref parameters, null);
        }

        public int SaveDocument(Document objDoc)
        {
            string strSP = @"SP_Document_Log_InsertUpdate";
            Dictionary<string, object> parameters;
            List<string> OutParam = new List<string>();
            parameters = new Dictionary<string, object>();
            parameters.Add("@Sr_No", objDoc.Sr_No);
            parameters.Add("@Entity_Type", objDoc.Entity_Type);
            parameters.Add("@Entity_Id", objDoc.Entity_Id);
            parameters.Add("@Remark", objDoc.Remark);
            parameters.Add("@Original_File_Name", objDoc.Original_File_Name);
            parameters.Add("@Uploaded_File_Name", objDoc.Uploaded_File_Name);
            parameters.Add("@Upload_Date", objDoc.Upload_Date);
            parameters.Add("@Uploaded_By", objDoc.Uploaded_By);
            parameters.Add("@Status", objDoc.Status);
            parameters.Add("@Document_Type", objDoc.Document_Type);
            parameters.Add("@Comp_Name", objDoc.Comp_Name);
            parameters.Add("@GUID", objDoc.GUID);
            OutParam.Add("@Sr_No");
            objSqlHelper.ExecuteStoredProcedure(strSP, ref parameters, OutParam);
            return Convert.ToInt32(parameters["@Sr_No"]);
        }
    }
}
