/*
 * Serves lookup lists for auto-suggest and selection fields in the engineering, contracting and
 * purchase areas as script-enabled ASMX web methods. Every method creates a new repository for its
 * area, passes the search prefix and any keys through, and returns the DataSet it gets back. Calls
 * therefore share no state and can come in any order. Several methods take numeric keys packed
 * into a string contextKey, which is converted here; there is no exception handling, so a
 * conversion error or a repository exception is returned to the caller as a fault.
 */
using ZaltaZa.DataService;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Script.Serialization;
using System.Web.Script.Services;
using System.Web.Services;
using System.Data;
using System.ComponentModel;

namespace ZaltaZas
{
    /// <summary>
    /// Summary description for DataService
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.Web.Script.Services.ScriptService]
    public class DataService : System.Web.Services.WebService
    {
        #region "Engineering"

        /// <summary>
        /// Method will get the project list
        /// </summary>
        [WebMethod]
        public DataSet GetProjectist(string strProjectName, string RoleID)
        {
            // The project name text and RoleID are both passed on unchanged as strings.
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            return _EngineeringDataRepository.GetProjectList(strProjectName, RoleID);
        }

        /// <summary>
        /// Will get Category and project wise material list
        /// </summary>
        [WebMethod]
        public DataSet GetMaterialList(string prefixText, string contextKey)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // contextKey must hold an integer; Convert.ToInt32 throws FormatException for text
            // such as "abc" and returns 0 for a null key.
            return _EngineeringDataRepository.GetMaterialList(prefixText, Convert.ToInt32(contextKey));
        }

        /// <summary>
        /// Method will get Labour List
        /// </summary>
        [WebMethod]
        public DataSet GetLabourList(string prefixText, string contextKey)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // Same contextKey rule as GetMaterialList: the string is converted to an int before
            // the lookup.
            return _EngineeringDataRepository.GetLabourList(prefixText, Convert.ToInt32(contextKey));
        }

        /// <summary>
        /// Method will get Labour List based on category and projectId
        /// </summary>
        [WebMethod]
        public DataSet GetLabourListCategoryAndProjectWise(string prefixText, int LibID, int CatId)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // LibID and CatId arrive as ints, so no string parsing happens here.
            return _EngineeringDataRepository.GetLabourListCategoryAndProjectWise(prefixText, LibID, CatId);
        }
        /// <summary>
        /// Method will get Supplier List
        /// </summary>
        [WebMethod]
        public DataSet GetSupplierList(string prefixText, string contextKey)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            return _PurchaseDataRepository.GetSupplierList(prefixText);
        }

        /// <summary>
        /// Method will Get Rate List
        /// </summary>
        [WebMethod]
        public DataSet GetRateList(int Library_Id, string RMName)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            // Library_Id and RMName go straight to the purchase repository; this method takes no
            // prefix text.
            return _PurchaseDataRepository.GetRateList(Library_Id, RMName);
        }
        /// <summary>
        /// Method will Get Equipment List
        /// </summary>
        [WebMethod]
        public DataSet GetEquipmentList(string prefixText, string contextKey)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // contextKey is converted to an int as in the material and labour lookups.
            return _EngineeringDataRepository.GetEquipmentList(prefixText, Convert.ToInt32(contextKey));
        }

        /// <summary>
        /// Method will get the task details
        /// </summary>
        [WebMethod]
        public DataSet GetTaskList(string prefixText, string contextKey)
        {
            EngineeringDataRepository _EngineeringDataRepository =
                new EngineeringDataRepository();
            // contextKey packs two integers separated by '|'. For "12|34" the parts "12" and "34"
            // are passed as 12 and 34. Extra parts are ignored, and a key with no '|' throws
            // ArgumentOutOfRangeException at lstKeys[1].
            List<string> lstKeys = new List<string>();
            foreach (string item in contextKey.Split('|'))
            {
                lstKeys.Add(item);
            }
            return _EngineeringDataRepository.GetTaskList(prefixText,
                Convert.ToInt32(lstKeys[0]), Convert.ToInt32(lstKeys[1]));
        }

        /// <summary>
        /// Method will get the Wbs task details
        /// </summary>
        [WebMethod]
        public DataSet GetWbsTaskList(string prefixText, string contextKey)
        {
            EngineeringDataRepository _EngineeringDataRepository =
                new EngineeringDataRepository();
            // Parses contextKey the same way as GetTaskList, then calls the repository's WBS task
            // lookup.
            List<string> lstKeys = new List<string>();
            foreach (string item in contextKey.Split('|'))
            {
                lstKeys.Add(item);
            }
            return _EngineeringDataRepository.GetWBSTaskList(prefixText,
                Convert.ToInt32(lstKeys[0]), Convert.ToInt32(lstKeys[1]));
        }

        #endregion for Engineering module auto suggestion

        #region "Contracting"

        /// <summary>
        /// Method will get the contractor details
        /// </summary>
        [WebMethod]
        public DataSet GetContractorList(string prefixText)
        {
            ContractingDataRepository _ContractingDataRepository = new ContractingDataRepository();
            // The contractor lookup is filtered by prefixText alone.
            return _ContractingDataRepository.GetContractorList(prefixText);
        }

        #endregion for Contracting module Auto suggestion

        #region "Purchase"

        /// <summary>
        /// Method will get VehicleList
        /// </summary>
        [WebMethod]
        public DataSet GetVehicleList(string prefixText, string contextKey)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();


            return _PurchaseDataRepository.GetVehicleList(prefixText);

        }

        [WebMethod]
        public DataSet MaterialListCategoryWise(string prefixText, int LibID, int MatCatId)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // The prefix, LibID and MatCatId are passed to the engineering repository in that
            // order.
            return _EngineeringDataRepository.MaterialListCategoryWise(prefixText, LibID, MatCatId);
        }
        #endregion for Purchase module Auto suggestion

        #region "Purchase Store"

        [WebMethod]
        public DataSet GetSupplierListProjectWise(string prefixText, int ProjectId)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            // Supplier lookup narrowed to one project by ProjectId.
            return _PurchaseDataRepository.GetSupplierListProjectWise(prefixText, ProjectId);
        }


        [WebMethod]
        public DataSet GetAllStoreList(string prefixText)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            // Filters stores by prefix only, while GetStoreList below also takes a project ID.
            return _PurchaseDataRepository.GetAllStoreList(prefixText);
        }

        [WebMethod]
        public DataSet GetStoreList(string Storename, int ProjectID)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            return _PurchaseDataRepository.GetStoreList(Storename, ProjectID);
        }
        [WebMethod]
        public DataSet GetWorkOrderList(string prefixText, int intContractorId, int intProjId)
        {
            ContractingDataRepository _ContractingDataRepository = new ContractingDataRepository();
            // Contractor and project IDs are passed with the prefix to the contracting repository.
            return _ContractingDataRepository.GetWorkOrderList(prefixText, intContractorId, intProjId);
        }

        [WebMethod]
        public DataSet GetWorkOrderListFromWODetail(string prefixText, int intContractorId, int intLabourNo, int intProjId)
        {
            ContractingDataRepository _ContractingDataRepository = new ContractingDataRepository();
            // Adds a labour number to the keys used by GetWorkOrderList.
            return _ContractingDataRepository.GetWorkOrderListFromWODetail(prefixText, intContractorId, intLabourNo, intProjId);
        }

        #endregion

        [WebMethod]
        //Code For Auto Suggesstion to Get the Labour List
        public DataSet GetAllLabourList(string prefixText, int intProjectId, int intLibNo)
        {
            EngineeringDataRepository _EngineeringDataRepository = new EngineeringDataRepository();
            // Prefix, project ID and library number are passed through in that order.
            return _EngineeringDataRepository.GetAllLabourList(prefixText, intProjectId, intLibNo);
        }
        //Departmental Bill Auto Suggesstion to Get the List
        [WebMethod]
        public DataSet GetDepartMentalLabourBillList(string prefixText, int ProjectId)
        {
            ContractingDataRepository _ContractingDataRepository = new ContractingDataRepository();
            // The bill lookup is narrowed by project ID along with the prefix.
            return _ContractingDataRepository.GetDepartMentalLabourBillList(prefixText, ProjectId);
        }

        //PO Autosuggestion Get the List
        [WebMethod]
        public DataSet GetPurchaseOrderList(string prefixText, int intProjNo, int intSuppNo, bool boolIsExpiredPO, int boolIsWithStatus)
        {
            PurchaseDataRepository _PurchaseDataRepository = new PurchaseDataRepository();
            // All five arguments pass through unchanged; boolIsExpiredPO goes as a bool and
            // boolIsWithStatus as an int.
            return _PurchaseDataRepository.GetPurchaseOrderList(prefixText, intProjNo, intSuppNo, boolIsExpiredPO, boolIsWithStatus);
        }
    }
}
