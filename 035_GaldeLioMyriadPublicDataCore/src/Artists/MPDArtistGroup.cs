/*
 * Holds a named, culture-tagged list of artist names with a new Guid per instance, and joins the
 * names into one sorted string.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaldeLio.MyriadPublicData.Core.Artists
{
    public class MPDArtistGroup : MPDArtistGroupBase
    {
        
    }


    public class MPDArtistGroupBase
    {
        public virtual List<string> ArtistNames { get; set; } = new List<string>();
        public string Name { get; set; }
        public string Culture { get; set; }
        public Guid Guid { get; set; } = Guid.NewGuid();

        public string GetArtistsString()
        {
            if (ArtistNames == null)
            {
                return "";
            }

            // Sorts before joining, so ["Zed", "Abe"] gives "Abe, Zed"; an empty list gives an
            // empty string.
            var artistString = string.Join(", ", ArtistNames.OrderBy(artist => artist));

            return artistString;
        }
    }
}
