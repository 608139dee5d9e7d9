/*
 * Describes an artist group collection by integer id, name and culture; the full form also carries
 * its groups, starting empty.
 */
using System.Collections.Generic;

namespace GaldeLio.MyriadPublicData.Core.Artists
{
    public class MPDArtistGroupCollection : MPDArtistGroupCollectionInfo
    {
        public virtual List<MPDArtistGroup> ArtistGroups { get; set; } = new List<MPDArtistGroup>();
    }

    public class MPDArtistGroupCollectionInfo
    {
        public int CollectionId { get; set; }
        public string Name { get; set; }
        public string Culture { get; set; }
    }
}
