/*
 * Models a nested reconciliation result. Each LstGSTReconciliationResponse wraps a
 * ReconciliationResult, whose Data holds a status and a reconData, and the reconData lists GSTR2A
 * rows and errors. Every reference property defaults to null, so code walking the chain needs a
 * null check at each level.
 */
using System.Collections.Generic;

namespace HighriseResponse
{
    /// <summary>
    /// Same shape as GSTR1InwordError except that key is object, so its runtime type depends on
    /// what the deserializer produced.
    /// </summary>
    public class ReconciliationError
    {
        public int index { get; set; }
        public int itemIndex { get; set; }
        public string errorCode { get; set; }
        public object key { get; set; }
        public string errorMsg { get; set; }
    }

    public class ReconciliatioData
    {
        public string status { get; set; }
        public reconData data { get; set; }
    }

    public class reconData
    {
        public string reconStatus { get; set; }
        public string description { get; set; }
        public List<Gstr2aDatum> gstr2aData { get; set; }
        public string mismatchCriteria { get; set; }
        public List<ReconciliationError> error { get; set; }
    }

    /// <summary>
    /// Amounts here are double, unlike the decimal amounts in the GST item types, so sums can pick
    /// up binary rounding error.
    /// </summary>
    public class Gstr2aDatum
    {
        public string inum { get; set; }
        public string idt { get; set; }
        public double ival { get; set; }
        public double taxableAmt { get; set; }
        public double igstAmt { get; set; }
        public double sgstAmt { get; set; }
        public double cgstAmt { get; set; }
        public double cessAmt { get; set; }
        public string pos { get; set; }
        public string rcm { get; set; }
        public string returnPeriod { get; set; }
        public string docType { get; set; }
    }

    public class LstGSTReconciliationResponse
    {
        public string ReturnType { get; set; }
        public string docId { get; set; }
        public int GSTTransHeaderId { get; set; }   
        public ReconciliationResult Result { get; set; }
    }


    /// <summary>
    /// At this level the error details are untyped objects, while reconData.error is a typed list.
    /// An error can therefore show up in either place.
    /// </summary>
    public class ReconciliationResult
    {
        public int HttpStatusCode { get; set; }
        public ReconciliatioData Data { get; set; }
        public object Message { get; set; }
        public object Status { get; set; }
        public object errorCode { get; set; }
        public object errorMessage { get; set; }
        public object error { get; set; }
    }
}
