/*
 * Stores notification settings through the basic repository and adds a lookup of the one settings
 * row for a given plate reader.
 */
using System.Linq;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;

namespace Pelrarix.plugin.PostNotification
{
    public interface IPostNotificationRepository : IBasicRepository<PostNotificationModel>
    {
        PostNotificationModel FindByPlateReaderId(int ID);
    }
    public class PostNotificationRespository : BasicRepository<PostNotificationModel>, IPostNotificationRepository
    {
        public PostNotificationRespository(IMainDatabase db, IEventAggregator eventAggregator)
            : base(db, eventAggregator)
        {
        }

        public PostNotificationModel FindByPlateReaderId(int ID)
        {
            // All matching rows are loaded first; SingleOrDefault then returns null for none and
            // throws InvalidOperationException if two rows share the reader id.
            return Query.Where(c => c.PlateReaderId == ID).ToList().SingleOrDefault();
        }
    }
}
