/*
 * Contribution states, spaced numerically; an unset Status defaults to 0, which is Draft.
 */
namespace GaldeLio.MyriadPublicData.Core
{
    public enum StatusEnum
    {
        Draft = 0,
        Submitted = 1,
        Revised = 5,
        Rejected = 10,
        Withdrawn = 20,
        Duplicate = 99,
        Accepted = 100
    }
}
