/*
 * Handles patch-update requests: a fixed version text, the subscribed modules and patch release
 * details for a JSON PatchFilter, and recording a patch application. Each JSON method parses its
 * input with DataContractJsonSerializer, calls a new UpdatePatchDL, and returns a response whose
 * failures carry only the exception message.
 */
using DataAccessLayer;
using CyreVan;
using CyreVan.Patch;
using HighriseResponse;
using System;
using System.IO;
using System.Net.Mail;
using System.Runtime.Serialization.Json;
using System.Text;

namespace ZaltaZa
{
    public class UpdatePatch : IUpdatePatch
    {
        /// <summary>
        /// Returns the service version text
        /// </summary>
        /// <returns></returns>
        public string GetVersion()
        {
            // string.Format with no arguments returns the text unchanged, so the reply is always
            // this literal.
            return string.Format("You entered: 01.00.00");
        }
        /// <summary>
        /// Get Subscribed Module List
        /// </summary>
        /// <param name="objData">Patch filter</param>
        public ModuleMasterResponse GetSubscribedModuleList(string objData)
        {
            ModuleMasterResponse objModuleMasterResponse = new ModuleMasterResponse();
            try
            {
                // A null objData makes GetBytes throw ArgumentNullException, which the catch
                // reports as a failed response.
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(PatchFilter));
                    PatchFilter _objPatchFilter = (PatchFilter)serializer.ReadObject(ms);
                    UpdatePatchDL objUpdatePatchDL = new UpdatePatchDL();
                    // Unlike GetPatchReleaseDetails, no TotalRecordCount is set for the module
                    // list.
                    objModuleMasterResponse.Result = objUpdatePatchDL.GetSubscribedModuleList(_objPatchFilter);
                    objModuleMasterResponse.IsSuccess = true;
                    objModuleMasterResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objModuleMasterResponse.IsSuccess = false;
                objModuleMasterResponse.ClientMessage = ex.Message;
            }
            return objModuleMasterResponse;
        }
        /// <summary>
        /// Get Patch Release Details
        /// </summary>
        /// <param name="objData">Patch filter</param>
        public PatchReleaseResponse GetPatchReleaseDetails(string objData)
        {
            PatchReleaseResponse objPatchReleaseResponse = new PatchReleaseResponse();
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(PatchFilter));
                    PatchFilter _objPatchFilter = (PatchFilter)serializer.ReadObject(ms);
                    UpdatePatchDL objUpdatePatchDL = new UpdatePatchDL();
                    objPatchReleaseResponse.Result = objUpdatePatchDL.GetPatchReleaseDetails(_objPatchFilter);
                    // The count is taken from Result, so this line must follow the query that
                    // assigns it.
                    objPatchReleaseResponse.TotalRecordCount = objPatchReleaseResponse.Result.getTotalRecordCount();
                    objPatchReleaseResponse.IsSuccess = true;
                    objPatchReleaseResponse.ClientMessage = "Success";
                }
            }
            catch (Exception ex)
            {
                objPatchReleaseResponse.IsSuccess = false;
                objPatchReleaseResponse.ClientMessage = ex.Message;
            }
            return objPatchReleaseResponse;
        }
        /// <summary>
        /// Saves a PatchApplicationFilter and reports success when the data layer returns an id
        /// above zero. The id is not placed in the response, so callers see only IsSuccess and
        /// "Success" or "Fail".
        /// </summary>
        public BaseResponse SavePatchApplication(string objData)
        {
            BaseResponse objResponse = new BaseResponse();
            int iPatchApplicationId = 0;
            try
            {
                using (var ms = new MemoryStream(Encoding.Unicode.GetBytes(objData)))
                {
                    var serializer = new DataContractJsonSerializer(typeof(PatchApplicationFilter));
                    PatchApplicationFilter objPatchApplicationFilter = (PatchApplicationFilter)serializer.ReadObject(ms);
                    UpdatePatchDL updatePatchDL = new UpdatePatchDL();
                    iPatchApplicationId = updatePatchDL.SavePatchApplication(objPatchApplicationFilter);
                    // For example, an id of 15 gives IsSuccess true and "Success", while 0 or a
                    // negative id gives "Fail".
                    objResponse.IsSuccess = iPatchApplicationId > 0;
                    objResponse.ClientMessage = iPatchApplicationId > 0 ? "Success" : "Fail";
                }
            }
            catch (Exception ex)
            {
                objResponse.IsSuccess = false;
                objResponse.ClientMessage = ex.Message;
            }
            return objResponse;
        }
    }
}
