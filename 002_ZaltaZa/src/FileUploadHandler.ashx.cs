/*
 * Accepts multipart uploads and stores each posted file in the folder the repository gives for the
 * form's DocTypeID, then records it with SaveDocument. Each stored name gets the prefix
 * '<DocRefID>_<DocTypeID>_', which the WCF delete later parses to find the owning entity. The
 * reply is plain text: 'Success' after all files, a notice when a file already exists, or an
 * exception message.
 */
using DataAccessLayer;
using CyreVan.DocumentManagement;
using System;
using System.Collections.Generic;
using System.IO;
using System.Web;

namespace ZaltaZa
{
    /// <summary>
    /// Summary description for FileUploadHandler
    /// </summary>
    public class FileUploadHandler : IHttpHandler
    {

        public void ProcessRequest(HttpContext context)
        {
            try
            {
                // A request without files gets an empty body, neither 'Success' nor an error.
                if (context.Request.Files.Count > 0)
                {
                    HttpFileCollection files = context.Request.Files;

                    for (int i = 0; i < files.Count; i++)
                    {
                        HttpPostedFile file = files[i];

                        // Convert.ToInt32 turns a missing field into 0, while a missing username
                        // or compname makes ToString throw and ends in the catch.
                        int Entity_Type = Convert.ToInt32(context.Request.Form["DocTypeID"]);
                        int Entity_Id = Convert.ToInt32(context.Request.Form["DocRefID"]);
                        string username = context.Request.Form["username"].ToString();
                        string compname = context.Request.Form["compname"].ToString();

                        int intGUID = Convert.ToInt32(context.Request.Form["GUID"]);
                        DocumentManagementRepository objDocRepo = new DocumentManagementRepository();

                        List<Document> lstDocument = objDocRepo.GetDocumentPath(Entity_Type, intGUID);
                        // The appended '/' lets the stored name be concatenated straight onto the
                        // folder.
                        string defaultpath = lstDocument[0].Default_Location.Trim() + "/";

                        // For example, DocRefID 42, DocTypeID 7 and file 'a,b.pdf' give '42_7_a
                        // b.pdf'. Commas become spaces, but Original_File_Name keeps the posted
                        // name.
                        string Uploaded_File_Name = Entity_Id + "_" + Entity_Type.ToString().Trim() + "_" + file.FileName;

                        Uploaded_File_Name = Uploaded_File_Name.Replace(",", " ");

                        if (!IsWithinFolder(defaultpath, defaultpath + Uploaded_File_Name))
                        {
                            throw new ArgumentException("Invalid file name.");
                        }

                        // Returning here ends the loop: files earlier in the same request stay
                        // saved and recorded, and 'Success' is never written.
                        if (File.Exists(defaultpath + Uploaded_File_Name))
                        {
                            context.Response.Write("File Alredy Exist!");
                            return;
                        }
                        // The file is written before SaveDocument, so if that call throws, the
                        // file stays on disk without a record.
                        file.SaveAs(defaultpath + Uploaded_File_Name);


                        Document objDocument = new Document();

                        objDocument.Sr_No = 0;
                        objDocument.Entity_Type = Entity_Type;
                        objDocument.Entity_Id = Entity_Id;
                        objDocument.Remark = context.Request.Form["strRemark"];
                        objDocument.Original_File_Name = file.FileName;
                        objDocument.Uploaded_File_Name = Uploaded_File_Name;
                        objDocument.Upload_Date = DateTime.Now;
                        objDocument.Uploaded_By = username;
                        objDocument.Document_Type = "";
                        objDocument.Comp_Name = compname;
                        objDocument.GUID = intGUID;

                        objDocRepo.SaveDocument(objDocument);
                    }

                    context.Response.ContentType = "text/plain";
                    context.Response.Write("Success");
                }
            }
            catch (Exception ex)
            {
                // The error goes out as the body with no status change here, so callers must
                // compare the text with 'Success'.
                context.Response.Write(ex.Message);
            }

        }

        /// <summary>
        /// Returning false makes ASP.NET create a new handler instance for each request instead of
        /// reusing this one.
        /// </summary>
        public bool IsReusable
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Same check as the WCF service: the resolved path must start with the resolved folder
        /// plus a separator, ignoring case.
        /// </summary>
        private static bool IsWithinFolder(string folder, string path)
        {
            string root = Path.GetFullPath(string.IsNullOrWhiteSpace(folder) ? "." : folder.Trim());
            if (!root.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                root += Path.DirectorySeparatorChar;
            }
            return Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }
    }
}
