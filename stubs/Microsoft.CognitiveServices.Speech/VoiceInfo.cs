// Stand-in for the Azure Speech SDK (Microsoft.CognitiveServices.Speech), which is not served as a
// package here and whose service cannot be reached from here. Only the members the suite calls:
// the description of a synthesis voice that the service lists, and its gender.
using System.Collections.Generic;

namespace Microsoft.CognitiveServices.Speech
{
    public enum SynthesisVoiceGender
    {
        Unknown = 0,
        Female = 1,
        Male = 2
    }

    public class VoiceInfo
    {
        public VoiceInfo(string name, string shortName, string localName, string locale, SynthesisVoiceGender gender, IReadOnlyCollection<string> styleList)
        {
            Name = name;
            ShortName = shortName;
            LocalName = localName;
            Locale = locale;
            Gender = gender;
            StyleList = styleList ?? new List<string>();
        }

        public string Name { get; }

        public string ShortName { get; }

        public string LocalName { get; }

        public string Locale { get; }

        public SynthesisVoiceGender Gender { get; }

        public IReadOnlyCollection<string> StyleList { get; }
    }
}
