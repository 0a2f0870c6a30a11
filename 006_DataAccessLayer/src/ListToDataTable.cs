/*
 * Turns a list of objects into a DataTable by reflection, with one column per public instance
 * property and one row per item.
 */
using System.Collections.Generic;
using System.Data;

namespace DataAccessLayer
{
   public class ListToDataTable
    {
       public DataTable ToDataTable<T>(List<T> items)
       {
           // The table is named after T and each column after a property. Columns are added
           // without a type, so they take DataTable's default string type.
           DataTable dataTable = new DataTable(typeof(T).Name);
           //Get all the properties
           System.Reflection.PropertyInfo[] Props = typeof(T).GetProperties(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance);
           foreach (System.Reflection.PropertyInfo prop in Props)
           {
               //Setting column names as Property names
               dataTable.Columns.Add(prop.Name);
           }
           // An empty list yields a table with columns but no rows.
           foreach (T item in items)
           {
               var values = new object[Props.Length];
               for (int i = 0; i < Props.Length; i++)
               {
                   //inserting property values to datatable rows
                   values[i] = Props[i].GetValue(item, null);
               }
               dataTable.Rows.Add(values);
           }
           return dataTable;
       }

    }
}
