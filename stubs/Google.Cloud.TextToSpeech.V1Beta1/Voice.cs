// Stand-in for Google's Cloud Text-to-Speech client library (v1beta1), which is not served as a
// package here and whose service cannot be reached from here. Only the members the suite calls:
// the description of a voice that the service lists, and its SSML gender.
using System.Collections.Generic;

namespace Google.Cloud.TextToSpeech.V1Beta1
{
    public enum SsmlVoiceGender
    {
        Unspecified = 0,
        Male = 1,
        Female = 2,
        Neutral = 3
    }

    public sealed class Voice
    {
        public Voice() { }

        /// <summary>The language codes the voice speaks (BCP-47, e.g. "en-GB").</summary>
        public List<string> LanguageCodes { get; } = new List<string>();

        public string Name { get; set; } = "";

        public SsmlVoiceGender SsmlGender { get; set; }
    }
}
