/*
 * Tests the auto-suggestion methods of ZaltaZas/DataServices.asmx. List posts a form to a method,
 * and Values pulls every value of one XML element out of the answer in document order. The
 * constructor reseeds materials, task libraries, suppliers, contractors and work orders before
 * each test. Each list can therefore be compared in full, including its order.
 */
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>The auto-suggestion lists of ZaltaZas/DataServices.asmx.</summary>
    public class DataServicesTests
    {
        static string List(string method, string form) => TestHost.PostForm("ZaltaZas/DataServices.asmx/" + method, form);

        /// <summary>
        /// A value is captured up to its first '&lt;', so a value containing '&lt;' would not
        /// match.
        /// </summary>
        static string[] Values(string xml, string column) =>
            Regex.Matches(xml, "<" + column + ">([^<]*)</" + column + ">").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();

        public DataServicesTests()
        {
            TestHost.Sql("DELETE FROM Material; DELETE FROM TaskLibrary; DELETE FROM Supplier; DELETE FROM ProjectSupplier; DELETE FROM Contractor; DELETE FROM WorkOrder; DELETE FROM WorkOrderDetail;"
                + "INSERT INTO Material VALUES (1, 'Cement OPC', 5, 2, 'Bag'), (2, 'Cement PPC', 5, 3, 'Bag'), (3, 'Cement white', 6, 2, 'Bag'), (4, 'Sand', 5, 2, 'Cum');"
                + "INSERT INTO TaskLibrary VALUES (1, 'Excavation', 5, 1), (2, 'Excavation in rock', 5, 2);"
                + "INSERT INTO Supplier (Supp_No, Supp_Name) VALUES (1, 'Acme Steel'), (2, 'Acme Cement'), (3, 'Bolt Co');"
                + "INSERT INTO ProjectSupplier VALUES (10, 2);"
                + "INSERT INTO Contractor VALUES (1, 'Ram Builders'), (2, 'Ravi Works');"
                + "INSERT INTO WorkOrder VALUES (1, 'WO-1', 1, 10), (2, 'WO-2', 1, 10), (3, 'WO-3', 2, 10);"
                + "INSERT INTO WorkOrderDetail VALUES (2, 77);");
        }

        [Fact]
        public void Lists_follow_the_typed_prefix_and_the_ids()
        {
            // contextKey 5 restricts the list to library 5, so 'Cement white' in library 6 is
            // dropped.
            Assert.Equal(new[] { "Cement OPC", "Cement PPC" }, Values(List("GetMaterialList", "prefixText=Cem&contextKey=5"), "Material_Name"));
            // Category 2 within library 5 leaves only Cement OPC, since Cement PPC is in category
            // 3.
            Assert.Equal(new[] { "Cement OPC" }, Values(List("MaterialListCategoryWise", "prefixText=Cem&LibID=5&MatCatId=2"), "Material_Name"));
            // An empty contextKey lists every supplier with the prefix, here in name order.
            Assert.Equal(new[] { "Acme Cement", "Acme Steel" }, Values(List("GetSupplierList", "prefixText=Acme&contextKey="), "Supp_Name"));
            // ProjectSupplier links project 10 only to supplier 2.
            Assert.Equal(new[] { "Acme Cement" }, Values(List("GetSupplierListProjectWise", "prefixText=Acme&ProjectId=10"), "Supp_Name"));
            Assert.Equal(new[] { "Ram Builders", "Ravi Works" }, Values(List("GetContractorList", "prefixText=Ra"), "cont_Name"));
            // Contractor 1 holds WO-1 and WO-2 in project 10, and WO-3 belongs to contractor 2.
            Assert.Equal(new[] { "WO-1", "WO-2" }, Values(List("GetWorkOrderList", "prefixText=WO&intContractorId=1&intProjId=10"), "Wo_No"));
            // Only WO-2 has a detail row with labour 77.
            Assert.Equal(new[] { "WO-2" }, Values(List("GetWorkOrderListFromWODetail", "prefixText=WO&intContractorId=1&intLabourNo=77&intProjId=10"), "Wo_No"));
        }

        [Fact]
        public void The_context_key_carries_library_and_task_type_split_at_the_bar()
        {
            // contextKey "5|2" is split at the bar into library 5 and task type 2, so only the
            // type 2 task is listed.
            Assert.Equal(new[] { "Excavation in rock" }, Values(List("GetTaskList", "prefixText=Exc&contextKey=5|2"), "Task_Name"));
            // With no bar the split yields one part, and the answer reports
            // ArgumentOutOfRangeException.
            Assert.Contains("ArgumentOutOfRangeException", List("GetTaskList", "prefixText=Exc&contextKey=5"));
        }
    }
}
