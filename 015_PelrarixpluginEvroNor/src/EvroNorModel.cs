/*
 * Stored connection settings: the core address and the login used at plugin start. Four flags each
 * switch one kind of injected plate event on or off.
 */
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.EvroNor
{
    public class EvroNorModel : ModelBase
    {
        public string CoreIP { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
        public bool SendAuth { get; set; }
        public bool SendNoAuth { get; set; }
        public bool SendRead { get; set; }
        public bool SendBlacklist { get; set; }
    }
}
