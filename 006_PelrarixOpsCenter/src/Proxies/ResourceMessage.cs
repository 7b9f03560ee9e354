using System;

namespace Pelrarix.OpsCenter.Proxies
{
  /// <summary>
  /// Base class for storing the response of a created / deleted / updated resource
  /// </summary>
  /// <typeparam name="T">The resource type</typeparam>
  internal class ResourceMessage<T>
  {
    public T Resource { get; set; }

    public string Action { get; set; }
  }
}
