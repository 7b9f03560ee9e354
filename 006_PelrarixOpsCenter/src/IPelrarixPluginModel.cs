/*
 * Contract for the plugin's view model. Plate searches and list browsing each have a search and
 * first, previous, next and last page moves. Alongside these are image toggling, choosing the
 * current camera, saving, adding and deleting list items, and adding the selected plate to the
 * whitelist or blacklist, with a flag for live selection.
 */
using Microsoft.AspNet.SignalR.Client;
using NLog;
using System.Windows;
using Pelrarix.Common.Messaging;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Log;
using Pelrarix.OpsCenter.Proxies;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter
{
    public interface IPelrarixPluginModel
    {
        bool ShowImage { get; set; }
        void DoSearch();
        void GoPreviousPage();
        void GoNextPage();
        void GoFirstPage();
        void GoLastPage();
        bool ShowSelectedEntrance();
        bool ShowSelectedLiveEntrance();

        void DoSearchList();
        void GoPreviousPageList();
        void GoNextPageList();
        void GoFirstPageList();
        void GoLastPageList();

        void SaveSelectedItem();
        void SaveNewItem();
        void DeleteSelecteditem();


        void SetCurrentCamera(string v);

        void AddSelectedToWhitelist(bool live);

        void AddSelectedToBlacklist(bool live);
    }
}
