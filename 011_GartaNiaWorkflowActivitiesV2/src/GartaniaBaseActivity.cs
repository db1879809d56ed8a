/*
 * Base class for the custom workflow activities: it holds per-run context values (table, record,
 * starter, instance) and a shared property bag that derived activities fill and read. Derived
 * classes implement InternalExecute and child discovery, and Execute runs the
 * BeforeInternalExecute hook first and InternalExecute second. Helpers substitute bracketed
 * placeholders in text, rewrite publisher entries that point at the workflow starter, and report
 * aborts and custom tracking records. Optional diagnostic logging appends to a daily text file
 * beside the assembly and prunes files older than a week, once per day per instance.
 */
using System;
using System.Activities;
using System.Activities.Statements;
using System.Activities.Tracking;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using GartaNia.Fundamentals;
using GartaNia.Fundamentals.Enums.Workflow;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Common;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Also raises PropertyChanged through OnPropertyChanged so designer bindings can observe
    /// changes.
    /// </summary>
    public abstract class GartaniaBaseActivity : NativeActivity , INotifyPropertyChanged
    {
        protected string InternalPropertiesVariableName = "InternalVariables";
        /// <summary>
        /// Directory for log files, filled on the first logged message from the executing
        /// assembly's location and reused afterwards.
        /// </summary>
        private string Path;
        private string ActivityLog = "ActivitiesLog";
        /// <summary>
        /// Static, so one switch enables or silences Log for every activity in the process.
        /// </summary>
        public static bool AdvancedLogging { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;
        
        [Browsable(false)]
        public int TableId { get; set; }
        [Browsable(false)]
        public int RecordId { get; set; }
        [Browsable(false)]
        public int UserId { get; set; }
        [Browsable(false)]
        public string UserName { get; set; }
        [Browsable(false)]
        public Guid InstanceId { get; set; }
        [Browsable(false)]
        public int WorkflowVersionId { get; set; }
        [Browsable(false)]
        public bool HasErrors { get; set; }
        [Browsable(false)]
        public string Description { get; set; }
        /// <summary>
        /// Last time this instance pruned old logs; MinValue means it has not pruned yet.
        /// </summary>
        private DateTime OldLogsCleared { get; set; }
        /// <summary>
        /// Bag of named values that ApplyLocalTags reads and CreateUpdateVariable writes.
        /// </summary>
        [Browsable(false)]
        internal PropertiesContainer InternalProperties { get; set; }

        /// <summary>
        /// Returning true lets derived activities create bookmarks and let the workflow go idle
        /// while waiting.
        /// </summary>
        protected override bool CanInduceIdle => true;
        protected override void Execute(NativeActivityContext context)
        {
            BeforeInternalExecute(context);
            // No ActivityInstance is supplied on the normal path, so implementations must accept
            // null for that argument.
            InternalExecute(context, null);
        }
        protected virtual void BeforeInternalExecute(NativeActivityContext context){}
       
        protected abstract void InternalExecute(NativeActivityContext context, ActivityInstance instance);

        public abstract List<Activity> GetChildActivities();

        /// <summary>
        /// Derived activities override this to advertise their placeholders; FormTag builds a name
        /// prefixed by DisplayName, such as "Approve_Result" for DisplayName "Approve" and postfix
        /// "Result".
        /// </summary>
        public virtual List<string> GetActivityTags()
        {
            return new List<string>();
        }

        protected string FormTag(string tagPostfix)
        {
            return $"{DisplayName}_{tagPostfix}";
        }

        /// <summary>
        /// Requires InternalProperties to be set whenever text is non-empty, because every entry in
        /// its bag is tried as a placeholder.
        /// </summary>
        protected string ApplyLocalTags(string text, NativeActivityContext context)
        {
            if (string.IsNullOrEmpty(text))
            {
                return text;
            }

            Log("ApplyLocalTags");
            var mailSubject = text;
            // Fixed placeholders go first, so a bag entry with the same key, for example
            // "UserName", never gets the chance to replace that text.
            mailSubject = mailSubject.Replace("[workflowStarter]", UserId.ToString());
            mailSubject = mailSubject.Replace("[UserName]", UserName);
            mailSubject = mailSubject.Replace("[baseObjectIdentifier]", RecordId.ToString());
            foreach (DictionaryEntry property in InternalProperties.Propertis)
            {
                // Entries with a null value are skipped, leaving their placeholder in the text
                // unchanged.
                if (property.Value != null)
                {
                    mailSubject = mailSubject.Replace("[" + property.Key + "]", property.Value.ToString());
                }
            }
            return mailSubject;
        }

        /// <summary>
        /// Each value must be registered on the context by the host; Find returns null for a
        /// missing name, and the cast to int or Guid then throws.
        /// </summary>
        protected void ExtractBaseProperties(NativeActivityContext context)
        {
            TableId = (int)context.Properties.Find("TableId");
            RecordId = (int)context.Properties.Find("RecordId");
            UserId = (int) context.Properties.Find("WorkflowStarter");
            UserName = (string) context.Properties.Find("WorkflowStarterName");
            InstanceId = (Guid) context.Properties.Find("InstanceId");
        }

       
     
        private static object LockObject = "lock";

        /// <summary>
        /// Does nothing unless AdvancedLogging is on; the lock serialises appends and pruning
        /// across all instances.
        /// </summary>
        protected void Log(string message)
        {
          

            if (!AdvancedLogging)
            {
                return;
            }

            lock (LockObject)
            {
                try
                {
                    if (string.IsNullOrEmpty(Path))
                    {
                        Path = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                    }

                    ClearOldLogs();

                    // Each line holds the timestamp, instance id, DisplayName and message, and
                    // ends with a bare carriage return.
                    System.IO.File.AppendAllText(System.IO.Path.Combine(Path, GetLogName(DateTime.Now)), DateTime.Now + " -  " + InstanceId + " " + DisplayName + " " + message + "\r");
                }
                catch (Exception)
                {

                    // Any I/O failure is swallowed so logging can never fail the activity.
                    return;
                }
            }
        }

        /// <summary>
        /// Builds ActivitiesLog_yyyy_MM_dd.txt with zero-padded month and day, taken from today's
        /// date.
        /// </summary>
        private string GetLogName(DateTime date)
        {
            return $"{ActivityLog}_{DateTime.Today.Year}_{DateTime.Today.Month.ToString().PadLeft(2, '0')}_{DateTime.Today.Day.ToString().PadLeft(2, '0')}.txt";
        }
        
        private void ClearOldLogs()
        {
            // Runs on the first call and again when the day of the month differs from the last
            // pruning.
            if (OldLogsCleared == DateTime.MinValue || OldLogsCleared.Day != DateTime.Now.Day)
            {
                OldLogsCleared = DateTime.Now;
                string[] files = Directory.EnumerateFiles(Path).ToArray();
                foreach (var file in files)
                {
                    // A log file named ActivitiesLog_yyyy_MM_dd.txt becomes ".yyyy.MM.dd" here,
                    // and the Substring below drops the leading dot so the exact "yyyy.MM.dd"
                    // parse can match.
                    var fileDateString = System.IO.Path.GetFileName(file).Replace("_", ".").Replace(ActivityLog,"").Replace(".txt","");
                    if (!string.IsNullOrEmpty(fileDateString))
                    {
                        fileDateString = fileDateString.Substring(1, fileDateString.Length - 1);
                        DateTime date;
                        // When the parse fails, date stays at DateTime.MinValue, so the year test
                        // below skips files with any other name.
                        DateTime.TryParseExact(fileDateString, "yyyy.MM.dd", null, DateTimeStyles.None,out date);

                        if (date.Year > 2000)
                        {
                            // Only files more than seven whole days older than today are deleted;
                            // a failed deletion only fills errorMessage, which is ignored.
                            if (DateTime.Today.Subtract(date).Days > 7)
                            {
                                string errorMessage = string.Empty;
                                GartaNia.Fundamentals.Functions.File.DeleteFile(file, ref errorMessage);
                            }
                        }
                    }
                  
                }
            }
        }

        protected void ApplyLocalDataToPublisherList(PublisherInformationList publisherInformationList)
        {
            if(publisherInformationList == null)
                return;

            foreach (var publisherInformation in publisherInformationList)
            {
                ApplyLocalPublisherData(publisherInformation);
            }
        }
        /// <summary>
        /// Keys are held weakly, so remembering a publisher's original type and identifier does not
        /// keep the entry alive.
        /// </summary>
        private System.Runtime.CompilerServices.ConditionalWeakTable<PublisherInformation, Tuple<PublisherType, string>> publisherTemplates = new System.Runtime.CompilerServices.ConditionalWeakTable<PublisherInformation, Tuple<PublisherType, string>>();
        /// <summary>
        /// Changes the entry in place, from the type and identifier it had on its first run, and
        /// walks the whole ErrorPublisherInformation chain recursively.
        /// </summary>
        protected void ApplyLocalPublisherData(PublisherInformation publisherInformation)
        {
            // The first call records the entry's original values and later calls restore them, so
            // a WorkflowStarter entry is mapped to the current run's UserId again instead of
            // keeping the first run's user.
            var template = publisherTemplates.GetValue(publisherInformation, p => Tuple.Create(p.PublisherType, p.PublisherIdentifier));
            publisherInformation.PublisherType = template.Item1;
            publisherInformation.PublisherIdentifier = template.Item2;

            if (publisherInformation.PublisherType == PublisherType.WorkflowStarter)
            {
                publisherInformation.PublisherType = PublisherType.User;
                publisherInformation.PublisherIdentifier = UserId.ToString();
            }

            if (publisherInformation.PublisherType == PublisherType.currentDocumentOwner)
            {
                publisherInformation.PublisherType = PublisherType.Role;
                publisherInformation.PublisherIdentifier = UserId.ToString();
            }

            if (publisherInformation.ErrorPublisherInformation != null)
            {
                ApplyLocalPublisherData(publisherInformation.ErrorPublisherInformation);
            }
        }

        /// <summary>
        /// Null values are ignored; an existing key is removed and re-added, so the newest value
        /// wins.
        /// </summary>
        protected void CreateUpdateVariable(NativeActivityContext context, string name, object value)
        {
            if (value != null)
            {
                Log($"Adding property {name} value {value}");

                if (InternalProperties != null)
                {
                    if (InternalProperties.Propertis.ContainsKey(name))
                    {
                        InternalProperties.Propertis.Remove(name);
                        InternalProperties.Propertis.Add(name, value);
                    }
                    else
                    {
                        InternalProperties.Propertis.Add(name, value);
                    }
                }
                else
                {
                    // Without a property bag the value is dropped and only logged.
                    Log("InternalProperties is null");
                }
            }
        }

        public void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// Flattens one level: each branch is listed, followed by whatever a GartaniaBaseActivity
        /// branch reports through GetChildActivities.
        /// </summary>
        protected List<Activity> GetParallelChildren(Parallel parallel)
        {
            List<Activity> activities = new List<Activity>();
            foreach (var parallelBranch in parallel.Branches.ToList())
            {
                activities.Add(parallelBranch);
                if (parallelBranch is GartaniaBaseActivity)
                {
                    activities.AddRange(((GartaniaBaseActivity) parallelBranch).GetChildActivities());
                }
            }

            return activities;
        }

        protected override void Abort(NativeActivityAbortContext context)
        {
            base.Abort(context);
            // A tracking record with status "Error", the reason's message and stack trace is sent
            // only when an abort reason exists; the log line below is written in both cases.
            if (context.Reason != null)
            {
                SharedGartaNiaWebService.SaveTrackingInfo(new WorkflowTrackingItemWrapper
                {
                    Name = DisplayName,
                    Occurred = DateTime.UtcNow,
                    WorkflowInstance = InstanceId.ToString(),
                    StatusString = "Error",
                    Details = $"Message: {context.Reason.Message} Stacktrace: {context.Reason.StackTrace}"
                });
            }
            Log($"{DisplayName} aborted");
        }

        /// <summary>
        /// The status is stored under the "Status" key of a custom record named recordName, and the
        /// record is handed to the runtime's tracking participants.
        /// </summary>
        protected void TrackCustomRecord(NativeActivityContext context, string recordName, string status)
        {
            CustomTrackingRecord customTrackingRecord = new CustomTrackingRecord(recordName);
            customTrackingRecord.Data.Add("Status", status);
            context.Track(customTrackingRecord);
        }
    }
}
