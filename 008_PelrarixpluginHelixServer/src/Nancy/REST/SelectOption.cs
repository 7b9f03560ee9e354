/*
 * Holds an integer Value paired with a Name string, with no logic.
 */
namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    public class SelectOption
    {
        public int Value { get; set; }
        public string Name { get; set; }
    }
}
