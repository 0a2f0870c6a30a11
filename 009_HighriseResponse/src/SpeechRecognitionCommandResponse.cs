/*
 * Response wrappers for speech recognition entries, speech commands and a module menu. Each one
 * adds a single [DataMember] property to BaseResponse.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using CyreVan;

namespace HighriseResponse
{
    public class SpeechRecognitionResponse : BaseResponse
    {
        [DataMember]
        public List<SpeechRecognition> lstSpeechRecognition { get; set; }
    }

    public class ModuleMenuResponse : BaseResponse
    {
        [DataMember]
        public ModuleMenuList lstModuleMenuList { get; set; }

    }

    public class SpeechRecognitionCommandResponse : BaseResponse
    {
        /// <summary>
        /// The property is named lstSpeechRecognitionUrl but holds SpeechRecognitionCommand items,
        /// and callers must use that name.
        /// </summary>
        [DataMember]
        public List<SpeechRecognitionCommand> lstSpeechRecognitionUrl { get; set; }
    }
}
