/*
 * Holds a named, culture-tagged prompt text with its UTC last-modified time and a Guid generated
 * per instance.
 */
using System;

namespace GaldeLio.MyriadPublicData.Core.Contribution
{
    public class MPDSystemPrompt
    {
        public string Name { get; set; }
        public string Culture { get; set; }
        public DateTime LastModifiedDateTimeUtc { get; set; }
        public Guid Guid { get; set; } = Guid.NewGuid();
        public string Prompt { get; set; }
    }
}
