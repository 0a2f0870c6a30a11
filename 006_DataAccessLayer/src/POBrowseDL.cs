/*
 * Fetches PO browse rows, their detail rows and a count from the purchase database in one
 * procedure call. They are returned as three lists in a fixed order.
 */
using System;
using System.Collections.Generic;
using CyreVan.POBrowse;

namespace DataAccessLayer
{
    public class POBrowseDL
    {
        //variable declaration
        private SqlHelper objSqlHelper;
        /// <summary>
        /// Replaced on each call to getPOBrowse; after the call it keeps that call's result.
        /// </summary>
        private List<List<object>> lst;
        public POBrowseDL()
        {
            //intialize the variables
            objSqlHelper = new SqlHelper(PelnoZo.PurchaseConnectionString);
        }
        //function for return the list of PO browse

        public List<List<object>> getPOBrowse(POBrowseFilter objFilter)
        {
            string sp = "SP_Web_GetPOBrowse_SupPortal";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@SupPortal_SupId", objFilter.SupPortal_SupId);
            // Dates go through Convert.ToDateTime; unlike the enquiry browse, no GUID is sent.
            parameters.Add("@Po_DateFrom", Convert.ToDateTime(objFilter.Po_DateFrom));
            parameters.Add("@Po_DateTo", Convert.ToDateTime(objFilter.Po_DateTo));
            parameters.Add("@PageIndex", objFilter.PageIndex);
            parameters.Add("@PageSize", objFilter.PageSize);
            lst = new List<List<object>>();
            List<object> lstPOBrowse = new List<object>();
            List<object> lstPODetail = new List<object>();
            List<object> lstPOCount = new List<object>();

            lstPOBrowse.Add(new CyreVan.POBrowse.POBrowse());
            lstPODetail.Add(new CyreVan.POBrowse.POBrowseDetail());
            lstPOCount.Add(new CyreVan.POBrowse.POBrowseCount());

            // This order (browse, detail, count) fixes the index of each list in the returned
            // value.
            lst.Add(lstPOBrowse);
            lst.Add(lstPODetail);
            lst.Add(lstPOCount);
            objSqlHelper.GetMultipleDataList(ref lst, sp, ref parameters);

            return lst;
        }
    }
}
