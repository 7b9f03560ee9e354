/*
 * Holds just an API key as a settable string property.
 */
namespace Pelrarix.OpsCenter.Proxies
{
  internal class LoginInfo
  {
    public string ApiKey { get; set; }
  }
}
