/*
 * Signs a document on the server, then runs one of two user-defined child lists. SuccessActivities
 * run when the reply is empty; FailedActivities run otherwise, with the reply stored as
 * errorMessage. The server call and 30-second retry follow SimpleActivity, but the class derives
 * from GartaniaBaseActivity directly. The chosen branch is kept in the failedSelected workflow
 * variable and the position in currentIndex. ExecuteChildActivities schedules one child at a time
 * and is called back on each completion.
 */
using GartaNia.Fundamentals.Enums;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Common;
using System;
using System.Activities;
using System.Activities.Statements;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Sign Document Activity
    /// </summary>
    public class SignDocumentActivity : GartaniaBaseActivity
    {
        public Collection<Activity> SuccessActivities { get; set; }

        public Collection<Activity> FailedActivities { get; set; }

        private Collection<Activity> Activities { get; set; }

        //================================================
        // working properties
        //================================================
        private Variable<int> currentIndex;
        /// <summary>
        /// This and currentIndex are workflow variables, so their values belong to each running
        /// instance and survive between callbacks. Both are registered in CacheMetadata.
        /// </summary>
        private Variable<bool> failedSelected;
        /// <summary>
        /// Created lazily in TryExecuteOnServer before first use.
        /// </summary>
        CompletionCallback OnWaitServerActivityCompleted;
        CompletionCallback OnChildActivityCompleted;
        /// <summary>
        /// Reused for every retry and registered as an implementation child in CacheMetadata.
        /// </summary>
        private Delay WaitActivity;

        #region Public Methods

        [Browsable(false)]
        public SignDocumentActivityData ActivityData { get; set; }

        [Browsable(false)]
        public int WorkflowBaseId { get; set; }

        [Browsable(false)]
        public int WorkflowBaseTableId { get; set; }

        protected string ServerResult { get; set; } //result returned from server

        [Browsable(false)]
        public int EventId { get; set; }

        #endregion

        #region Contractor

        public SignDocumentActivity()
            : base()
        {
            SuccessActivities = new Collection<Activity>();
            FailedActivities = new Collection<Activity>();
            currentIndex = new Variable<int>();
            failedSelected = new Variable<bool>();
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            if (WaitActivity == null)
            {
                WaitActivity = new Delay();
            }
            // The duration is set on every call, so the retry delay is always 30 seconds.
            WaitActivity.Duration = TimeSpan.FromSeconds(30);
            metadata.AddImplementationChild(WaitActivity);
            base.CacheMetadata(metadata);
            // The variables must be registered here, or Get and Set on them fail at run time.
            metadata.AddImplementationVariable(currentIndex);
            metadata.AddImplementationVariable(failedSelected);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Flattens both branches: each activity is added, followed by the nested children a
        /// GartaniaBaseActivity or Parallel reports.
        /// </summary>
        public override List<Activity> GetChildActivities()
        {
            List<Activity> children = new List<Activity>();

            foreach (Activity activity in SuccessActivities)
            {
                children.Add(activity);
                if (activity is GartaniaBaseActivity)
                {
                    children.AddRange(((GartaniaBaseActivity)activity).GetChildActivities());
                }
                if (activity is Parallel)
                {
                    children.AddRange(GetParallelChildren((Parallel)activity));
                }
            }


            foreach (Activity activity in FailedActivities)
            {
                children.Add(activity);
                if (activity is GartaniaBaseActivity)
                {
                    children.AddRange(((GartaniaBaseActivity)activity).GetChildActivities());
                }
                if (activity is Parallel)
                {
                    children.AddRange(GetParallelChildren((Parallel)activity));
                }
            }
            return children;
        }

        #endregion

        #region Protected Methods

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                Log("InternalExecute start");
                // Reads the base workflow properties before they are copied into ActivityData for
                // the server.
                ExtractBaseProperties(context);
                WorkflowBaseId = RecordId;
                WorkflowBaseTableId = TableId;

                ActivityData.WorkflowBaseId = WorkflowBaseId;
                ActivityData.WorkflowBaseTableId = (TableId)WorkflowBaseTableId;
                ActivityData.WorkflowStarterId = UserId;

                // Exceptions are logged and swallowed, so a failure here does not fault the
                // workflow.
                TryExecuteOnServer(context, instance);
                Log("InternalExecute end");
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

        protected void TryExecuteOnServer(NativeActivityContext context, ActivityInstance instance)
        {
            string data = GartaNia.Workflow.ActivitiesV1.ActivityData.Serialize(ActivityData);
            string resultData = string.Empty;
            if (SharedGartaNiaWebService.ExecuteAtomicActivity(InstanceId.ToString(), EventId, data, ref resultData))
            {
                ServerResult = resultData;
                Log("InternalExecute result=" + resultData);
                // An empty or null reply counts as success. Any other text is treated as the error
                // message and stored in the errorMessage variable, where later activities can read
                // it.
                if (string.IsNullOrEmpty(ServerResult))
                {
                    //Success
                    this.Activities = this.SuccessActivities;
                    this.failedSelected.Set(context, false);
                    CreateUpdateVariable(context, FormTag("errorMessage"), "");
                }
                else
                {
                    //Failed
                    this.Activities = this.FailedActivities;
                    this.failedSelected.Set(context, true);
                    CreateUpdateVariable(context, FormTag("errorMessage"), ServerResult);
                }
                // The callback must exist before the first child is scheduled, because that child
                // is scheduled with it and each completion reuses it.
                if (OnChildActivityCompleted == null)
                {
                    OnChildActivityCompleted = new CompletionCallback(ExecuteChildActivities);
                }
                ExecuteChildActivities(context, instance);
                return;
            }
            // A failed call schedules a 30-second delay, after which WaitServerActivityCompleted
            // runs TryExecuteOnServer again.
            Log("ExecuteAtomicActivity failed");
            if (OnWaitServerActivityCompleted == null)
            {
                OnWaitServerActivityCompleted = new CompletionCallback(WaitServerActivityCompleted);

            }
            Wait(context, OnWaitServerActivityCompleted);
        }

        /// <summary>
        /// Example with two failed activities: index 0 schedules the first and stores 1, and its
        /// completion schedules the second and stores 2. The next completion finds 2 equal to Count
        /// and returns, which ends the branch. An empty branch returns at once.
        /// </summary>
        private void ExecuteChildActivities(NativeActivityContext context, ActivityInstance instance)
        {
            int index = this.currentIndex.Get(context);
            // The branch comes from the workflow variable set in TryExecuteOnServer, which keeps
            // its value across callbacks.
            Collection<Activity> activities = this.failedSelected.Get(context) ? this.FailedActivities : this.SuccessActivities;

            if (index == activities.Count)
            {
                return;
            }

            Activity current = activities[index];
            context.ScheduleActivity(current, OnChildActivityCompleted);
            this.currentIndex.Set(context, ++index);
        }

        protected void WaitServerActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            TryExecuteOnServer(context, instance);
        }

        private void Wait(NativeActivityContext context, CompletionCallback afterWaitCallback)
        {
            try
            {
                Log("Schedule delay activity");
                // Scheduling errors are only logged, and the server call is then not retried.
                context.ScheduleActivity(WaitActivity, afterWaitCallback);
            }
            catch (Exception ex)
            {
                Log("Wait Exception " + ex.Message);
                Log("WaitException " + ex.StackTrace);
            }
        }

        public override List<string> GetActivityTags()
        {
            // errorMessage is the only variable this activity publishes; it is empty after a
            // successful sign.
            return new List<string>() { FormTag("errorMessage") };
        }

        #endregion
    }
}
