using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace GaldeLio.IlmClient
{
    /// <summary>
    /// A track of the catalogue, written "ILM:albumId-trackNo" or "albumId-trackNo".
    /// </summary>
    public sealed class IlmTrackIdentifier
    {
        private static readonly Regex Pattern = new Regex(@"^(?:ILM:)?(\d+)-(\d+)$");

        public int AlbumId { get; }
        public int TrackNo { get; }

        /// <summary>
        /// Throws FormatException when the text is not in either form.
        /// </summary>
        public IlmTrackIdentifier(string input)
        {
            var match = Pattern.Match(input ?? "");
            if (!match.Success) throw new FormatException($"'{input}' is not an ILM track identifier (albumId-trackNo).");
            AlbumId = int.Parse(match.Groups[1].Value, CultureInfo.InvariantCulture);
            TrackNo = int.Parse(match.Groups[2].Value, CultureInfo.InvariantCulture);
        }

        public override string ToString()
        {
            return $"ILM:{AlbumId.ToString(CultureInfo.InvariantCulture)}-{TrackNo.ToString(CultureInfo.InvariantCulture)}";
        }
    }
}
