/*
 * Reads GRN browse rows, units and state registration rows from the purchase database. Each is
 * returned as a typed list that GetSingleDataList maps from one stored procedure.
 */
using System;
using System.Collections.Generic;

namespace DataAccessLayer
{
    public class GRNBrowseDL
    {
        //variable declaration
        private SqlHelper objSqlHelper;
        public GRNBrowseDL()
        {
            //intialize the variables
            objSqlHelper = new SqlHelper(PelnoZo.PurchaseConnectionString);
        }
        //function for return the list of GRNBrownse
        public List<CyreVan.GRN> GetGRNBrowseData(CyreVan.GRNBrowseFilter objFilter)
        {
            //variable declaration
            string strSP = "SP_Web_GetGRNBrowseData";
            // Filters by supplier and date range, and passes page index and size so any paging is
            // done by the procedure.
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Supplier_Id", objFilter.Supplier_Id);
            parameters.Add("@From_Date", Convert.ToDateTime(objFilter.From_Date));
            parameters.Add("@To_Date", Convert.ToDateTime(objFilter.To_Date));
            parameters.Add("@PageIndex", objFilter.PageIndex);
            parameters.Add("@PageSize", objFilter.PageSize);
            return objSqlHelper.GetSingleDataList<CyreVan.GRN>(strSP, ref parameters);
        }

        public List<CyreVan.Unit> GetUnitList(int GUID)
        {
            // Only GUID is sent, so the unit list depends on that value alone.
            string strSP = @"SP_Web_GetUnitMaster";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@GUID", GUID);
            return objSqlHelper.GetSingleDataList<CyreVan.Unit>(strSP, ref parameters);
        }
        public List<CyreVan.StateData> GetState(int Supplier_Id)
        {
            // Supplier_Id goes in as @Ref_Id with @Ref_Type fixed at 1, so every call from here
            // asks for the same reference type and only the id varies.
            string strSP = @"Sp_Get_Statewise_RegNos";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Ref_Id", Supplier_Id);
            parameters.Add("@Ref_Type", 1);
            return objSqlHelper.GetSingleDataList<CyreVan.StateData>(strSP, ref parameters);
        }

    }
}
