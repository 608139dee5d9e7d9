/*
 * Supplies the service's base address and the relative API routes for artist group collections,
 * contributed groups, contributors and AI system prompts.
 */
namespace GaldeLio.MyriadPublicData.Core
{
    public class ServiceInformation
    {
        /// <summary>
        /// Every route below starts with '/' and names no host, so it joins onto this base address.
        /// </summary>
        public static string ServiceLocationUrl { get { return "https://mpd.service.example"; } }
        public static string ReadArtistGroupsCollectionsUrl { get { return "/api/ArtistGroups/ReadCollections"; } }
        /// <summary>
        /// Braced parts such as {id} are placeholders, not literal path text, and need a value put
        /// in their place before use.
        /// </summary>
        public static string ReadArtistGroupsCollectionUrl { get { return "/api/ArtistGroups/ReadCollection/{id}"; } }
        public static string ReadContributedArtistGroupsByContributorUrl { get { return "/api/ContributedArtistGroups/ReadAllByContributor/{contributorGuid}"; } }
        public static string ReadContributedArtistGroupUrl { get { return "/api/ContributedArtistGroups/ReadGroup/{guid}"; } }
        /// <summary>
        /// Placeholders here and in RegisterContributorUrl sit in the query string, so values with
        /// spaces or '&amp;' need URL-encoding.
        /// </summary>
        public static string WriteContributedArtistGroupUrl { get { return "/api/ContributedArtistGroups/WriteGroup?contributorGuid={contributorGuid}"; } }
        public static string ReadContributorUrl { get { return "/api/Contributors/ReadContributor/{guid}"; } }
        public static string RegisterContributorUrl { get { return "/api/Contributors/Register?name={name}&reference={reference}&culture={culture}"; } }
        public static string ReadAiSystemPromptUrl { get { return "/api/Ai/ReadSystemPrompt/{guid}"; } }
        public static string ReadAiSystemPromptByCultureUrl { get { return "/api/Ai/ReadSystemPromptByCulture/{culture}"; } }
        public static string ReadAiSystemPromptsByCultureUrl { get { return "/api/Ai/ReadSystemPromptsByCulture/{culture}"; } }
    }
}
