/*
 * Fills a new T by pairing each inner list with the property at the same position in GetProperties
 * order, copying its items into a List typed from the first item's runtime type.
 */
using CyreVan;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Web;
using System.Reflection;
using System.Collections;

namespace ZaltaZa
{
    public class ObjectSerilizer
    {
        public static T ConvertToType<T>(List<List<object>> lstObj){
            T objTarget = Activator.CreateInstance<T>();
            int objindex = 0;
            foreach (PropertyInfo item in objTarget.GetType().GetProperties())
            {
                // Empty inner lists leave that property at its default; e.g. for [[a, b], [], [c]]
                // and three properties, the second stays unset.
                if(lstObj[objindex].Count > 0)
                {
                    Type objtype = lstObj[objindex][0].GetType();

                    Type objToAssign = typeof(List<>).MakeGenericType(new Type[] { objtype });
                    var obj = (IList)Activator.CreateInstance(objToAssign);
                    foreach (var objItem in lstObj[objindex])
                    {
                        obj.Add(objItem);
                    }
                    item.SetValue(objTarget, obj, null);
                }
                objindex ++;
            }
            return objTarget;
        }
    }
}
