using System.Activities;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using GartaNia.Fundamentals.Model;
using GartaNia.Fundamentals.Model.Workflow;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV2;
using Activity = System.Activities.Activity;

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

        /// <summary>
        /// Builds the Workflow Foundation 4 activity that takes the place of a version 1
        /// (Workflow Foundation 3) activity. An activity with data becomes the version 2 activity
        /// of the same class name, or else the first one that holds the same data class, and
        /// keeps its name, description and data. An activity without data that holds others
        /// becomes a sequence of their replacements. Anything else gives null, which AddActivity
        /// drops. The workflow's properties fill the property list of the SQL data.
        /// </summary>
        public static Activity GetNewActivityByOld(System.Workflow.ComponentModel.Activity oldActivity, GartaNiaObjectList<WorkflowVersionProperty> workflowVersionProperties, Provider provider)
        {
            if (oldActivity == null)
            {
                return null;
            }

            PropertyInfo dataProperty = oldActivity.GetType().GetProperty("Data");
            IActivityData data = dataProperty == null ? null : dataProperty.GetValue(oldActivity, null) as IActivityData;
            if (data != null)
            {
                System.Type newType = FindNewActivityType(oldActivity.GetType().Name, data.GetType());
                if (newType == null)
                {
                    return null;
                }

                GartaniaBaseActivity newActivity = (GartaniaBaseActivity)System.Activator.CreateInstance(newType);
                newActivity.DisplayName = oldActivity.Name;
                newActivity.Description = oldActivity.Description;
                newType.GetProperty("ActivityData").SetValue(newActivity, data, null);

                ExecuteSqlActivityData sqlData = data as ExecuteSqlActivityData;
                if (sqlData != null && workflowVersionProperties != null)
                {
                    WorkflowPropertyList propertyList = new WorkflowPropertyList();
                    foreach (WorkflowVersionProperty property in workflowVersionProperties)
                    {
                        propertyList.Add(new WorkflowProperty(property.Name, string.Empty));
                    }
                    sqlData.WorkflowPropertySqlList = propertyList;
                }
                return newActivity;
            }

            System.Workflow.ComponentModel.CompositeActivity container = oldActivity as System.Workflow.ComponentModel.CompositeActivity;
            if (container != null)
            {
                GartaniaSequenceActivity sequence = new GartaniaSequenceActivity();
                sequence.DisplayName = oldActivity.Name;
                sequence.Description = oldActivity.Description;
                foreach (System.Workflow.ComponentModel.Activity child in container.Activities)
                {
                    AddActivity(sequence.Activities, GetNewActivityByOld(child, workflowVersionProperties, provider));
                }
                return sequence;
            }

            return null;
        }

        private static System.Type FindNewActivityType(string oldTypeName, System.Type dataType)
        {
            var candidates = typeof(GartaniaBaseActivity).Assembly.GetTypes()
                .Where(t => !t.IsAbstract && typeof(GartaniaBaseActivity).IsAssignableFrom(t) && t.GetConstructor(System.Type.EmptyTypes) != null)
                .Where(t => t.GetProperty("ActivityData") != null && t.GetProperty("ActivityData").PropertyType == dataType)
                .ToList();

            return candidates.FirstOrDefault(t => t.Name == oldTypeName) ?? candidates.FirstOrDefault();
        }
    }
}
