/*
 * Records a contributor's name, culture, own reference and UTC creation time, a new Guid per
 * instance, and a nullable last-contribution time.
 */
using System;

namespace GaldeLio.MyriadPublicData.Core.Contribution
{
    public class MPDContributor
    {
        public string Name { get; set; }
        public string Culture { get; set; }
        public string TheirReference { get; set; }
        public DateTime CreatedDateTimeUtc { get; set; }
        public DateTime? LastArtistGroupsContributionDateTimeUtc { get; set; }
        public Guid Guid { get; set; } = Guid.NewGuid();
    }
}
