/*
 * Exposes document operations over WCF. Each call asks
 * DocumentManagementRepository.GetDocumentPath for the storage folder of an entity type and joins
 * it with a file name from the caller. Every method that touches a file first checks with
 * IsWithinFolder that the joined path stays under that folder. It then checks the file, copies it
 * to the application's Temp folder for preview, streams it for download, or deletes it. Failures
 * are caught and returned with IsSuccess false and the exception text; this includes an empty path
 * list, whose first element is read. DownloadDocument instead answers with a 404 and a JSON fault
 * body, and each call builds its own repository, so operations share no state.
 */
using DataAccessLayer;
using CyreVan.DocumentManagement;
using HighriseResponse;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.ServiceModel.Web;
using System.Web;

namespace ZaltaZa
{
    public class DocumentManagementService : IDocumentManagementService
    {
        public string getVersion()
        {
            return string.Format("Highrise Serivces Version : {0}", "22.00.05");
        }

        /// <summary>
        /// Returns the repository's document list for the entity and GUID. On any exception
        /// lstDocuments stays unset and ClientMessage carries the exception text.
        /// </summary>
        public DocumentResponse getDocuments(int EntityTypeId, int EntityId, int GUID)
        {
            DocumentResponse objDocumentResponse = new DocumentResponse();
            try
            {

                DocumentManagementRepository objDocRepo = new DocumentManagementRepository();
                objDocumentResponse.lstDocuments = objDocRepo.GetDocumentDetails(EntityTypeId, EntityId, GUID);
                objDocumentResponse.IsSuccess = true;
                objDocumentResponse.ClientMessage = "Success";
            }
            catch (Exception ex)
            {
                objDocumentResponse.IsSuccess = false;
                objDocumentResponse.ClientMessage = ex.Message;
            }

            return objDocumentResponse;
        }
        public FileExistResponse FileExist(string FileName, int EntityTypeId, int GUID)
        {
            FileExistResponse objFileExist = new FileExistResponse();

            try
            {
                DocumentManagementRepository objDocRepo = new DocumentManagementRepository();

                List<Document> lstDocument = objDocRepo.GetDocumentPath(EntityTypeId, GUID);

                // Default_Location is joined by plain concatenation, so it has to end with a
                // separator. For example, location '/data/docs' with name 'a.pdf' gives
                // '/data/docsa.pdf', which IsWithinFolder rejects.
                string path = lstDocument[0].Default_Location + FileName.Trim();

                // A name such as '../x' is refused before File.Exists runs. The ArgumentException
                // lands in the catch, so the caller sees IsSuccess false rather than IsFileExist
                // false.
                if (!IsWithinFolder(lstDocument[0].Default_Location, path))
                {
                    throw new ArgumentException("Invalid file name.");
                }

                if (File.Exists(path))
                {
                    objFileExist.IsFileExist = true;
                }
                else
                {
                    objFileExist.IsFileExist = false;
                }

                objFileExist.IsSuccess = true;
                objFileExist.ClientMessage = "Success";
            }
            catch (Exception ex)
            {
                objFileExist.IsSuccess = false;
                objFileExist.ClientMessage = ex.Message;
            }
            return objFileExist;
        }
        /// <summary>
        /// Copies the stored file into the application's Temp folder and returns the relative URL
        /// 'Temp/&lt;name&gt;' for it.
        /// </summary>
        public PreviewResponse GetFilePreview(string FileName, int EntityTypeId, int GUID)
        {

            PreviewResponse objPreview = new PreviewResponse();

            try
            {
                DocumentManagementRepository objDocRepo = new DocumentManagementRepository();
                List<Document> lstDocument = objDocRepo.GetDocumentPath(EntityTypeId, GUID);

                string path = lstDocument[0].Default_Location + FileName.Trim();
                // ~/Temp/ of the application root; a WCF operation has no HttpContext on Mono.
                string tempFolder = Path.Combine(System.Web.Hosting.HostingEnvironment.ApplicationPhysicalPath, "Temp/");

                // Both the source and the Temp copy must resolve inside their own folders. A name
                // that escapes either one stops the call before anything is deleted or copied.
                if (!IsWithinFolder(lstDocument[0].Default_Location, path) ||
                    !IsWithinFolder(tempFolder, tempFolder + FileName.Trim()))
                {
                    throw new ArgumentException("Invalid file name.");
                }

                if (File.Exists(path))
                {
                    // An earlier copy is removed first because File.Copy without an overwrite flag
                    // throws when the destination already exists.
                    if (File.Exists(tempFolder + FileName.Trim()))
                    {
                        File.Delete(tempFolder + FileName.Trim());
                    }

                    string SourcePath = lstDocument[0].Default_Location + FileName.Trim();
                    string DestinationPath = tempFolder + FileName.Trim();

                    File.Copy(SourcePath, DestinationPath);

                    // If the copy is not found afterwards, neither IsSuccess nor ClientMessage is
                    // set here.
                    if (File.Exists(DestinationPath))
                    {
                        objPreview.FilePreviewUrl = "Temp" + "/" + FileName.Trim();
                        objPreview.IsSuccess = true;
                        objPreview.ClientMessage = "Success";
                    }
                }
                else
                {
                    // A missing source file sets only IsSuccess; ClientMessage stays unset, unlike
                    // on the exception path.
                    objPreview.IsSuccess = false;
                }

            }
            catch (Exception ex)
            {
                objPreview.IsSuccess = false;
                objPreview.ClientMessage = ex.Message;
            }
            return objPreview;
        }
        /// <summary>
        /// Returns an open read stream of the file as the response body, marked as an octet-stream
        /// attachment named after the trimmed file name.
        /// </summary>
        public System.IO.Stream DownloadDocument(string FileName, int EntityTypeId, int GUID)
        {
            try
            {

                DocumentManagementRepository objDocRepo = new DocumentManagementRepository();

                List<Document> lstDocument = objDocRepo.GetDocumentPath(EntityTypeId, GUID);

                string path = lstDocument[0].Default_Location + FileName.Trim();

                // A name that escapes the folder gets the same 'File Not Found' message as a
                // missing file, so the caller cannot tell the two apart.
                if (!IsWithinFolder(lstDocument[0].Default_Location, path))
                {
                    throw new Exception("File Not Found");
                }

                string attachment = "attachment; filename=" + FileName.Trim();
                // These headers are set before the existence check, so the catch removes
                // Content-Disposition again and the fault is not offered as a download.
                WebOperationContext.Current.OutgoingResponse.Headers["Content-Disposition"] = attachment;
                WebOperationContext.Current.OutgoingResponse.ContentType = "application/octet-stream";

                if (File.Exists(path))
                {
                    return File.OpenRead(path);
                }
                else
                {
                    throw new Exception("File Not Found");
                }
            }
            catch (Exception ex)
            {
                // StatusCode in the fault body stays empty; the HTTP status carries the 404
                // instead.
                ExcepetionFaultContract ExFault = new ExcepetionFaultContract();
                ExFault.StatusCode = "";
                ExFault.ErrorMessage = ex.Message;

                // Answered as WebFaultException<ExcepetionFaultContract> would be (Mono lacks that type):
                // 404 with the fault as JSON.
                WebOperationContext.Current.OutgoingResponse.StatusCode = HttpStatusCode.NotFound;
                WebOperationContext.Current.OutgoingResponse.Headers.Remove("Content-Disposition");
                WebOperationContext.Current.OutgoingResponse.ContentType = "application/json; charset=utf-8";
                var fault = new MemoryStream();
                new System.Runtime.Serialization.Json.DataContractJsonSerializer(typeof(ExcepetionFaultContract)).WriteObject(fault, ExFault);
                // Rewinding is needed because WriteObject leaves the position at the end of the
                // stream, and reading from there would send an empty body.
                fault.Position = 0;
                return fault;
            }

        }
        /// <summary>
        /// Removes record SrNo through RemoveDocument, then deletes the file only when rows were
        /// affected and the file name belongs to that record.
        /// </summary>
        public BaseResponse DeleteDocument(string FileName, int EntityTypeId, int SrNo, string UserName, int GUID)
        {


            BaseResponse baseResponse = new BaseResponse();

            try
            {
                string DocPath;

                int intResult = 0;

                DocumentManagementRepository objDocRepo = new DocumentManagementRepository();

                List<Document> lstDocument = objDocRepo.GetDocumentPath(EntityTypeId, GUID);

                DocPath = lstDocument[0].Default_Location;

                DocPath = DocPath.Trim() + FileName.Trim();

                if (!IsWithinFolder(lstDocument[0].Default_Location, DocPath))
                {
                    throw new ArgumentException("Invalid file name.");
                }

                // The file goes only when it is the record's own; uploads are named
                // <Entity_Id>_<Entity_Type>_<file>, which gives the entity to look the record up by.
                int EntityId;
                // For example, '42_7_report.pdf' gives EntityId 42. A name without a numeric
                // prefix leaves EntityId at 0, so the lookup is made for entity 0.
                int.TryParse(FileName.Trim().Split('_')[0], out EntityId);
                // This lookup runs before RemoveDocument because the record may no longer be
                // listed afterwards. Both SrNo and the exact uploaded name must match.
                bool isRecordFile = objDocRepo.GetDocumentDetails(EntityTypeId, EntityId, GUID).Exists(d => d.Sr_No == SrNo && d.Uploaded_File_Name == FileName.Trim());

                // The record is removed whether or not isRecordFile is true; only the file
                // deletion depends on it.
                intResult = objDocRepo.RemoveDocument(SrNo, UserName, GUID);

                baseResponse.IsSuccess = true;

                // ClientMessage reports the row count, such as '1 File Deleted', even when the
                // file was kept or was already gone. Zero rows give 'File Not Found' while
                // IsSuccess stays true.
                if (intResult > 0)
                {
                    if (isRecordFile && File.Exists(DocPath))
                    {
                        File.Delete(DocPath);
                    }
                    baseResponse.ClientMessage = intResult.ToString() + " File Deleted";
                }
                else
                {
                    baseResponse.ClientMessage = "File Not Found";
                }


            }
            catch (Exception ex)
            {
                baseResponse.IsSuccess = false;
                baseResponse.ClientMessage = ex.Message;
            }




            return baseResponse;
        }

        /// <summary>
        /// Resolves both paths to absolute form and tests the prefix. The trailing separator keeps
        /// '/data/docs2/x' from passing for folder '/data/docs', and '/data/docs/../etc/x' resolves
        /// to '/data/etc/x' and fails. A blank folder falls back to the current directory, and case
        /// is ignored.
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
