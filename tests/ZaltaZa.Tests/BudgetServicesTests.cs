/*
 * Tests BudgetServices.svc: the list of budget heads, balances, lock settings and consumption. The
 * constructor resets four budget tables before each test. Every test therefore starts with
 * balances 1000, 500 and 10 on heads 1, 2 and 3, and lock 1 for project 10 and company 5. Post
 * sends JSON to an operation, and Balance reads Release_Balance_Budget straight from the table, so
 * a consumption can be checked both through the service and in storage.
 */
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>BudgetServices.svc over the budget heads put into the stand-in.</summary>
    public class BudgetServicesTests
    {
        const string Service = "BudgetServices.svc/";

        /// <summary>
        /// xUnit builds a new instance for each test, so this reset runs before every test method.
        /// </summary>
        public BudgetServicesTests()
        {
            TestHost.Sql("DELETE FROM WBSBudget; DELETE FROM ProjectBudgetConfig; DELETE FROM CompanyBudgetConfig; DELETE FROM BudgetConsumeRecovery;"
                + "INSERT INTO WBSBudget VALUES (1, 10, 100, 'Foundation', 1000, 1000, '2027-03-31'), (2, 10, 101, 'Walls', 500, 500, '2027-03-31'), (3, 11, 100, 'Other', 10, 10, '2027-03-31');"
                + "INSERT INTO ProjectBudgetConfig VALUES (10, 1); INSERT INTO CompanyBudgetConfig VALUES (5, 1);");
        }

        static string Post(string operation, string json) => TestHost.PostJson(Service + operation, json);

        static string Balance(int head) => TestHost.Sql("SELECT Release_Balance_Budget FROM WBSBudget WHERE WB_Id = " + head);

        [Fact]
        public void Heads_balances_and_consumption_of_a_project()
        {
            Assert.Contains("Version", TestHost.Get(Service + "getVersion"));
            // Head 3 belongs to project 11, so only heads 1 and 2 are listed for project 10.
            string heads = TestHost.Get(Service + "GetBudgetHeader?ProjNo=10&TaskNo=0");
            Assert.Contains("[{\"TaskNm\":\"Foundation\",\"Wb_Id\":1},{\"TaskNm\":\"Walls\",\"Wb_Id\":2}]", heads);
            Assert.Contains("\"Release_Balance_Budget\":500", Post("GetBudgetBalance", "{\"BudgetHeadId\":\"2\"}"));

            // Consuming 250.5 from head 1's balance of 1000 leaves 749.5.
            string consumed = Post("ConsumeBudget", "{\"_BudgetConsumeRecovery\":{\"WB_Id\":1,\"TaskNo\":100,\"Amount\":250.5,\"Ref_Type\":1,\"Ref_Id\":7,\"Remark\":\"PO 7\",\"UserName\":\"asha\",\"CompName\":\"pc\"}}");
            Assert.Contains("\"IsSuccess\":true", consumed);
            Assert.Equal("749.5", Balance(1));
            // A negative amount adds back to the balance: 749.5 + 50 = 799.5.
            Post("ConsumeBudget", "{\"_BudgetConsumeRecovery\":{\"WB_Id\":1,\"TaskNo\":100,\"Amount\":-50,\"Ref_Type\":3,\"Ref_Id\":8}}");
            Assert.Contains("\"Release_Balance_Budget\":799.5", Post("GetBudgetBalanceById", "{\"BudgetHeadId\":1}"));
            // BudgetHeadId also accepts a comma list such as "1,2", and the answer includes head
            // 1's balance.
            Assert.Contains("\"Release_Balance_Budget\":799.5", Post("GetBudgetBalance", "{\"BudgetHeadId\":\"1,2\"}"));

            // Head 3 is set to 1000.30, then 0.10 is taken, then exactly the remaining 1000.20.
            // The last draw must succeed and leave 0, so an amount equal to the balance is not
            // treated as exceeding it.
            TestHost.Sql("UPDATE WBSBudget SET Release_Balance_Budget = 1000.30 WHERE WB_Id = 3");
            Post("ConsumeBudget", "{\"_BudgetConsumeRecovery\":{\"WB_Id\":3,\"Amount\":0.10,\"Ref_Type\":1,\"Ref_Id\":9}}");
            Assert.Contains("\"IsSuccess\":true", Post("ConsumeBudget", "{\"_BudgetConsumeRecovery\":{\"WB_Id\":3,\"Amount\":1000.20,\"Ref_Type\":1,\"Ref_Id\":9}}"));
            Assert.Equal("0", Balance(3));
        }

        [Fact]
        public void Lock_settings_of_project_and_company()
        {
            Assert.Contains("\"IsSuccess\":true,\"TotalRecordCount\":0,\"Use_BudgetLock\":1", Post("GetBudgetConfig", "{\"ProjNo\":10}"));
            // Project 99 has no config row, yet the call succeeds and reports lock 0.
            Assert.Contains("\"IsSuccess\":true,\"TotalRecordCount\":0,\"Use_BudgetLock\":0", Post("GetBudgetConfig", "{\"ProjNo\":99}"));
            Assert.Contains("\"Use_BudgetLock\":1", Post("GetCompanyBudgetConfig", "{\"Company_No\":5}"));
            // Company 6 has no row, and unlike the project case the answer fails.
            Assert.Contains("\"IsSuccess\":false", Post("GetCompanyBudgetConfig", "{\"Company_No\":6}"));
        }

        [Fact]
        public void A_head_of_zero_is_skipped_and_a_failing_item_stops_the_list()
        {
            // A head of 0 returns Success with no data and changes no balance.
            Assert.Contains("\"ClientMessage\":\"Success\",\"Data\":null,\"IsSuccess\":true", Post("ConsumeBudget", "{\"_BudgetConsumeRecovery\":{\"WB_Id\":0,\"Amount\":5}}"));
            // The first item takes 100 from head 2 (500 to 400). The second asks 9999 against 400
            // and fails. The third item for head 1 is never applied, and the first item stays
            // applied.
            string answer = Post("ConsumeBudgetList", "{\"_lstBudgetConsumeRecovery\":[{\"WB_Id\":2,\"Amount\":100,\"Ref_Type\":2},{\"WB_Id\":2,\"Amount\":9999,\"Ref_Type\":2},{\"WB_Id\":1,\"Amount\":1,\"Ref_Type\":2}]}");
            Assert.Contains("\"IsSuccess\":false", answer);
            Assert.Contains("Budget exceeded: balance of budget head 2 is 400.", answer);
            Assert.Equal("400", Balance(2));
            Assert.Equal("1000", Balance(1));
        }
    }
}
