/*
 * Contract for a control that exposes the routed Loaded event.
 */
using System.Windows;

namespace Pelrarix.OpsCenter
{
    public interface IPelrarixControl
    {
        event RoutedEventHandler Loaded;
    }
}
