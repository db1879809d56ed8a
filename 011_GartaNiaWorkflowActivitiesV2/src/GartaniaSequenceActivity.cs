using System;
using System.Activities;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using GartaNia.Workflow.Activities;
using System.Activities.Statements;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Runs its children one at a time in list order, sharing one InternalProperties container with
    /// every nested descendant that is a GartaniaBaseActivity.
    /// </summary>
    public class GartaniaSequenceActivity : GartaniaBaseActivity
    {
        Collection<Activity> children; 
        Collection<Variable> variables;

        Variable<int> currentIndex;
        CompletionCallback onChildComplete;


        // ctro
        public GartaniaSequenceActivity()
        {
            children = new Collection<Activity>();
            variables = new Collection<Variable>();
            currentIndex = new Variable<int>();
        }

        [Browsable(false)]
        new public Collection<Activity> Activities
        {
            get { return this.children; }
        }
        [Browsable(false)]
        new public Collection<Variable> Variables
        {
            get { return this.variables; }
        }


        // If base class a derived from another GartaniaBaseActivity 
        // need to override cache metadata to create internal properties
        // InternalProperties must be specified and contain information about all paths from base class root - UserTask
        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            //must to be first all because base call can broke the shema
            base.CacheMetadata(metadata);

            // currentIndex has to be registered as an implementation variable, or Get and Set on
            // it fail at run time.
            metadata.AddImplementationVariable(this.currentIndex);

            // When Sequence has been moved in root
            DeserializeInternalProperties(); // Do not delete both of these lines
            // DeserializeInternalProperties already creates the container when it is null, so this
            // check only matters if deserialization leaves it null.
            if (InternalProperties == null)  // They restore data in forming chain
            {                               
                InternalProperties = new PropertiesContainer();
            }
            Log("Start apply internal properties" );
            List<string> tags = new List<string>();
            // GetChildActivities walks nested children too, so descendants at any depth receive
            // the same container and add their tags.
            foreach (Activity child in this.GetChildActivities())
            {
                if (child is GartaniaBaseActivity)
                {
                    (child as GartaniaBaseActivity).InternalProperties = InternalProperties;
                    tags.AddRange((child as GartaniaBaseActivity).GetActivityTags());
                    Log("Apply property for " + child.DisplayName);
                }
            }
            // Each collected tag gets an empty value up front, so later steps can read it before
            // anything has written it. Tags that repeat are written more than once with the same
            // empty value.
            foreach (string tag in tags)
            {
                this.CreateUpdateVariable(null, tag, string.Empty);
            }
            Log("End apply internal properties");
        }

        // If base class a derived from another GartaniaBaseActivity 
        // need to override CreateVariables or BeforeInternalExecute to set variables and variables tag values after variables are Created
 
        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            // context.Properties.Add throws if the name is already there, so these values can be
            // added only once in a given execution scope.
            if (AddBaseProperties)
            {
                context.Properties.Add("TableId", TableId);
                context.Properties.Add("RecordId", RecordId);
                context.Properties.Add("WorkflowStarter", UserId);
                context.Properties.Add("WorkflowStarterName", UserName);
                context.Properties.Add("InstanceId", InstanceId);
            }
        }

        /// <summary>
        /// Serves both as the first entry and as the completion callback for each child, so one
        /// call schedules one child and the next call comes when it finishes.
        /// </summary>
        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            int index = currentIndex.Get(context);

            // When the index reaches the child count every child has completed; returning without
            // scheduling ends the sequence. An empty Activities list ends at once.
            if (index == Activities.Count)
            {
                return;
            }

            // The callback is made once and reused, so each child completes into this same method.
            if (onChildComplete == null)
            {
                onChildComplete = new CompletionCallback(InternalExecute);
            }
            Activity currentActivity = this.Activities[index];
            context.ScheduleActivity(currentActivity, onChildComplete);
            // The index is advanced after scheduling and kept in a workflow variable, not a field,
            // so it survives persistence and is separate for each running instance.
            this.currentIndex.Set(context, ++index);
        }

        // Get child activity with nested childs
        public override List<Activity> GetChildActivities()
        {
            List<Activity> result = new List<Activity>();
            foreach (Activity act in this.Activities)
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
        public void AddProperty(string name)
        {
            if (InternalProperties == null)
            {
                InternalProperties = new PropertiesContainer();
            }
            this.CreateUpdateVariable(null, name, string.Empty);
        }
        public void ClearInternalProperties()
        {
            if (InternalProperties == null)
            {
                InternalProperties = new PropertiesContainer();
            }
            // Clears the stored entries but keeps the container object, so children that share it
            // see the now empty set.
            InternalProperties.Propertis.Clear();
        }
        public void SerializeInternalProperties()
        {
            // Throws if InternalProperties is still null, because unlike the other members this
            // one does not create it.
            SerializedInternalProperties = InternalProperties.SerializeProperties();
        }

        public void DeserializeInternalProperties()
        {
            if (InternalProperties == null)
            {
                InternalProperties = new PropertiesContainer();
            }
            InternalProperties.DeserializeProperties(SerializedInternalProperties);
        }

        [Browsable(false)]
        new public string SerializedFieldTypes 
        { 
             get; set;
        }

        [Browsable(false)]
        new public string SerializedInternalProperties
        {
            get;set;
        }

        new public bool AddBaseProperties
        {
            get;
            set;
        }
    }
}
