/*
 * Reply holding a list of AccountCompany records beside the inherited base fields.
 */
using CyreVan;
using System.Collections.Generic;

namespace HighriseResponse
{
    public class AccountCompanyResponse : BaseResponse
    {
        public List<AccountCompany> Result { get; set; }
    }
}
