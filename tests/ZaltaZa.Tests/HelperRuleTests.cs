/*
 * Checks helper rules in process, with no HTTP calls. The helpers are SqlHelper.FilterDataPageWise
 * paging over an in-memory DataTable, the per-list total record count,
 * ObjectSerilizer.ConvertToType, ListToDataTable and EncryptionVB6. Numbers builds a one-column
 * table holding 0 to count-1, so the contents of any page can be predicted by arithmetic.
 */
using System.Collections.Generic;
using System.Data;
using System.Linq;
using CyreVan;
using DataAccessLayer;
using Xunit;

namespace ZaltaZa.Tests
{
    /// <summary>Rules of the helpers the jobs rest on, without the stand-in.</summary>
    public class HelperRuleTests
    {
        static DataTable Numbers(int count)
        {
            var dt = new DataTable();
            dt.Columns.Add("N", typeof(int));
            for (int i = 0; i < count; i++) dt.Rows.Add(i);
            return dt;
        }

        [Fact]
        public void FilterDataPageWise_gives_the_page_and_the_full_count()
        {
            // The page index is zero-based: page 2 of size 10 over 25 rows gives rows 20 to 24.
            // The second table holds RecordCount 25, the count of the whole table rather than of
            // the page.
            DataSet ds = new SqlHelper(null).FilterDataPageWise(Numbers(25), 2, 10);
            Assert.Equal(new[] { 20, 21, 22, 23, 24 }, ds.Tables[0].AsEnumerable().Select(r => r.Field<int>("N")));
            Assert.Equal(25, ds.Tables[1].Rows[0]["RecordCount"]);
        }

        [Fact]
        public void FilterDataPageWise_past_the_end_gives_the_whole_table()
        {
            // Page 3 of size 10 over 5 rows lies past the end, and the helper answers all 5 rows
            // rather than an empty page.
            DataSet ds = new SqlHelper(null).FilterDataPageWise(Numbers(5), 3, 10);
            Assert.Equal(5, ds.Tables[0].Rows.Count);
            Assert.Equal(5, ds.Tables[1].Rows[0]["RecordCount"]);
            // A DataTable can belong to only one DataSet, and adding it to a second one throws.
            // This case passes only if the helper does not add the caller's own instance to its
            // result.
            DataTable held = Numbers(3);
            new DataSet().Tables.Add(held);
            Assert.Equal(3, new SqlHelper(null).FilterDataPageWise(held, 1, 10).Tables[0].Rows.Count);
        }

        [Fact]
        public void Each_list_keeps_its_own_total_record_count()
        {
            // The count is held per list instance. Setting 3 on another new list leaves 250 on
            // page, and a fresh list reads 0.
            var page = new List<Unit>();
            page.setTotalRecordCount(250);
            new List<Unit>().setTotalRecordCount(3);
            Assert.Equal(250, page.getTotalRecordCount());
            Assert.Equal(0, new List<Unit>().getTotalRecordCount());
        }

        public class Pair
        {
            public List<Unit> Units { get; set; }
            public List<Unit> Others { get; set; }
        }

        [Fact]
        public void ConvertToType_fills_properties_in_order_and_leaves_empty_lists_unset()
        {
            // List i fills the i-th property of Pair in declaration order. The empty second list
            // leaves Others null rather than an empty list.
            var lists = new List<List<object>> { new List<object> { new Unit { Unit_No = 1 }, new Unit { Unit_No = 2 } }, new List<object>() };
            Pair pair = ObjectSerilizer.ConvertToType<Pair>(lists);
            Assert.Equal(new[] { 1, 2 }, pair.Units.Select(u => u.Unit_No));
            Assert.Null(pair.Others);
        }

        [Fact]
        public void ListToDataTable_makes_a_column_per_property_and_a_row_per_item()
        {
            // The table is named after the element type, with one column per property. Unit_No is
            // compared through ToString, so its column type does not matter.
            DataTable dt = new ListToDataTable().ToDataTable(new List<Unit> { new Unit { Unit_No = 7, Unit_Name = "Kg" } });
            Assert.Equal("Unit", dt.TableName);
            Assert.Equal("7", dt.Rows[0]["Unit_No"].ToString());
            Assert.Equal("Kg", dt.Rows[0]["Unit_Name"]);
        }

        [Fact]
        public void EncryptionVB6_shifts_each_character_and_decrypts_back()
        {
            // Each character is shifted by 73, so 'K' becomes (char)('K' + 73), and Decrypt
            // reverses the shift.
            string secret = EncryptionVB6.Encrypt("KEY#2026-12-31");
            Assert.Equal((char)('K' + 73), secret[0]);
            Assert.Equal("KEY#2026-12-31", EncryptionVB6.Decrypt(secret));
        }
    }
}
