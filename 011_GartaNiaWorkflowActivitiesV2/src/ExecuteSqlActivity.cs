using System;
using System.Activities;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;

using GartaNia.Workflow.Common;
using GartaNia.Workflow.ActivitiesV1;

using GartaNia.Fundamentals.Enums;
using GartaNia.Workflow.Activities;
using System.Text.RegularExpressions;


using System.Activities.Statements;
using GartaNia.Fundamentals.Enums.Workflow;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Sends the formatted query to the server through ExecuteAtomicActivity. On success it runs
    /// SuccessActivities in order, otherwise FailedActivities. If the call itself fails, it waits
    /// and tries again.
    /// </summary>
    public class ExecuteSqlActivity : GartaniaBaseActivity
    {
        Variable<int> currentIndex;
        Variable<string> executedBranch;
        CompletionCallback OnWaitServerActivityCompleted;
        CompletionCallback OnChildActivityCompleted;
        Delay WaitActivity;

        protected string ServerResult { get; set; }

        #region Branches
        public Collection<Activity> SuccessActivities { get; set; }
        public Collection<Activity> FailedActivities { get; set; }

        Collection<Activity> Activities { get; set; }

        #endregion

        #region Patterns
        [Browsable(false)]
        public ExecuteSqlActivityData ActivityData { get; set; }
        [Browsable(false)]
        public string Query { get; set; }
        public ExecuteSqlActivityResultData ResultData { get; set; }
        [Browsable(false)]
        public int WorkflowBaseId { get; set; }
        [Browsable(false)]
        public int WorkflowBaseTableId { get; set; }

        [Browsable(false)]
        public int EventId { get; set; }

        [Browsable(false)]
        string ExecutedBranchName { get; set; }
        #endregion

        public ExecuteSqlActivity()
        {
            SuccessActivities = new Collection<Activity>();
            FailedActivities = new Collection<Activity>();
            currentIndex = new Variable<int>();
            executedBranch = new Variable<string>();

        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            // Events parameters - Temporal crutch
            if (WaitActivity == null)
            {
                WaitActivity = new Delay();
            }
            // The pause between retries is fixed at 30 seconds.
            WaitActivity.Duration = TimeSpan.FromSeconds(30);


            // The Delay has to be declared as an implementation child before it can be scheduled
            // from this activity.
            metadata.AddImplementationChild(WaitActivity);
            base.CacheMetadata(metadata);
            metadata.AddImplementationVariable(this.currentIndex);
            metadata.AddImplementationVariable(this.executedBranch);
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                Log("InternalExecute start");
                ExtractBaseProperties(context);
                WorkflowBaseId = this.RecordId;
                WorkflowBaseTableId = this.TableId;

                ActivityData.WorkflowBaseId = WorkflowBaseId;
                ActivityData.WorkflowBaseTableId = (TableId)WorkflowBaseTableId;
                ActivityData.WorkflowStarterId = UserId;


                // Property tags after "as" become column aliases first; the local tags are
                // substituted after that.
                ActivityData.FormattedQuery = ApplyLocalTags(ConvertTaggedSql(Query), context);

                TryExecuteOnServer(context, instance);

                Log("InternalExecute end");
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                throw;
            }

        }

        /// <summary>
        /// Convert SQL That is constructed with WorkflowProperty tags to SQL with WorkflowProperty SQL Column name
        /// </summary>
        string ConvertTaggedSql(string sql)
        {
            if (string.IsNullOrEmpty(sql))
            {
                return string.Empty;
            }

            string result = sql;
            foreach (var workflowProperty in ActivityData.WorkflowPropertySqlList)
            {
                // Matches "as", in any case, then optional whitespace and the property's tag
                // pattern, and rewrites the whole match as "As <column>".
                var pattern = new Regex("(a|A)(s|S)\\s*" + workflowProperty.GetTagPattern());

                result = pattern.Replace(result, "As " + workflowProperty.GetSQLColumnName());
            }

            return result;
        }

        protected void TryExecuteOnServer(NativeActivityContext context, ActivityInstance instance)
        {
            string ActivityDataSerialized = GartaNia.Workflow.ActivitiesV1.ActivityData.Serialize(ActivityData);
            bool result;
            string strResult = string.Empty;

            // A false return means the call did not get through. It differs from a server answer
            // that reports failure, which runs the Failed branch.
            result = SharedGartaNiaWebService.ExecuteAtomicActivity(InstanceId.ToString(), EventId, ActivityDataSerialized, ref strResult);

            if (result)
            {
                ServerResult = strResult;
                Log("InternalExecute result=" + strResult);
                ResultData = ExecuteSqlActivityResultData.Deserialize(ServerResult);
                if (ResultData.OperationResult.Status == OperationResultStatus.Success)
                {
                    ExecutedBranchName = "Success";
                    executedBranch.Set(context, "Success");
                    // Only a successful result copies the returned property values into the
                    // internal properties.
                    UpdateInternalProperties();
                    this.Activities = this.SuccessActivities;
                    // erase error message
                    CreateUpdateVariable(context, FormTag("errorMessage"), "");
                }
                else
                {
                    ExecutedBranchName = "Failed";
                    executedBranch.Set(context, "Failed");
                    this.Activities = FailedActivities;
                    CreateUpdateVariable(context, FormTag("errorMessage"), ResultData.OperationResult.GetErrorMessage());
                }

                if (this.OnChildActivityCompleted == null)
                {
                    this.OnChildActivityCompleted = new CompletionCallback(ExecuteChildActivities);
                }
                TrackCustomRecord(context, ExecutedBranchName, "Executing");
                // Runs the first child of the chosen branch straight away. Each later child runs
                // from OnChildActivityCompleted.
                ExecuteChildActivities(context, instance);
            }
            else
            {// execution failed May be server is not responding - wait and try again
                Log("ExecuteAtomicActivity failed");
                if (OnWaitServerActivityCompleted == null)
                    OnWaitServerActivityCompleted = WaitServerActivityCompleted;
                Wait(context, OnWaitServerActivityCompleted);
            }

        }

        void ExecuteChildActivities(NativeActivityContext context, ActivityInstance instance)
        {
            int index = currentIndex.Get(context);
            string branchName = executedBranch.Get(context);
            Collection<Activity> activities = branchName == "Success" ? SuccessActivities : FailedActivities;

            // Reaching the end of the branch writes the Closed tracking record; an empty branch
            // closes at once.
            if (index == activities.Count)
            {
                TrackCustomRecord(context, branchName, "Closed");
                return;
            }

            Activity currentActivity = activities[index];
            context.ScheduleActivity(currentActivity, OnChildActivityCompleted);
            this.currentIndex.Set(context, ++index);
        }
        protected void WaitServerActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            TryExecuteOnServer(context, instance);
        }

        /// <summary>
        /// Delay activity execution
        /// </summary>
        void Wait(NativeActivityContext context, CompletionCallback afterWaitCallback)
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
        void UpdateInternalProperties()
        {
            //Save Internal Properties to current propertyTable
            if (ResultData.WorkflowPropertySqlList != null)
            {
                foreach (var workflowProperty in ResultData.WorkflowPropertySqlList)
                {
                    CreateUpdateVariable(null, workflowProperty.GetTag(), workflowProperty.PropertyValue);
                }
            }
            else
            {
                Log("WorkflowPropertySqlList == null");
            }
        }

        /// <summary>
        /// Declares the errorMessage tag, so a parent sequence creates it empty ahead of time.
        /// </summary>
        public override List<string> GetActivityTags()
        {
            return new List<string>
            {
                FormTag("errorMessage")
            };
        }

        // Get child activity with nested childs
        public override List<Activity> GetChildActivities()
        {
            List<Activity> result = new List<Activity>();

            foreach (Activity act in this.SuccessActivities)
            {
                result.Add(act);
                if (act is GartaniaBaseActivity)
                {
                    result.AddRange(((GartaniaBaseActivity)act).GetChildActivities());
                }

                if (act is Parallel)
                {
                    result.AddRange(GetParallelChildren((Parallel)act));
                }
            }

            foreach (Activity act in this.FailedActivities)
            {
                result.Add(act);
                if (act is GartaniaBaseActivity)
                {
                    result.AddRange(((GartaniaBaseActivity)act).GetChildActivities());
                }

                if (act is Parallel)
                {
                    result.AddRange(GetParallelChildren((Parallel)act));
                }
            }

            return result;
        }
    }
}
