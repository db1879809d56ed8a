using GartaNia.Fundamentals.Enums;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Common;
using JSON_functions;
using System;
using System.Activities;
using System.Activities.Statements;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Xml;
using TableId = GartaNia.Fundamentals.Enums.TableId;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class ExecuteWebRequestActivity : GartaniaBaseActivity
    {
        Variable<int> currentIndex;
        Variable<string> executedBranch;
        Variable<string> responseMessage;

        CompletionCallback OnWaitServerActivityCompleted;
        CompletionCallback OnWaitLogActivityCompleted;
        CompletionCallback OnChildActivityCompleted;
        Delay WaitActivity;

        TerminateWorkflow TerminateActivity { get; set; }

        public Collection<Activity> SuccessActivities { get; set; }

        public Collection<Activity> FailedActivities { get; set; }

        Collection<Activity> Activities { get; set; }

        [Browsable(false)]
        public ExecuteWebRequestActivityData ActivityData { get; set; }

        protected string ServerResult { get; set; }

        ExecuteWebRequestResultData ResultData { get; set; }

        [Browsable(false)]
        string ExecutedBranchName { get; set; }

        public ExecuteWebRequestActivity() : base()
        {
            SuccessActivities = new Collection<Activity>();
            FailedActivities = new Collection<Activity>();

            currentIndex = new Variable<int>();
            executedBranch = new Variable<string>();
            responseMessage = new Variable<string>();
        }

        public override List<string> GetActivityTags()
        {
            return new List<string> { FormTag("serverErrorMessage"), FormTag("statusCode"), FormTag("response"), FormTag("parsingErrorMessage") };
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            if (WaitActivity == null)
            {
                WaitActivity = new Delay();
            }
            WaitActivity.Duration = TimeSpan.FromSeconds(30);
            metadata.AddImplementationChild(WaitActivity);

            try
            {
                TerminateActivity = new TerminateWorkflow();
                TerminateActivity.Reason = "Failed to execute web request";
                metadata.AddImplementationChild(TerminateActivity);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }

            base.CacheMetadata(metadata);
            metadata.AddImplementationVariable(currentIndex);
            metadata.AddImplementationVariable(executedBranch);
            metadata.AddImplementationVariable(responseMessage);

            Validate(metadata);
        }

        protected void TryExecuteOnServer(NativeActivityContext context, ActivityInstance instance)
        {
            var url = ActivityData.Url;
            var body = ActivityData.Body;
            ActivityData.Url = ApplyLocalTags(url, context);
            ActivityData.Body = ApplyLocalTags(body, context);

            string activityDataString = ActivitiesV1.ActivityData.Serialize(ActivityData);
            ActivityData.Url = url;
            ActivityData.Body = body;
            string result = String.Empty;

            if (SharedGartaNiaWebService.ExecuteAtomicActivity(InstanceId.ToString(), 0, activityDataString, ref result))
            {
                ServerResult = result;
                Log("InternalExecute result=" + result);

                var resultData = ExecuteWebRequestResultData.Deserialize(result);
                ResultData = resultData;
                if (!resultData.ExecutionFailed)
                {
                    if (resultData.Status == 200)
                    {
                        ExecutedBranchName = "Success";
                        executedBranch.Set(context, "Success");
                        Activities = SuccessActivities;

                        CreateUpdateVariable(context, FormTag("serverErrorMessage"), "");
                        CreateUpdateVariable(context, FormTag("statusCode"), resultData.Status.ToString());
                        CreateUpdateVariable(context, FormTag("response"), resultData.Message);
                        CreateUpdateVariable(context, FormTag("parsingErrorMessage"), "");

                        responseMessage.Set(context, resultData.Message);
                        ParseResponse(context);
                    }
                    else
                    {
                        ExecutedBranchName = "Failed";
                        executedBranch.Set(context, "Failed");
                        Activities = FailedActivities;

                        CreateUpdateVariable(context, FormTag("serverErrorMessage"), resultData.Message);
                        CreateUpdateVariable(context, FormTag("statusCode"), resultData.Status.ToString());
                        CreateUpdateVariable(context, FormTag("response"), resultData.ExceptionMessage);
                    }

                    if (OnChildActivityCompleted == null)
                    {
                        OnChildActivityCompleted = new CompletionCallback(ExecuteChildActivities);
                    }

                    WriteActivityLog(context, instance);
                    TrackCustomRecord(context, executedBranch.Get(context), "Executing");

                    ExecuteChildActivities(context, instance);
                }
                else
                {
                    Log("Failed to execute WebRequest");
                    Log(resultData.ExceptionMessage);

                    var logentry = new WorkflowActivityLogEntryDefinition();
                    logentry.TrackingLevel = (TableId)this.TableId;
                    logentry.Text = "Error executing web request: " + resultData.ExceptionMessage;
                    var definedEntries = ActivityData.ActivityLogEntries;
                    var logEntries = ActivityData.ActivityLogEntries.ToList();
                    logEntries.Add(logentry);
                    ActivityData.ActivityLogEntries = logEntries.ToArray();
                    WriteActivityLog(context, instance);
                    ActivityData.ActivityLogEntries = definedEntries;

                    try
                    {
                        context.ScheduleActivity(TerminateActivity);
                    }
                    catch (Exception ex)
                    {
                        Log(ex.Message);
                        Log(ex.StackTrace);
                    }
                }
            }
            else
            {
                Log("ExecuteAtomicActivity failed");
                if (OnWaitServerActivityCompleted == null)
                {
                    OnWaitServerActivityCompleted = new CompletionCallback(WaitServerActivityCompleted);
                }

                Wait(context, OnWaitServerActivityCompleted);
            }
        }

        void ParseResponse(NativeActivityContext context)
        {
            string parsingErrorMessage = String.Empty;
            try
            {
                if (ActivityData.ResponceType == ExecuteWebRequestActivityData.ResponseType.JSON)
                {
                    foreach (var keyPair in ActivityData.PropertyPaths)
                    {
                        string[] fieldNames = keyPair.Value.Split('.');

                        var input = responseMessage.Get(context);
                        var resultField = (object)String.Empty;
                        foreach (string fieldname in fieldNames)
                        {
                            if (String.IsNullOrEmpty(fieldname))
                            {
                                break;
                            }
                            resultField = GetJSONfield(fieldname, input);
                            if (resultField == null)
                            {
                                // for some reason clear variable if parsing failed
                                CreateUpdateVariable(context, WorkflowProperty.GetTag(keyPair.Key, false), String.Empty);
                                parsingErrorMessage += "Wrong mapping " + keyPair.Value + "; ";
                                break;
                            }
                            input = resultField.ToString();
                        }

                        if (resultField != null)
                        {
                            CreateUpdateVariable(context, WorkflowProperty.GetTag(keyPair.Key, false), resultField.ToString());
                        }
                    }
                }
                else if (ActivityData.ResponceType == ExecuteWebRequestActivityData.ResponseType.XML)
                {
                    foreach (var keyPair in ActivityData.PropertyPaths)
                    {
                        var doc = new XmlDocument();
                        doc.XmlResolver = null;
                        doc.LoadXml(responseMessage.Get(context));
                        object resultField = String.Empty;

                        XmlNode selectedNode = doc.DocumentElement.SelectSingleNode(keyPair.Value);
                        if (selectedNode != null)
                        {
                            resultField = selectedNode.InnerText;
                        }
                        else
                        {
                            parsingErrorMessage += "Wrong mapping " + keyPair.Value + "; ";
                        }

                        if (resultField != null)
                        {
                            CreateUpdateVariable(context, WorkflowProperty.GetTag(keyPair.Key, false), resultField.ToString());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                parsingErrorMessage += "Exception parsing field: " + ex.Message + "; ";
            }

            CreateUpdateVariable(context, FormTag("parsingErrorMessage"), parsingErrorMessage);
        }

        object GetJSONfield(string fieldName, string json)
        {
            var parser = (IEnumerable<KeyValuePair<string, object>>)JSON_functions.Helper.FromJson(json);
            var enumerator = parser.GetEnumerator();
            while (enumerator.MoveNext())
            {
                if (fieldName.ToLower() == enumerator.Current.Key.ToLower())
                {
                    return enumerator.Current.Value;
                }
            }

            return null;
        }

        void ExecuteChildActivities(NativeActivityContext context, ActivityInstance instance)
        {
            var stage = currentIndex.Get(context);
            var branchName = executedBranch.Get(context);
            var activities = branchName == "Success" ? SuccessActivities : FailedActivities;

            if (stage == activities.Count)
            {
                TrackCustomRecord(context, branchName, "Closed");
                return;
            }

            Activity activityToExecute = activities[stage];
            context.ScheduleActivity(activityToExecute, OnChildActivityCompleted);

            currentIndex.Set(context, ++stage);
        }

        protected void WaitServerActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                TryExecuteOnServer(context, instance);
            }
            catch (Exception ex)
            {
                Log("Wait Exception " + ex.Message);
                Log("WaitException " + ex.StackTrace);
                throw;
            }
        }

        private void Wait(NativeActivityContext context, CompletionCallback afterWaitCallback)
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

        public override List<Activity> GetChildActivities()
        {
            var result = new List<Activity>();

            foreach (Activity item in SuccessActivities)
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

            foreach (Activity item in FailedActivities)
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

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            Log("BeforeInternalExecute start");

            base.BeforeInternalExecute(context);

            OnWaitServerActivityCompleted = new CompletionCallback(WaitServerActivityCompleted);
            OnWaitLogActivityCompleted = new CompletionCallback(WaitLogActivityCompleted);
        }



        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                Log("InternalExecute start");

                // Extract base properties to retrieve current GartaNia WorkflowStarterId
                ExtractBaseProperties(context);
                ActivityData.WorkflowBaseId = RecordId;
                ActivityData.WorkflowBaseTableId = (TableId)TableId;
                ActivityData.WorkflowStarterId = UserId;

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

        private void Validate(NativeActivityMetadata metadata)
        {
            if (ActivityData == null || string.IsNullOrEmpty(ActivityData.Url))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

        protected void WriteActivityLog(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                var logTexts = ActivityData.ActivityLogEntries.Select(x => x.Text).ToArray();
                foreach (var logrecord in ActivityData.ActivityLogEntries)
                {
                    logrecord.Text = ApplyLocalTags(logrecord.Text, context);
                }
                string activityDataString = ActivitiesV1.ActivityData.Serialize(ActivityData);
                for (int i = 0; i < logTexts.Length; i++)
                {
                    ActivityData.ActivityLogEntries[i].Text = logTexts[i];
                }
                string result = String.Empty;

                if (SharedGartaNiaWebService.StoreActivityLog(InstanceId.ToString(), 0, activityDataString, ref result))
                {
                    return;
                }
                else
                {
                    Log("WriteActivityLog failed");

                    Wait(context, OnWaitLogActivityCompleted);
                }
            }
            catch (Exception ex)
            {
                Log("WriteActivityLog Exception " + ex.Message);
                Log("WriteActivityLog Exception " + ex.StackTrace);
            }
        }

        protected void WaitLogActivityCompleted(NativeActivityContext context, ActivityInstance instance)
        {
            WriteActivityLog(context, instance);
        }
    }
}
