/*
 * Reply that adds a single IsFileExist flag to the inherited base fields.
 */
using System;
using System.Runtime.Serialization;
using CyreVan.DocumentManagement;

namespace HighriseResponse
{
    [DataContract]
    public class FileExistResponse : BaseResponse
    {
        [DataMember]
        public Boolean IsFileExist { get; set; }
    }
}
