/*
 * Wraps remark master details and tag lists, each as a Result list on top of BaseResponse.
 */
using System.Collections.Generic;
using CyreVan.TermsAndCondition;

namespace HighriseResponse
{
    public class RemarkMasterDetailsResponse : BaseResponse
    {
        public List<RemarkMasterDetails> Result { get; set; }
    }
    public class TagResponse : BaseResponse
    {
        public List<TagList> Result { get; set; }
    }
}
