using System;
using System.Activities;
using System.Activities.Statements;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class IfElseBranchActivity : GartaniaBaseActivity
    {
        Variable<int> currentIndex;
        CompletionCallback onChildComplete;

        public Collection<Activity> Activities { get; set; }

        public string Condition { get; set; }

        public string RuleDesign { get; set; }

        public bool ConditionIsMandatory { get; set; }

        public IfElseBranchActivity() : base()
        {
            currentIndex = new Variable<int>();
            Activities = new Collection<Activity>();
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            metadata.AddImplementationVariable(currentIndex);

            base.CacheMetadata(metadata);

            Validate(metadata);
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                var stage = currentIndex.Get(context);

                if (stage == Activities.Count)
                {
                    return;
                }

                if (onChildComplete == null)
                {
                    onChildComplete = new CompletionCallback(InternalExecute);
                }

                Activity activityToExecute = Activities[stage];

                context.ScheduleActivity(activityToExecute, onChildComplete);
                currentIndex.Set(context, ++stage);

            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

        protected void Validate(NativeActivityMetadata metadata)
        {
            if (ConditionIsMandatory && string.IsNullOrEmpty(Condition))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        public override List<Activity> GetChildActivities()
        {
            var result = new List<Activity>();

            foreach (Activity item in Activities)
            {
                result.Add(item);

                if (item is GartaniaBaseActivity)
                {
                    result.AddRange(((GartaniaBaseActivity)item).GetChildActivities());
                }

                if (item is Parallel)
                {
                    result.AddRange(GetParallelChildren((Parallel)item));
                }
            }

            return result;
        }
    }
}
