using System.Activities;
using System.Collections.ObjectModel;

namespace GartaNia.Workflow.WPFDesigner
{
    class MigrationHelper
    {
        public static void AddActivity(Collection<Activity> collection, Activity item)
        {
            // Null items are dropped silently, so callers can pass optional activities without
            // checking them first; a null collection still throws.
            if (item != null)
            {
                collection.Add(item);
            }
        }
    }
}
