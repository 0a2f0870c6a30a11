using System;
using System.Linq;
using System.Runtime.Serialization;

namespace CyreVan.DocumentManagement
{
    /// <summary>
    /// Entity for Document Management
    /// </summary>
    [DataContract]
    public class Document
    {
        /// <summary>
        /// Pk Col in table,this will increment according to entity_type and entity_id
        /// </summary>
        [DataMember]
        public int Sr_No { get; set; }
        /// <summary>
        /// PO,WO,MP
        /// </summary>
        [DataMember]
        public int Entity_Type { get; set; }
        /// <summary>
        /// Poid,work id
        /// </summary>
        [DataMember]
        public int Entity_Id { get; set; }
        /// <summary>
        /// remark if any
        /// </summary>
        [DataMember]
        public string Remark { get; set; }
        /// <summary>
        /// original
        /// </summary>
        [DataMember]
        public string Original_File_Name { get; set; }
        /// <summary>
        /// uploaded name
        /// </summary>
        [DataMember]
        public string Uploaded_File_Name { get; set; }
        /// <summary>
        /// datetim when save
        /// </summary>
        [DataMember]
        public DateTime Upload_Date { get; set; }
        /// <summary>
        /// Login User
        /// </summary>
        [DataMember]
        public string Uploaded_By { get; set; }
        /// <summary>
        /// 0-Pending,1-Done,3-Not Required
        /// </summary>
        [DataMember]
        public int Status { get; set; }

        /// <summary>
        /// Document_Type is free text, unlike the numeric Entity_Type.
        /// </summary>
        [DataMember]
        public string Document_Type { get; set; }
        /// <summary>
        /// Get E company from user table
        /// </summary>
        [DataMember]
        public string Comp_Name { get; set; }
        /// <summary>
        /// 0-not dispatch or 1-departed
        /// </summary>
        [DataMember]
        public int Is_Dispatched { get; set; }
        /// <summary>
        /// datetime when departed
        /// </summary>
        [DataMember]
        public DateTime Dispatched_Date { get; set; }
        /// <summary>
        /// Login user
        /// </summary>
        [DataMember]
        public string Dispatched_By { get; set; }
        /// <summary>
        /// Email_SMS Message to be send to pur_grp
        /// </summary>
        [DataMember]
        public string Email_SMS_Msg { get; set; }
        /// <summary>
        /// 1-send email else 0
        /// </summary>
        [DataMember]
        public int MailSend { get; set; }
        /// <summary>
        /// 1 - Send sms, 0 - not send sms
        /// </summary>
        [DataMember]
        public int SMSSend { get; set; }
        /// <summary>
        /// sMS msg
        /// </summary>
        [DataMember]
        public string SMS_Msg { get; set; }
        /// <summary>
        /// Event_id  1-Email to supp,2-sms to sitestaff,3-Docupload email to supp
        /// </summary>
        [DataMember]
        public int Event_Id { get; set; }

        /// <summary>
        /// GUID carries the company id, as it does in the display theme records.
        /// </summary>
        [DataMember]
        public int GUID { get; set; }
        /// <summary>
        /// This has no DataMember attribute, so DataContractSerializer does not send
        /// Default_Location across the service boundary.
        /// </summary>
        public string Default_Location { get; set; }
    }

    /// <summary>
    /// Carries an upload as a raw stream together with its name, extension and target path.
    /// </summary>
    [DataContract]
    public class UploadFileInfo
    {
        /// <summary>
        /// A Stream cannot be read back once it has been consumed, so the content can be read only
        /// once.
        /// </summary>
        [DataMember]
        public System.IO.Stream stream { get; set; }

        [DataMember]
        public string fileName { get; set; }

        [DataMember]
        public string Ext { get; set; }
        /// <summary>
        /// Path on fileserver to store xls
        /// </summary>
        [DataMember]
        public string Path { get; set; }
        /// <summary>
        /// enquiry_id,Po_id,work_id
        /// </summary>
        [DataMember]
        public int DoctypeId { get; set; }
        /// <summary>
        /// GUID carries the company id, as in Document.
        /// </summary>
        [DataMember]
        public int GUID { get; set; }
    }
}
