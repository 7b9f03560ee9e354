/*
 * Chooses which plate lists apply: the blacklist, the whitelist, or both.
 */
namespace Pelrarix.OpsCenter.Resources
{
    public enum ListType
    {
        Blacklist,
        Whitelist,
        All
    }
}
