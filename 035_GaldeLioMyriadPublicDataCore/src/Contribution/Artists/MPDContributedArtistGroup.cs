/*
 * Adds UTC creation and modification times and a status to an artist group for contributed groups.
 */
using System;

namespace GaldeLio.MyriadPublicData.Core.Contribution.Artists
{
    public class MPDContributedArtistGroup : Core.Artists.MPDArtistGroupBase
    {
        public DateTime CreatedDateTimeUtc { get; set; }
        public DateTime LastModifiedDateTimeUtc { get; set; }
        public StatusEnum Status { get; set; }
    }
}
