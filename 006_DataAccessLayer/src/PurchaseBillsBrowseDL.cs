/*
 * Reads purchase bills for one supplier from the purchase database. It returns a paged,
 * date-filtered list of bills and the detail lines of one bill, each mapped to a typed list by
 * GetSingleDataList.
 */
using System;
using System.Collections.Generic;

namespace DataAccessLayer
{
    public class PurchaseBillsBrowseDL
    {
        //variable declaration
        private SqlHelper objSqlHelper;
        public PurchaseBillsBrowseDL()
        {
            //intialize the variables
            objSqlHelper = new SqlHelper(PelnoZo.PurchaseConnectionString);
        }
        //function for return the list of Purchase Bills browse
        public List<CyreVan.PurchaseBills> GetPurchaseBillsBrowseData(CyreVan.PurchaseBillsBrowseFilter objFilter)
        {
            //variable declaration
            string strSP = "SP_Web_SupplierPortalPurchaseBillBrowseData";

            // Dates are converted to DateTime before sending, and PageIndex and PageSize go to the
            // procedure, so any paging is done there.
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Supplier_Id", objFilter.Supplier_Id);
            parameters.Add("@From_Date", Convert.ToDateTime(objFilter.From_Date));
            parameters.Add("@To_Date", Convert.ToDateTime(objFilter.To_Date));
            parameters.Add("@PageIndex", objFilter.PageIndex);
            parameters.Add("@PageSize", objFilter.PageSize);
            return objSqlHelper.GetSingleDataList<CyreVan.PurchaseBills>(strSP, ref parameters);
        }


        public List<CyreVan.PurchaseBillsDetails> GetPurchaseBillsDetailsBrowseData(CyreVan.PurchaseBillsDetailsBrowseFilter objFilter)
        {
            //variable declaration
            string strSP = "SP_Web_SupplierPortalPurchaseBillDetailsBrowse";
            // Only supplier and bill ids are sent, with no paging or date filter, so every line
            // the procedure returns for that bill comes back in one list.
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Supplier_Id", objFilter.Supplier_Id);
            parameters.Add("@Bill_Id", objFilter.Bill_Id);
            return objSqlHelper.GetSingleDataList<CyreVan.PurchaseBillsDetails>(strSP, ref parameters);
        }
    }
}
