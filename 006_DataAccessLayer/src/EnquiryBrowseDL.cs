/*
 * Serves enquiry pages on the purchase database: a paged enquiry browse, the masters needed to
 * fill a quotation, and saving that quotation. The two read methods build a list of lists with one
 * inner list per expected result set. Each inner list is seeded with a new instance of its model
 * type, passed by ref to GetMultipleDataList with one procedure call, and then returned.
 * SaveQuotation flattens the quotation's lines into a DataTable with ListToDataTable and reads the
 * id back from an output parameter.
 */
using System;
using System.Collections.Generic;

namespace DataAccessLayer
{
    public class EnquiryBrowseDL
    {
        //variable declaration
        private SqlHelper objSqlHelper;
        /// <summary>
        /// Shared by both read methods and replaced at the start of each call, so after a method
        /// returns it holds that call's result.
        /// </summary>
        private List<List<object>> lst;
        public EnquiryBrowseDL()
        {
            //intialize the variables
            objSqlHelper = new SqlHelper(PelnoZo.PurchaseConnectionString);
        }
        //function for return the list of EnquiryBrowse

        public List<List<object>> getEnquiryBrowse(CyreVan.EnquiryBrowseFilter objFilter)
        {
            string sp = "SP_Web_GetEnquiryBrowse_SupPortal";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@SupPortal_SupId", objFilter.SupPortal_SupId);
            // Dates go through Convert.ToDateTime before sending. PageIndex and PageSize are
            // passed through, so any paging is done by the procedure.
            parameters.Add("@From_Date", Convert.ToDateTime(objFilter.From_Date));
            parameters.Add("@To_Date", Convert.ToDateTime(objFilter.To_Date));
            parameters.Add("@GUID", objFilter.GUID);
            parameters.Add("@PageIndex", objFilter.PageIndex);
            parameters.Add("@PageSize", objFilter.PageSize);
            lst = new List<List<object>>();
            List<object> lstEnquiryBrowse = new List<object>();
            List<object> lstEnquiryDetail = new List<object>();
            List<object> lstEnquiryCount = new List<object>();

            lstEnquiryBrowse.Add(new CyreVan.EnquiryBrowse());
            lstEnquiryDetail.Add(new CyreVan.EnquiryBrowseDetail());
            lstEnquiryCount.Add(new CyreVan.EnquiryBrowseCount());

            // The order of these Add calls (browse, detail, count) fixes each list's index in the
            // returned value.
            lst.Add(lstEnquiryBrowse);
            lst.Add(lstEnquiryDetail);
            lst.Add(lstEnquiryCount);

            objSqlHelper.GetMultipleDataList(ref lst, sp, ref parameters);

            return lst;
        }
        public List<List<object>> getQuotationMasters(int GUID)
        {
            string sp = "SP_Web_GetQuotationMasters";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@GUID", GUID);
            lst = new List<List<object>>();
            List<object> lstBrand = new List<object>();
            List<object> lstUnit = new List<object>();
            List<object> lstTaxScheme = new List<object>();
            List<object> lstCurrency = new List<object>();

            lstBrand.Add(new CyreVan.BrandMaster());
            lstUnit.Add(new CyreVan.UnitMaster());
            lstTaxScheme.Add(new CyreVan.TaxScheme());
            lstCurrency.Add(new CyreVan.CurrencyMaster());
            

            // Order here is brand, unit, tax scheme, then currency, and it sets each list's index
            // in the result.
            lst.Add(lstBrand);
            lst.Add(lstUnit);
            lst.Add(lstTaxScheme);
            lst.Add(lstCurrency);
           
            objSqlHelper.GetMultipleDataList(ref lst, sp, ref parameters);
            return lst;
        }

        /// <summary>
        /// Saves a quotation with its lines (sent as a table) and returns its id, new or given.
        /// </summary>
        public int SaveQuotation(CyreVan.QuotationMaster objQuotation)
        {
            string sp = "SP_Web_SaveQuotation";
            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("@Quote_Id", objQuotation.Quote_Id);
            parameters.Add("@Supplier_Id", objQuotation.Supplier_Id);
            parameters.Add("@Quote_No", objQuotation.Quote_No);
            parameters.Add("@Quote_Date", Convert.ToDateTime(objQuotation.Quote_Date));
            parameters.Add("@Valid_Till", Convert.ToDateTime(objQuotation.Valid_Till));
            parameters.Add("@Enquiry_id", objQuotation.Enquiry_id);
            parameters.Add("@Loading", objQuotation.Loading);
            parameters.Add("@Transportation", objQuotation.Transportation);
            parameters.Add("@Warranty", objQuotation.Warranty);
            // The line items become a DataTable whose columns are the detail type's public
            // property names, sent as a single parameter value.
            parameters.Add("@QuotationDetails", new ListToDataTable().ToDataTable(objQuotation.lstQuotationMasterDetails));
            // @Quote_Id is named as output, and the next line reads it back from the same
            // dictionary after the call.
            objSqlHelper.ExecuteStoredProcedure(sp, ref parameters, new List<string> { "@Quote_Id" });
            return Convert.ToInt32(parameters["@Quote_Id"]);
        }
    }
}
