/*
 * Drives the supplier portal JSON service for two seeded suppliers, 3 and 4, and checks that each
 * operation answers only the rows of the supplier asked for. Most operations take their filter as
 * JSON text nested inside the string property objData, which Data builds. SaveQuotation takes
 * objQuotation the same way, while GetUnitList, GetState and GetQuotationMasters take plain JSON
 * bodies. Before each test the constructor clears and reseeds every table these operations read,
 * placing rows for supplier 4 or outside the date ranges so that filtering shows. Answers are
 * compared as JSON text, so property order, number formatting and escaped slashes in dates all
 * matter.
 */
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>SupplierPortalService.svc: browses, masters and saving a quotation, for two suppliers.</summary>
    public class SupplierPortalServiceTests
    {
        const string Service = "SupplierPortalService.svc/";

        /// <summary>
        /// Posts with an application/json content type and answers the body text.
        /// </summary>
        static string Post(string operation, string json) => TestHost.PostJson(Service + operation, json);

        /// <summary>A filter as the JSON text the operations take in objData.</summary>
        static string Data(string filter) => "{\"objData\":\"" + filter.Replace("\"", "\\\"") + "\"}";

        public SupplierPortalServiceTests()
        {
            // Everything is deleted before any insert, so the seed does not depend on earlier
            // tests. Inserts without a column list rely on the tables' column order. PO-1 and PO-2
            // belong to supplier 3 and PO-3 to supplier 4. ENQ-5 is linked to supplier 3 and ENQ-6
            // to supplier 4. GRN 701 is supplier 3's, billed on 900, and GRN 702 is supplier 4's.
            // Bill 900 belongs to supplier 3 and bill 901 to supplier 4.
            TestHost.Sql("DELETE FROM Supplier; DELETE FROM Project; DELETE FROM Material; DELETE FROM PurchaseOrder; DELETE FROM PODetail; DELETE FROM Enquiry;"
                + "DELETE FROM EnquirySupplier; DELETE FROM EnquiryDetail; DELETE FROM GRN; DELETE FROM PurchaseBill; DELETE FROM UnitMaster; DELETE FROM BrandMaster;"
                + "DELETE FROM TaxScheme; DELETE FROM CurrencyMaster; DELETE FROM State; DELETE FROM StateRegistration; DELETE FROM Quotation; DELETE FROM QuotationDetail;"
                + "INSERT INTO Supplier (Supp_No, Supp_Name) VALUES (3, 'Acme'), (4, 'Bolt');"
                + "INSERT INTO Project (Projno, Projnm) VALUES (10, 'Tower A');"
                + "INSERT INTO Material (Material_Id, Material_Name) VALUES (50, 'Rebar'), (51, 'Cement');"
                + "INSERT INTO PurchaseOrder VALUES (1, 'PO-1', 10, 3, '2026-01-05', '2026-06-30', 1, 0, 18, 118, 50, 0, 'Open'),"
                + " (2, 'PO-2', 10, 3, '2026-02-05', '2026-06-30', 1, 0, 9, 59, 0, 0, 'Open'), (3, 'PO-3', 10, 4, '2026-01-07', '2026-06-30', 1, 0, 9, 59, 0, 0, 'Open');"
                + "INSERT INTO PODetail VALUES (11, 1, 50, 10, 5, 'Kg', 10, 0, 10, 18), (12, 2, 51, 5, 0, 'Bag', 10, 0, 10, 9);"
                + "INSERT INTO Enquiry VALUES (5, 'ENQ-5', 10, 1, '2026-03-01', '2026-03-10', '2026-03-20', '2026-03-02', 'Floated'), (6, 'ENQ-6', 10, 1, '2026-03-05', NULL, NULL, NULL, 'Floated');"
                + "INSERT INTO EnquirySupplier VALUES (5, 3), (6, 4); INSERT INTO EnquiryDetail VALUES (5, 51, 100, 'UltraTech', '53 grade', 'Bag');"
                + "INSERT INTO GRN (GRN_SrNo, GRN_No, GRN_Date, ProjNo, Material_No, PO_SrNo, Good_Qty, Chall_No, SuppOrStoreNo, Rate, GRN_Amount, Unit_Name, Challan_Date, Bill_Id)"
                + " VALUES (1, 701, '2026-02-10', 10, 50, 1, 5, 'CH-1', 3, 10, 50, 'Kg', '2026-02-09', 900), (2, 702, '2026-02-11', 10, 50, 3, 5, 'CH-2', 4, 10, 50, 'Kg', '2026-02-11', NULL);"
                + "INSERT INTO PurchaseBill (Pur_BillNo, ProjNo, Bill_No, Supplier_Id, Bill_Date, Bill_Type, P_Bill_Amt, Is_Approved) VALUES (900, 10, 'B-900', 3, '2026-02-20', 1, 59, 1), (901, 10, 'B-901', 4, '2026-02-21', 1, 10, 0);"
                + "INSERT INTO UnitMaster VALUES (1, 'Kg', 1), (2, 'Bag', 1), (3, 'Ton', 2); INSERT INTO BrandMaster VALUES (1, 'UltraTech', 1);"
                + "INSERT INTO TaxScheme VALUES (1, 'GST 18', 1); INSERT INTO CurrencyMaster VALUES (1, 'INR');"
                + "INSERT INTO State VALUES (27, 'Maharashtra'), (29, 'Karnataka'); INSERT INTO StateRegistration VALUES (1, 3, 27, '27AAA'), (1, 4, 29, '29BBB');");
        }

        [Fact]
        public void Browses_answer_the_suppliers_own_rows_page_by_page()
        {
            // The filter is PageIndex 1 with PageSize 1. The single row answered is PO-2, the
            // later-dated of supplier 3's two orders, so orders come newest first and the page
            // index is zero-based. TotalRecordCount still counts both orders. The amount has two
            // decimals and the date is day/month/year with escaped slashes. Cement comes from
            // PO-2's detail line, and PO-3 is absent because it belongs to supplier 4.
            string orders = Post("getPOBrowse", Data("{\"SupPortal_SupId\":3,\"Po_DateFrom\":\"2026-01-01\",\"Po_DateTo\":\"2026-12-31\",\"PageIndex\":1,\"PageSize\":1}"));
            Assert.Contains("\"lstPOBrowse\":[{\"Billed_Amt\":0.00,\"GRN_Amt\":0.00,\"Other_Amount\":0.00,\"PO_Amt\":59.00,\"PO_Date_String\":\"05\\/02\\/2026\",\"PO_SrNo\":\"PO-2\"", orders);
            Assert.Contains("\"lstPOCount\":[{\"TotalRecordCount\":2}]", orders);
            Assert.Contains("\"Material_Name\":\"Cement\"", orders);
            Assert.DoesNotContain("PO-3", orders);

            // ENQ-5 reaches supplier 3 through EnquirySupplier, and its Brand comes from
            // EnquiryDetail. ENQ-6 is linked only to supplier 4.
            string enquiries = Post("getEnquiryBrowse", Data("{\"SupPortal_SupId\":3,\"From_Date\":\"2026-03-01\",\"To_Date\":\"2026-03-31\",\"GUID\":\"1\",\"PageIndex\":0,\"PageSize\":10}"));
            Assert.Contains("\"Enquiry_No\":\"ENQ-5\"", enquiries);
            Assert.Contains("\"Brand\":\"UltraTech\"", enquiries);
            Assert.Contains("\"lstEnquiryCount\":[{\"TotalRecordCount\":1}]", enquiries);
            Assert.DoesNotContain("ENQ-6", enquiries);

            // GRN 702 is excluded because its SuppOrStoreNo is supplier 4.
            string grns = Post("GetGRNBrowseData", Data("{\"Supplier_Id\":3,\"From_Date\":\"2026-02-01\",\"To_Date\":\"2026-02-28\",\"PageIndex\":0,\"PageSize\":10}"));
            Assert.Contains("\"GRN_No\":701", grns);
            Assert.DoesNotContain("\"GRN_No\":702", grns);
            Assert.Contains("\"TotalRecordCount\":1", grns);

            string bills = Post("GetPurchaseBillsBrowseData", Data("{\"Supplier_Id\":3,\"From_Date\":\"2026-02-01\",\"To_Date\":\"2026-02-28\",\"PageIndex\":0,\"PageSize\":10}"));
            Assert.Contains("\"Bill_No\":\"B-900\"", bills);
            Assert.DoesNotContain("B-901", bills);
            // Bill 900's details list the challan of its GRN. Asking for the same bill as supplier
            // 4 gives an empty Result, so the details are filtered by supplier too.
            Assert.Contains("\"Chall_No\":\"CH-1\"", Post("GetPurchaseBillsDetailsBrowseData", Data("{\"Supplier_Id\":3,\"Bill_Id\":900}")));
            Assert.Contains("\"Result\":[]", Post("GetPurchaseBillsDetailsBrowseData", Data("{\"Supplier_Id\":4,\"Bill_Id\":900}")));
        }

        [Fact]
        public void Masters_of_units_states_and_quotations()
        {
            // Ton is excluded because its third seeded value is 2 while the other units have 1,
            // the GUID sent. Units come ordered by name, Bag before Kg.
            string units = Post("GetUnitList", "{\"GUID\":1}");
            Assert.Contains("{\"Unit_Name\":\"Bag\",\"Unit_No\":2},{\"Unit_Name\":\"Kg\",\"Unit_No\":1}", units);
            Assert.DoesNotContain("Ton", units);
            // Supplier 4 is registered only in state 29, so only that state is answered.
            Assert.Contains("[{\"State\":\"Karnataka\",\"State_Id\":29}]", Post("GetState", "{\"Supplier_Id\":4}"));
            string masters = Post("GetQuotationMasters", "{\"GUID\":1}");
            Assert.Contains("\"lstBrandMaster\":[{\"Brand\":\"UltraTech\",\"Brand_Id\":1}]", masters);
            Assert.Contains("\"lstCurrency\":[{\"Currency_Code\":\"INR\",\"Currency_ID\":1}]", masters);
            Assert.Contains("\"lstTaxScheme\":[{\"Tax_Scheme_Id\":1,\"Tax_Scheme_Name\":\"GST 18\"}]", masters);
        }

        [Fact]
        public void A_malformed_date_fails_with_its_message()
        {
            // Month 13 cannot be parsed. The answer reports IsSuccess false and carries the
            // exception type name instead of an HTTP error.
            string answer = Post("getPOBrowse", Data("{\"SupPortal_SupId\":3,\"Po_DateFrom\":\"2026-13-45\",\"Po_DateTo\":\"2026-12-31\",\"PageIndex\":0,\"PageSize\":10}"));
            Assert.Contains("\"IsSuccess\":false", answer);
            Assert.Contains("System.FormatException", answer);
        }

        [Fact]
        public void SaveQuotation_saves_the_header_with_its_lines_and_answers_its_id()
        {
            // Two lines are given, and the second has no Brand_Id.
            string quotation = "{\"Quote_Id\":0,\"Supplier_Id\":3,\"Quote_No\":\"Q-1\",\"Quote_Date\":\"2026-03-02\",\"Valid_Till\":\"2026-04-01\",\"Enquiry_id\":5,\"Warranty\":\"1 year\","
                + "\"lstQuotationMasterDetails\":[{\"Material_Id\":51,\"Qty\":100,\"Rate\":350.5,\"Brand_Id\":1,\"Net_Amount\":35050},{\"Material_Id\":50,\"Qty\":2,\"Rate\":60,\"Net_Amount\":120}]}";
            string answer = Post("SaveQuotation", "{\"objQuotation\":\"" + quotation.Replace("\"", "\\\"") + "\"}");
            Assert.Contains("\"IsSuccess\":true", answer);
            // The new Quote_Id comes back as a string in Data.
            string id = System.Text.RegularExpressions.Regex.Match(answer, "\"Data\":\"(\\d+)\"").Groups[1].Value;
            Assert.Equal("3|Q-1|5|1 year", TestHost.Sql("SELECT Supplier_Id, Quote_No, Enquiry_id, Warranty FROM Quotation WHERE Quote_Id = " + id));
            // Sql separates columns with '|' and rows with a newline. Line_No runs 1 and 2 in the
            // order of the lines given, and the rate 60 is stored as 60.
            Assert.Equal("1|51|100|350.5\n2|50|2|60", TestHost.Sql("SELECT Line_No, Material_Id, Qty, Rate FROM QuotationDetail WHERE Quote_Id = " + id + " ORDER BY Line_No"));

            // A quotation with an empty line list is refused with a message.
            string noLines = Post("SaveQuotation", "{\"objQuotation\":\"" + "{\"Supplier_Id\":3,\"Quote_No\":\"Q-2\",\"Quote_Date\":\"2026-03-02\",\"Valid_Till\":\"2026-04-01\",\"lstQuotationMasterDetails\":[]}".Replace("\"", "\\\"") + "\"}");
            Assert.Contains("A quotation needs at least one line.", noLines);
        }
    }
}
