/*
 * Calls data-access classes directly: GSPDL, TermsAndConditionDL, WBSServicesDL,
 * HighriseDataStudioDL, SqlHelper and BudgetServiceDL. Each test seeds its tables through
 * TestHost.Sql and checks both the returned objects and the stored rows. The GSP test runs in a
 * fixed order: validate, read invoice data, record and cancel an IRN, write and remove error logs,
 * update statuses, then browse. Later steps read what earlier ones wrote. The terms test likewise
 * creates a header and its children before it reorders, details and deletes them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using CyreVan;
using CyreVan.GSP;
using CyreVan.TermsAndCondition;
using DataAccessLayer;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>
    /// Data-access classes that no service exposes, called as a caller would, against the SQL Server
    /// stand-in.
    /// </summary>
    public class DataAccessTests
    {
        /// <summary>
        /// Builds a GSTR1 filter for company 1 and posting status 1, page 0 of size 10, selecting
        /// transactions 501 and 502. Only the date range changes between calls, and null or empty
        /// dates are passed to mean no range.
        /// </summary>
        static GSTR1 Filter(string from, string to) => new GSTR1 { Company_No = 1, Voucher_Posting_Status = 1, From_Date = from, To_Date = to, GSP_Status_Id = "", SearchText = null, PageIndex = 0, PageSize = 10,
            lstGSPGSTTransId = new List<GSPGSTTransIdList> { new GSPGSTTransIdList { GST_Trans_Id = 501 }, new GSPGSTTransIdList { GST_Trans_Id = 502 } } };

        [Fact]
        public void GSPDL_validates_reads_and_records_e_invoices_and_returns()
        {
            // 501 is outward with a registered party and one item. 502 is outward with a blank
            // GSTIN, an unregistered party and no items. 503 is inward with Reco_Type 2.
            TestHost.Sql("DELETE FROM Company; DELETE FROM GST_Trans_Header; DELETE FROM GST_Trans_Item; DELETE FROM GST_Document_ErrorLog; DELETE FROM GSP_Status;"
                + "INSERT INTO Company VALUES (1, 'Acme', '27AAACA0000A1Z5', 27, 'acme@upi', '0123', 'BANK0001');"
                + "INSERT INTO GST_Trans_Header (GST_Trans_Id, Company_No, Acc_Year, GUID, Inward, Voucher_Type_No, Voucher_Type_Name, Voucher_No, DocType, DocNo, Doc_Date, Party_GSTIN, Party_Name, State_Id, TotalValue, Voucher_Posting_Status, Is_PartyRegistered, Reco_Type)"
                + " VALUES (501, 1, 2026, 1, 0, 4, 'Sales', 1, 'INV', 'S-1', '2026-04-02', '29BBB', 'Bolt', 27, 118, 1, 1, 0), (502, 1, 2026, 1, 0, 4, 'Sales', 2, 'INV', 'S-2', '2026-05-02', '', 'Walk-in', 27, 59, 1, 0, 0),"
                + " (503, 1, 2026, 1, 1, 6, 'Purchase', 3, 'INV', 'P-3', '2026-05-03', '29CCC', 'Cable', 27, 10, 1, 1, 2);"
                + "INSERT INTO GST_Trans_Item (GST_Trans_Id, SrNo, ItemDescription, HSN, Quantity, AssessableValue, IGST, TotalValue) VALUES (501, 1, 'Rebar', '7214', 10, 100, 18, 118);"
                + "INSERT INTO GSP_Status VALUES (2, 3, 'Matched');");
            var gsp = new GSPDL();
            var payload = new GSTVoucherPayloadFilter { Username = "asha", Hostname = "pc", lstData = new List<GSTVoucherPayload> { new GSTVoucherPayload { GST_Trans_Id = 501 }, new GSTVoucherPayload { GST_Trans_Id = 502 } } };
            // Only 502 produces errors, one for its blank buyer GSTIN and one for having no items.
            // 501 adds nothing to the log.
            List<GSTVoucherValidateLog> log = gsp.ValidateEInvoice(payload);
            Assert.Equal(new[] { "Buyer GSTIN of S-2 is missing.", "S-2 has no items." }, log.Select(l => l.ErrorDesc));
            // The log entry identifies 502's voucher: year 2026, voucher type 4, voucher number 2,
            // GUID 1.
            Assert.Equal("2026|4|2|1", string.Join("|", log[0].Acc_year, log[0].Voucher_Type_No, log[0].Voucher_No, log[0].GUID));
            // The result holds headers, parties and items as lists 0, 1 and 2.
            List<List<object>> data = gsp.GetInvoiceData(payload);
            Assert.Equal(new[] { "S-1", "S-2" }, data[0].Cast<GSTDocumentHeader>().Select(h => h.DocNo));
            GSTDocumentHeader header = data[0].Cast<GSTDocumentHeader>().First();
            Assert.Equal("501|1|2026|4|1|1", string.Join("|", header.DocId, header.CompanyNo, header.AccYear, header.VoucherTypeNo, header.VoucherNo, header.GUID));
            // Each of the two documents yields two party entries.
            Assert.Equal(new[] { 501, 501, 502, 502 }, data[1].Cast<GSTDocumentParties>().Select(p => p.DocId).OrderBy(d => d));
            Assert.Equal(118m, data[2].Cast<GSTDocumentItems>().Single().TotalValue);

            // The hex of the stored image, 010203, shows the byte array is kept as given, and
            // AckDt reads back empty.
            Assert.Equal(1, gsp.ImportEInvoiceData(1, 2026, 501, "INV", "S-1", "", "ACK-9", "", "IRN-9", "qr", null, null, null, null, null, "asha", "pc", new byte[] { 1, 2, 3 }));
            Assert.Equal("ACK-9|IRN-9||010203", TestHost.Sql("SELECT AckNo, Irn, AckDt, hex(SignedQRCode_Image) FROM GST_Trans_Header WHERE GST_Trans_Id = 501"));
            // The cancellation shows on the next read as Invoice_Cancel_By.
            Assert.Equal(1, gsp.GSTVoucher_CancelIRN_Update(1, 2026, 501, "asha", "pc", "2026-06-01"));
            Assert.Equal("asha", gsp.GetInvoiceData(payload)[0].Cast<GSTDocumentHeader>().First().Invoice_Cancel_By);

            // Writes one error for 502, reads its ErrorDesc back, then deletes it; each write
            // affects one row.
            Assert.Equal(1, gsp.GST_Document_ErrorLog_Insert(2026, 1, 2, "Buyer", "GSTIN", "missing", "asha", "pc", 1, "E1", 502, 1));
            Assert.Equal("missing", gsp.GetGST_JSON_Validate_ErrorLog(502, 2026, 1, 1).Rows[0]["ErrorDesc"]);
            Assert.Equal(1, gsp.Delete_JSON_Validate_ErrorLog(2026, 1, 502, 1));

            // GST_Trans_Ids is a comma list, so two ids update 2 rows.
            Assert.Equal(2, gsp.GSTR_GSP_Status_Update(new GSTR1 { GST_Trans_Ids = "501,502", GSP_Status_Id = "4", GSP_Status_Remark = "filed", User_Name = "asha" }));
            // Status id 9 has no GSP_Status row for type 2, so nothing is updated. Id 3 with type
            // 2 is the seeded Matched status and updates one row.
            Assert.Equal(0, gsp.GSTR_RecoStatus_Update(new GSTR1 { GST_Trans_Ids = "501", GSP_Portal_RecoStatus_Id = 9, Status_Type = 2 }));
            Assert.Equal(1, gsp.GSTR_RecoStatus_Update(new GSTR1 { GST_Trans_Ids = "501", GSP_Portal_RecoStatus_Id = 3, Status_Type = 2, Reco_Status_Name = "Matched" }));
            Assert.Equal("Matched", gsp.GetGSTR_GSP_RECO_Status(new GSTR1 { Status_Type = 2 }).Tables[0].Rows[0]["Status_Name"]);
            // Of ids 501 and 502, only 502 yields a QR row, and it carries the company's UPI id.
            DataRow qr = gsp.GetQRCodeDetails("501,502", "asha", "pc").Rows.Cast<DataRow>().Single();
            Assert.Equal("S-2|acme@upi", qr["Invoice_No"] + "|" + qr["UPI_ID"]);
            Assert.Equal("Sales", gsp.GetGSTVoucherBrowserFilterMasters(1).Rows[0]["Voucher_Type_Name"]);

            // The May range keeps only 502, dated 2026-05-02; 501 is dated April.
            Assert.Equal(1, gsp.GSTR1_Browse(Filter("2026-05-01", "2026-05-31")).Tables[0].Rows.Count);
            // With no range both rows count, and Tables[1] carries the total RecordCount of 2.
            Assert.Equal(2, gsp.GSTR1_Browse(Filter(null, "")).Tables[1].Rows[0]["RecordCount"]);
            Assert.Equal(new[] { "S-1", "S-2" }, gsp.Get_GSTR1_JSON_Data(Filter("", "")).First().Cast<HighriseResponse.GSTInvoiceOutwordData>().Select(d => d.docNum));
            Assert.Empty(gsp.Get_GSTR1_JSON_Data(Filter("2026-05-01", "2026-05-31"))[1]);
            GSTR1 inward = Filter("", "");
            inward.Is_PartyRegistered = 1;
            inward.Reco_Type = "0";
            Assert.Equal(1, gsp.GSTR2_Browse(inward).Tables[0].Rows.Count);
            Assert.Empty(gsp.Get_GSTR2_JSON_Data(Filter("", ""))[0]);
        }

        [Fact]
        public void TermsAndConditionDL_keeps_heads_details_tags_and_order()
        {
            TestHost.Sql("DELETE FROM Remark_Master; DELETE FROM Remark_Detail; DELETE FROM Tags; INSERT INTO Tags VALUES (1, 'Site', '#Site');");
            var terms = new TermsAndConditionDL();
            Assert.Equal(1, terms.SaveRemarkMaster(new RemarkMasterFilter { Header_Name = "Payment", RemarkType = 1, Status = 1, GUID = 1 }));
            string parent = TestHost.Sql("SELECT Header_ID FROM Remark_Master WHERE Header_Name = 'Payment'");
            // Each child takes the parent's Header_ID as its MasterID.
            foreach (string name in new[] { "Advance", "Retention" })
                terms.SaveRemarkMaster(new RemarkMasterFilter { Header_Name = name, MasterID = int.Parse(parent), RemarkType = 1, Status = 1, GUID = 1 });
            // A second child with the same name under the same parent raises SqlException.
            Assert.Throws<SqlException>(() => terms.SaveRemarkMaster(new RemarkMasterFilter { Header_Name = "Advance", MasterID = int.Parse(parent), RemarkType = 1, Status = 1, GUID = 1 }));
            int advance = int.Parse(TestHost.Sql("SELECT Header_ID FROM Remark_Master WHERE Header_Name = 'Advance'"));
            int retention = int.Parse(TestHost.Sql("SELECT Header_ID FROM Remark_Master WHERE Header_Name = 'Retention'"));

            // Child_Ids gives the children in their new order, Retention before Advance. Two rows
            // change, and the category list then returns them in that order.
            Assert.Equal(2, terms.RemarkMasterSequence(new SequenceFilter { GUID = 1, RemarkType = 1, Header_Id = int.Parse(parent), Child_Ids = retention + "," + advance }));
            Assert.Equal(new[] { "Retention", "Advance" }, terms.GetRemarkMasterCategoryList(1, 1, 70).Where(r => r.MasterID.ToString() == parent).Select(r => r.Header_Name));

            Assert.Equal(1, terms.RemarkDetailInsertUpdate(new RemarkDetails { UserName = "asha", lstData = new List<RemarkDetailsData>
                { new RemarkDetailsData { Header_ID = advance, Description = "10% advance", Type = 1, Ref_ID = 70, Status = 1, GUID = 1 } } }));
            // The detail is selected by ref 70 and header id, and Remark_Master gives its parent's
            // name.
            RemarkMasterDetails detail = terms.GetRemarkMasterDetails(1, 70, 1, advance.ToString()).Single();
            Assert.Equal("10% advance", detail.Remark_Details);
            Assert.Equal("Payment", detail.Remark_Master);
            Assert.Empty(terms.GetRemarkMasterDetails(1, 70, 1, retention.ToString()));
            // Used becomes 1 once a detail refers to the head.
            Assert.Equal(1, terms.GetRemarkMasterCategoryList(1, 1, 70).Single(r => r.Header_ID == advance).Used);

            // A head that still has a detail cannot be deleted; once the detail is removed, the
            // delete affects one row.
            Assert.Throws<SqlException>(() => terms.DeleteRemarkMaster(new RemarkMasterFilter { Header_ID = advance }));
            Assert.Equal(1, terms.RemarkDetailDelete(new RemarkDetails { lstData = new List<RemarkDetailsData> { new RemarkDetailsData { Detail_ID = detail.Detail_ID } } }));
            Assert.Equal(1, terms.DeleteRemarkMaster(new RemarkMasterFilter { Header_ID = advance }));
            Assert.Equal("#Site", terms.GetTagList(1).Single().Tag_Value);
        }

        [Fact]
        public void WBS_tree_libraries_and_data_studio_tokens()
        {
            // Tasks 2 and 3 are children of task 1 in project 10, with tree ids 1.1 and 1.2. Task
            // 4 in project 11 also has tree id 1.
            TestHost.Sql("DELETE FROM Task; DELETE FROM LibraryItem; DELETE FROM TaskRequirement; DELETE FROM TokenTransaction;"
                + "INSERT INTO Task (TASKNO, ProjectId, TASKNM, parent, Tree_Id, Built_Up) VALUES (1, 10, 'Tower', 0, '1', 0), (2, 10, 'Footing', 1, '1.1', 12.5), (3, 10, 'Slab', 1, '1.2', 0), (4, 11, 'Other', 0, '1', 0);"
                + "INSERT INTO LibraryItem VALUES (100, 5, 1, 1, 'Concrete', '1', 0, 'Group', 0, '', ''), (101, 5, 1, 1, 'M20', '1.1', 100, 'Item', 3, 'Cum', '');"
                + "INSERT INTO TaskRequirement VALUES (2, 101, 'M');"
                + "INSERT INTO TokenTransaction VALUES (1, 7, '2026-01-01', 'Purchase', 100, ''), (2, 7, '2026-02-01', 'Use', -30, ''), (3, 8, '2026-02-01', 'Use', -5, '');");
            var wbs = new WBSServicesDL();
            // The children of TASKNO 1 within project 10.
            Assert.Equal(new[] { "Footing", "Slab" }, wbs.GetTaskListFromTaskTb(new WBSTree { ProjectId = 10, TASKNO = 1 }).Select(t => t.TASKNM));
            // Tree id 1.1 matches only Footing, while tree id 1 gives all three project 10 tasks,
            // so a tree id returns a node with its descendants and stays within the project.
            Assert.Equal(12.5m, wbs.TaskSearchTree(new WBSTree { ProjectId = 10, Tree_Id = "1.1" }).Single().Built_Up);
            Assert.Equal(3, wbs.TaskSearchTree(new WBSTree { ProjectId = 10, Tree_Id = "1" }).Count);
            // The name search matches the substring "la", found only in Slab.
            Assert.Equal("Slab", wbs.GetWBSTaskList_Search(new WBSTree { ProjectId = 10, TASKNM = "la" }).Single().TASKNM);
            // Parent 0 gives the top group, and Lib_childpresent is 1 because item 101 has parent
            // 100.
            WBSLibData group = wbs.WBSTreeCommonService(new WBSTreeFilter { Lib_No = 5, Parent_Id = 0, GUID = 1, LibraryType = 1 }).Single();
            Assert.Equal(1, group.Lib_childpresent);
            Assert.Equal("M20", wbs.GetRequirementForTaskAndLibrary(new WBSTreeFilter { Lib_No = 5, TaskNo = 2, Taskfor = "M" }).Single().Lib_ItemName);

            // Id 7 has two token rows and a balance of 100 - 30 = 70; the row for id 8 is left
            // out.
            DataSet tokens = new HighriseDataStudioDL().GetDetailForDataStudio(7);
            Assert.Equal(2, tokens.Tables[0].Rows.Count);
            Assert.Equal(70, tokens.Tables[1].Rows[0]["Balance"]);
        }

        [Fact]
        public void SqlHelper_lists_give_the_output_values_sent_after_the_rows()
        {
            var helper = new SqlHelper(PelnoZo.AdminConnectionString);
            // A local function builds a fresh parameter set for each call, because the dictionary
            // passed by ref receives the output value.
            Dictionary<string, object> SignIn() => new Dictionary<string, object> { { "@UserID", 5 }, { "@GUID", 1 }, { "@ModuleId", 1 }, { "@LoggedIn", 1 },
                { "@IPAddress", "" }, { "@MachineName", "" }, { "@Browser", "" }, { "@OperatingSystem", "" }, { "@Remarks", "" }, { "@LogID", 0 } };
            var single = SignIn();
            helper.GetSingleDataList<object>("SP_Web_UpdateLogin", ref single, new List<string> { "@LogID" });
            var multiple = SignIn();
            var lists = new List<List<object>>();
            helper.GetMultipleDataList(ref lists, "SP_Web_UpdateLogin", ref multiple, new List<string> { "@LogID" });
            // The single-list call ran first, so its LogID is one below the latest. The
            // multiple-list call's LogID is the latest. Each call returns the output set by its
            // own execution.
            Assert.Equal(TestHost.Sql("SELECT MAX(LogID) - 1 FROM LoginLog"), single["@LogID"].ToString());
            Assert.Equal(TestHost.Sql("SELECT MAX(LogID) FROM LoginLog"), multiple["@LogID"].ToString());
        }

        [Fact]
        public void Budget_checks_pass_or_answer_the_refusal()
        {
            // Head 1 has a balance of 300 and head 2 has 500, 800 in all.
            TestHost.Sql("DELETE FROM WBSBudget; DELETE FROM Requisition; DELETE FROM MaterialBudget; DELETE FROM PurchaseBill; DELETE FROM RABill;"
                + "INSERT INTO WBSBudget VALUES (1, 10, 100, 'Foundation', 1000, 300, '2027-03-31'), (2, 10, 101, 'Walls', 500, 500, '2027-03-31');"
                + "INSERT INTO Requisition VALUES (1, 10, 1, 50, 5), (2, 10, 2, 50, 5); INSERT INTO MaterialBudget VALUES (1, 50, 10, 8);"
                + "INSERT INTO PurchaseBill (Pur_BillNo, ProjNo, WB_Id, Extra_Amount) VALUES (7, 10, 1, 400); INSERT INTO RABill VALUES (8, 10, 2, 100);");
            var budget = new BudgetServiceDL();
            // Heads 1 and 2 together allow 300 + 500 = 800, so 800 passes. Only the first line of
            // the refusal for 900 is compared.
            Assert.True(budget.PODValidatedForBudget(10, "1,2", 800, 1).IsSuccess);
            Assert.Equal("Order amount 900 exceeds the budget balance 800.", budget.PODValidatedForBudget(10, "1,2", 900, 1).ClientMessage.Split('\n')[0]);
            // Bill 7 puts 400 on head 1, whose balance is 300.
            Assert.Contains("exceeds the budget balance", budget.PurchaseBill_ValidatedForBudget(10, 7).ClientMessage);
            // RA bill 8 takes 100 from head 2, which has 500.
            Assert.True(budget.RABill_ValidatedForBudget(10, 8).IsSuccess);
            // Task 101 is head 2, valid till 2027-03-31. A date of 2027-01-01 passes, and a date
            // after the validity is refused even for a small amount.
            Assert.True(budget.WODValidatedForBudget(10, 101, 500, new DateTime(2027, 1, 1)).IsSuccess);
            Assert.Contains("valid till 2027-03-31", budget.WODValidatedForBudget(10, 101, 5, new DateTime(2027, 4, 1)).ClientMessage);
            // With this seed a quantity of 2 passes and 3 is refused.
            Assert.True(budget.RequisitionHeader_ValidateForBudget(10, 50, 2, 1).IsSuccess);
            Assert.Contains("exceeds the budgeted quantity left", budget.RequisitionHeader_ValidateForBudget(10, 50, 3, 1).ClientMessage);
            Assert.False(budget.GRNWOPO_ValidateForBudget(10, 50, 301, 1).IsSuccess);
        }
    }
}
