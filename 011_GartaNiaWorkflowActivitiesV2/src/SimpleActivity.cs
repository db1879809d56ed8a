/*
 * Base class for activities that send one serialized data object to the server in a single call.
 * BeforeInternalExecute reads the workflow ids and creates the retry callbacks; InternalExecute
 * copies the ids into ActivityData and calls TryExecuteOnServer. On success the reply is kept in
 * ServerResult, the AfterInternalExecute hook runs, and the activity log is stored. A failed
 * server or log call schedules a 30-second Delay and tries again when it completes. Subclasses add
 * checks in Validate, which runs during metadata caching, and adjust data in the hooks.
 */
using GartaNia.Fundamentals.Enums;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Common;
using System;
using System.Activities;
using System.Activities.Statements;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class SimpleActivity<T> : GartaniaBaseActivity where T : IActivityData
    {
        protected CompletionCallback OnWaitServerActivityCompleted;
        protected CompletionCallback OnWaitLogActivityCompleted;
        private Delay WaitActivity;
        /// <summary>
        /// Keyed by e-mail object, so each e-mail keeps its first subject and body; the entries do
        /// not keep the e-mail alive.
        /// </summary>
        private System.Runtime.CompilerServices.ConditionalWeakTable<GartaNiaEmail, string[]> emailTemplates = new System.Runtime.CompilerServices.ConditionalWeakTable<GartaNiaEmail, string[]>();

        #region Public Methods

        [Browsable(false)]
        public T ActivityData { get; set; }

        [Browsable(false)]
        public int WorkflowBaseId { get; set; }

        [Browsable(false)]
        public int WorkflowBaseTableId { get; set; }

        protected string ServerResult { get; set; } //result returned from server

        [Browsable(false)]
        public int EventId { get; set; }

        #endregion

        #region Contractor

        public SimpleActivity()
            : base()
        {
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            Log("BeforeInternalExecute start");
            base.BeforeInternalExecute(context);
            ExtractBaseProperties(context);
            WorkflowBaseId = RecordId;
            WorkflowBaseTableId = TableId;
            // Both callbacks are created here on each run and must exist before TryExecuteOnServer
            // or WriteActivityLog can schedule a wait.
            OnWaitServerActivityCompleted = new CompletionCallback(WaitServerActivityCompleted);
            OnWaitLogActivityCompleted = new CompletionCallback(WaitLogActivityCompleted);
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            if (WaitActivity == null)
            {
                WaitActivity = new Delay();
            }
            // Set on every call, so the retry delay is always 30 seconds. The Delay must be an
            // implementation child for Wait to schedule it.
            WaitActivity.Duration = TimeSpan.FromSeconds(30);
            metadata.AddImplementationChild(WaitActivity);
            base.CacheMetadata(metadata);
            // Validation runs as part of metadata caching, so subclass checks are reported
            // alongside the other metadata errors.
            Validate(metadata);
        }

        #endregion

        #region Protected Methods

        protected virtual void Validate(NativeActivityMetadata metadata)
        {
        }

        protected virtual void AfterInternalExecute(NativeActivityContext context)
        {

        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                Log("InternalExecute start");
                //Do not remove this line
                ActivityData.WorkflowBaseId = WorkflowBaseId;
                ActivityData.WorkflowBaseTableId = (TableId)WorkflowBaseTableId;
                ActivityData.WorkflowStarterId = UserId;
                TryExecuteOnServer(context, instance);
                Log("InternalExecute end");
            }
            catch (Exception ex)
            {
                Log("InternalExecute Exception " + ex.Message);
                Log("InternalExecute " + ex.StackTrace);
                // Unlike the failure paths below, an exception here is rethrown after logging and
                // faults the activity.
                throw;
            }

        }

        /// <summary>
        /// A false return from the service schedules a wait, after which
        /// WaitServerActivityCompleted calls this method again. A failing server is therefore
        /// retried every 30 seconds, with no limit in this code.
        /// </summary>
        protected virtual void TryExecuteOnServer(NativeActivityContext context, ActivityInstance instance)
        {
            string data = GartaNia.Workflow.ActivitiesV1.ActivityData.Serialize(ActivityData);
            string resultData = string.Empty;
            if (SharedGartaNiaWebService.ExecuteAtomicActivity(InstanceId.ToString(), EventId, data, ref resultData))
            {
                ServerResult = resultData;
                Log("InternalExecute result=" + resultData);
                AfterInternalExecute(context);
                WriteActivityLog(context, instance);
                return;
            }
            Log("ExecuteAtomicActivity failed");
            Wait(context, OnWaitServerActivityCompleted);
        }

        protected void WaitServerActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            TryExecuteOnServer(context, instance);
        }

        protected void WaitLogActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            WriteActivityLog(context, instance);
        }

        /// <summary>
        /// Exceptions while scheduling are only logged, and in that case no retry happens.
        /// </summary>
        protected void Wait(NativeActivityContext context, CompletionCallback afterWaitCallback)
        {
            try
            {
                Log("Schedule delay activity");
                context.ScheduleActivity(WaitActivity, afterWaitCallback);
            }
            catch (Exception ex)
            {
                Log("Wait Exception " + ex.Message);
                Log("WaitException " + ex.StackTrace);
            }
        }

        /// <summary>
        /// Log text tags are resolved for sending only, then the texts are put back; event id 0 is
        /// passed instead of EventId.
        /// </summary>
        protected void WriteActivityLog(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                //Replace Tags in Log
                var logTexts = ActivityData.ActivityLogEntries.Select(x => x.Text).ToArray();
                foreach (var item in ActivityData.ActivityLogEntries)
                {
                    item.Text = ApplyLocalTags(item.Text, context);
                }

                // Serialized while the entries hold resolved text. The restore below happens
                // before the service call, so a failed store retries with a fresh resolution.
                string data = GartaNia.Workflow.ActivitiesV1.ActivityData.Serialize(ActivityData);
                for (int i = 0; i < logTexts.Length; i++)
                {
                    ActivityData.ActivityLogEntries[i].Text = logTexts[i];
                }
                string resultData = string.Empty;
                if (SharedGartaNiaWebService.StoreActivityLog(InstanceId.ToString(), 0, data, ref resultData))
                {
                    return;
                }
                Log("WriteActivityLog failed");
                // On a false return, OnWaitLogActivityCompleted calls WriteActivityLog again after
                // the delay.
                Wait(context, OnWaitLogActivityCompleted);
            }
            catch (Exception ex)
            {
                Log("WriteActivityLog Exception " + ex.Message);
                Log("WriteActivityLog Exception " + ex.StackTrace);
            }
        }

        #endregion

        /// <summary>
        /// Reports no children; the internal Delay is not included.
        /// </summary>
        public override List<Activity> GetChildActivities()
        {
            return new List<Activity>();
        }

        /// <summary>
        /// A null e-mail is ignored; subject and body are resolved from the texts the e-mail had on
        /// its first run, and all three recipient lists in place.
        /// </summary>
        protected void ApplyLocalDataToEmail(NativeActivityContext context, GartaNiaEmail email)
        {
            if (email == null)
            {
                return;
            }
            // GetValue stores the subject and body only on the first call for this e-mail, and
            // later calls return the same array. Example: a subject containing a tag is resolved
            // anew on each run rather than from already resolved text.
            string[] template = emailTemplates.GetValue(email, e => new[] { e.Subject, e.Body });
            email.Subject = ApplyLocalTags(template[0], context);
            email.Body = ApplyLocalTags(template[1], context);
            ApplyLocalDataToPublisherList(email.To);
            ApplyLocalDataToPublisherList(email.Bcc);
            ApplyLocalDataToPublisherList(email.Cc);
        }
    }
}
