/*
 * Supplies the plugin's default schedule as nine ScheduledTask entries. Each entry pairs an
 * interval, in minutes per the inline comments, with a command's full type name. Because the name
 * comes from typeof(...).FullName, renaming or moving a command class changes the name this list
 * yields. Each call returns a new list, so a caller may alter it without affecting later calls.
 */
using System.Collections.Generic;
using NLog;
using Pelrarix.Core.Jobs;
using Pelrarix.plugin.HelixServer.Jobs.Commands;

namespace Pelrarix.plugin.HelixServer.Jobs
{
    public class Helix6TaskCreator : ITaskCreator
    {
        private readonly Logger _logger;

        public Helix6TaskCreator(Logger logger)
        {
            _logger = logger;
        }

        public List<ScheduledTask> GetDefaultTasks()
        {
            // Intervals run from 1 minute to 60*24 = 1440 minutes, which is one day. The
            // three-hour jobs use 60*3 = 180.
            return new List<ScheduledTask>
                {
                    new ScheduledTask
                        {
                            Interval = 5,// each 5 minutes
                            TypeName = typeof(IntegrityCheckCommand).FullName
                        },
                    new ScheduledTask
                        {
                            Interval = 1, // each 1 minute
                            TypeName = typeof(CheckAforoResetCommand).FullName
                        },
					new ScheduledTask
						{
							Interval = 1, // each 1 minute
							TypeName = typeof(CheckTimeInZoneCommand).FullName
						},
                    new ScheduledTask
                        {
                            Interval = 60, // each 60 minutes
                            TypeName = typeof(DeleteExportTempsCommand).FullName
                        },
                    new ScheduledTask
						{  
                            Interval = 60, // each 60 minutes
                            TypeName = typeof(MaintenanceCheckCommand).FullName
                        },
                    new ScheduledTask
                        {
                            Interval = 60*24, // each 1 day 
                            TypeName = typeof(DeleteOldAuditCommand).FullName
                        },
                    new ScheduledTask
						{
							Interval = 60*24, // each 1 day 
							TypeName = typeof(DeleteOldAforoHistoryCommand).FullName
						},
                    new ScheduledTask
                        {
                            Interval = 60*3, // each 3 hours
                            TypeName = typeof(DeleteOldImagesCommand).FullName
                        },
                    new ScheduledTask
                        {
                            Interval = 60*3, // each 3 hours
                            TypeName = typeof(DeleteOldPlatesCommand).FullName
                        }
                };
        }
    }
}
