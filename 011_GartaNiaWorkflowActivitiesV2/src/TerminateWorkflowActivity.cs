/*
 * Ends the running workflow by scheduling a built-in TerminateWorkflow whose reason is
 * "terminated".
 */
using System;
using System.Collections.Generic;
using System.Activities;
using System.Activities.Statements;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Terminate Workflow Activity
    /// </summary>
    public class TerminateWorkflowActivity : GartaniaBaseActivity
    {
        /// <summary>
        /// Created in CacheMetadata and registered there as an implementation child, which the
        /// runtime needs before InternalExecute can schedule it.
        /// </summary>
        private TerminateWorkflow TerminateActivity { get; set; }

        /// <summary>
        /// There are no designer children to report.
        /// </summary>
        public override List<Activity> GetChildActivities()
        {
            return new List<Activity>();
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            try
            {
                base.CacheMetadata(metadata);
                // Implicit conversion turns the string into a literal argument.
                InArgument<string> argument = "terminated";
                TerminateActivity = new TerminateWorkflow();
                TerminateActivity.Reason = argument;
                metadata.AddImplementationChild(TerminateActivity);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                // Scheduling errors are only logged, and the workflow then goes on instead of
                // ending.
                context.ScheduleActivity(TerminateActivity);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

    }
}
