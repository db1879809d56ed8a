/*
 * Sends a form as tasks to recipients and pauses the workflow until the form comes back. Before
 * the server call, it resolves tags in the task and notification texts from copies kept on the
 * first run. A reply of "True" creates a bookmark named from the instance and event ids; any other
 * reply schedules a TerminateWorkflow child. On resume, approver fields from the submitted form
 * are copied into workflow variables and the activity log is stored.
 */
using GartaNia.Workflow.ActivitiesV1;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Activities;
using System.Xml.Serialization;
using GartaNia.Workflow.Activities;
using GartaNia.Workflow.Common;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using System.Activities.Statements;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class SendFormActivity : SimpleActivity<SendFormActivityData>
    {

        /// <summary>
        /// Built in CacheMetadata and registered there as an implementation child, which the
        /// runtime requires before the child can be scheduled.
        /// </summary>
        private TerminateWorkflow TerminateActivity { get; set; }

        private string taskSubjectTemplate;
        private string taskBodyTemplate;
        /// <summary>
        /// For each notification, this holds its original subject at index 0 and its body at index
        /// 1, in the order of EmailNotificationList.
        /// </summary>
        private List<string[]> notificationTemplates;

        public override List<string> GetActivityTags()
        {
            return new List<string>() { FormTag("approverId"), FormTag("approverName") };
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            base.CacheMetadata(metadata);
            try
            {
                TerminateActivity = new TerminateWorkflow();
                InArgument<string> argument = "Failed to create any task";
                TerminateActivity.Reason = argument;
                metadata.AddImplementationChild(TerminateActivity);
            }
            catch (System.Exception) { }
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);

            try
            {
                // The templates are captured only once per activity object, so later runs, such as
                // inside a loop, start again from the unresolved texts.
                if (notificationTemplates == null)
                {
                    taskSubjectTemplate = ActivityData.TaskSubject;
                    taskBodyTemplate = ActivityData.TaskBody;
                    notificationTemplates = ActivityData.EmailNotificationList.Select(item => new[] { item.Subject, item.Body }).ToList();
                }

                // Tags are resolved from the texts kept before the first run, so the task body and
                // subject sent to the server hold the resolved values.
                ActivityData.TaskBody = ApplyLocalTags(taskBodyTemplate, context);
                ActivityData.TaskSubject = ApplyLocalTags(taskSubjectTemplate, context);
                ActivityData.TaskBody = ApplyLocalTags(ActivityData.TaskBody, context);
                ApplyLocalDataToPublisherList(ActivityData.TaskRecipients);
                int index = 0;
                // This relies on EmailNotificationList keeping the count and order it had on the
                // first run. Example: for item 0 the body comes from entry [0][1] and the subject
                // from [0][0], after which index becomes 1.
                foreach (var item in ActivityData.EmailNotificationList)
                {
                    item.Body = ApplyLocalTags(notificationTemplates[index][1], context);
                    item.Subject = ApplyLocalTags(notificationTemplates[index++][0], context);
                    ApplyLocalDataToPublisherList(item.EmailRecipients);
                }
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

        /// <summary>
        /// Unlike the base version, this does not store the activity log on success;
        /// OnResumeBookmark stores it once the form comes back. A failed call waits 30 seconds and
        /// retries.
        /// </summary>
        protected override void TryExecuteOnServer(NativeActivityContext context, ActivityInstance instance)
        {
            string data = GartaNia.Workflow.ActivitiesV1.ActivityData.Serialize(ActivityData);
            string resultData = string.Empty;
            if (SharedGartaNiaWebService.ExecuteAtomicActivity(InstanceId.ToString(), EventId, data, ref resultData))
            {
                ServerResult = resultData;
                Log("InternalExecute result=" + resultData);
                AfterInternalExecute(context);
                return;
            }
            Log("ExecuteAtomicActivity failed");
            Wait(context, OnWaitServerActivityCompleted);
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            // The comparison is exact and case-sensitive, so "true" or " True" also leads to
            // termination.
            if (ServerResult == "True")
            {
                // The bookmark is resumed by name, so whoever resumes it must use the name
                // GetBookmarkName builds from the same instance and event id.
                context.CreateBookmark(GetBookmarkName(InstanceId, EventId), OnResumeBookmark);
                Log("Bookmark created:" + GetBookmarkName(InstanceId, EventId));
            }
            else
            {
                try
                {
                    // Terminates the workflow with the reason set in CacheMetadata.
                    context.ScheduleActivity(TerminateActivity);
                }
                catch (System.Exception ex)
                {
                    Log(ex.Message);
                    Log(ex.StackTrace);
                }
            }
        }

        /// <summary>
        /// Called with the submitted form fields as an IGartaNiaField array; a payload of another
        /// type throws here and is only logged.
        /// </summary>
        public void OnResumeBookmark(NativeActivityContext context, Bookmark bookmark, object obj)
        {
            try
            {
                ExtractBaseProperties(context);
                Log("Bookmark resumed:" + bookmark.Name);
                // Matching uses Contains, so any field whose name includes approverName or
                // approverId sets the variable. When several fields match, the last one in the
                // array wins. A null value is stored as it is.
                foreach (IGartaNiaField field in (IGartaNiaField[])obj)
                {
                    Log("FieldName=" + field.FieldName);
                    if (field.FiledValue != null)
                    {
                        Log("FieldValue=" + field.FiledValue.ToString());
                    }
                    else
                    {
                        Log("FieldValue=null");
                    }
                    //Assign last approver
                    if (field.FieldName.Contains("approverName"))
                    {
                        CreateUpdateVariable(context, FormTag("approverName"), field.FiledValue);
                    }
                    //Assign last approver
                    if (field.FieldName.Contains("approverId"))
                    {
                        CreateUpdateVariable(context, FormTag("approverId"), field.FiledValue);
                    }
                }
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
            // Runs even when the loop above failed, so the log is stored on every resume.
            WriteActivityLog(context, null);
        }

        /// <summary>
        /// The name is the instance Guid in its default hyphenated form, an underscore and the
        /// event id, such as "{guid}_7" for event 7.
        /// </summary>
        public static string GetBookmarkName(Guid instanceId, int eventId)
        {
            return instanceId.ToString() + "_" + eventId.ToString();
        }

        protected override void Validate(NativeActivityMetadata metadata)
        {
            // A form id of 0 counts as unset, and at least one task recipient is required.
            if (ActivityData == null || ActivityData.FormId == 0 || ActivityData.TaskRecipients.Count == 0)
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }

    }
}
