/*
 * Wraps the built-in Delay as an implementation child. CacheMetadata builds it from the current
 * Duration and InternalExecute schedules it, so the activity finishes when the timer fires.
 */
using System;
using System.Activities;
using System.Activities.Statements;
using System.Collections.Generic;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class DelayActivity : GartaniaBaseActivity
    {
        private Delay Delay;

        public TimeSpan Duration { get; set; }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            Delay = new Delay();
            // Duration is copied when metadata is cached, so changes after that point do not reach
            // the scheduled timer.
            Delay.Duration = Duration;

            metadata.AddImplementationChild(Delay);


            base.CacheMetadata(metadata);
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            context.ScheduleActivity(Delay);

        }


        public override List<Activity> GetChildActivities()
        {
            // The wrapped Delay is not listed here, so callers walking child activities do not see
            // it.
            return new List<Activity>();
        }
    }
}
