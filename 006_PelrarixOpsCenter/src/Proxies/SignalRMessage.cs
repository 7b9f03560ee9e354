/*
 * Pairs a message name with an untyped body object.
 */
namespace Pelrarix.OpsCenter.Proxies
{
  internal class SignalRMessage
  {
    public object Body { get; set; }
    public string Name { get; set; }
  }
}
