/*
 * Repeats a list of child activities while a Visual Basic condition is true, up to MaxLoopCount
 * full passes. CacheMetadata compiles the Condition text into an expression child and copies
 * record data from the enclosing sequence. InternalExecute schedules that expression, and
 * OnEvaluatorFinished starts a pass when it returns true. InternalExecuteActivities schedules the
 * children one by one; after the last one, it updates fields and evaluates the condition again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Activities;
using System.ComponentModel;
using System.Xml.Serialization;
using Microsoft.VisualBasic.Activities;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Common;
using System.Activities.Statements;
using System.Collections.ObjectModel;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Worksow activity for while looping
    /// </summary>
    public class WhileActivity : ComplexActivityBase
    {
        /// <summary>
        /// Limits the number of full passes; once the limit is reached, the loop ends as if the
        /// condition were false, with no error.
        /// </summary>
        public int MaxLoopCount { get; set; } = 1000;



        private Collection<Variable> variables;
        private Variable<int> currentIndex;
        private Variable<int> loopCountVariable;
        private CompletionCallback onChildComplete;

        private Delay DelayActivity { get; set; }



        /// <summary>
        /// A Visual Basic expression that must evaluate to a boolean; empty text fails validation.
        /// </summary>
        public string Condition { get; set; }

        public string RuleDesign { get; set; }

        /// <summary>
        /// Built in CacheMetadata from the Condition.
        /// </summary>
        private VisualBasicValue<bool> vbEvaluator;

        public Collection<Activity> Activities { get; set; }

        #region Contractor
        public WhileActivity()
        {
            this.Activities = new Collection<Activity>();
            variables = new Collection<Variable>();
            currentIndex = new Variable<int>();
            loopCountVariable = new Variable<int>();

            // Imports the namespace of EvaluationHelper so the condition can use its types without
            // qualifying them.
            VisualBasicSettings settings = new VisualBasicSettings();
            settings.ImportReferences.Add(new VisualBasicImportReference()
            {
                Assembly = typeof(EvaluationHelper).Assembly.GetName().Name,
                Import = typeof(EvaluationHelper).Namespace
            });

            //Set the VB setting
            VisualBasic.SetSettings(this, settings);

        }
        #endregion Contractor

        #region Protected Methods

        /// <summary>
        /// Root metadata is copied from the enclosing GartaniaSequenceActivity, so this activity has
        /// to sit inside one; any exception is logged and rethrown.
        /// </summary>
        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            try
            {
                Validate(metadata);

                SerializedFieldTypes = ((GartaniaSequenceActivity)metadata.Environment.Root).SerializedFieldTypes;
                TableId = ((GartaniaSequenceActivity)metadata.Environment.Root).TableId;
                RecordId = ((GartaniaSequenceActivity)metadata.Environment.Root).RecordId;
                WorkflowVersionId = ((GartaniaSequenceActivity)metadata.Environment.Root).WorkflowVersionId;

                EvaluationHelper helper = new EvaluationHelper();
                // Every run gets the same helper instance as the variable's default, and the
                // condition can refer to it by the name helper.
                Variable<EvaluationHelper> helperVariable = new Variable<EvaluationHelper>("helper", ctx => helper);
                metadata.AddImplementationVariable(helperVariable);

                // The child position and pass count are workflow variables, so they hold per
                // instance across callbacks; Get and Set fail on unregistered variables.
                metadata.AddImplementationVariable(currentIndex);
                metadata.AddImplementationVariable(loopCountVariable);

                LoadFields(metadata);

                Log("While condition=" + Condition);
                // Rebuilt on every metadata pass, so the current Condition text is used. It is
                // added as an implementation child so it can be scheduled.
                vbEvaluator = new VisualBasicValue<bool>(Condition);
                metadata.AddImplementationChild(vbEvaluator);

                base.CacheMetadata(metadata);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                throw;
            }
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {

            Log("Start While->InternalExecute");
            try
            {
                // Scheduling errors are only logged, so no pass starts.
                context.ScheduleActivity(vbEvaluator, OnEvaluatorFinished);
            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }

            Log("End While->InternalExecute");

        }

        /// <summary>
        /// Executes the child activities one after the other and re-evaluates the condition after the last one
        /// </summary>
        /// <param name="context"></param>
        protected void InternalExecuteActivities(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                //Get Current index
                int currentIndex = this.currentIndex.Get(context);

                //=========================================================
                //Loop logic
                //=========================================================
                if (currentIndex == this.Activities.Count)
                {
                    //Replay to the start
                    currentIndex = 0;
                    // Example with three children: after the third completes, the index is 3,
                    // equal to Count, so it goes back to 0 before the condition is scheduled
                    // again. With no children this branch is taken at once, so each pass only
                    // re-evaluates the condition.
                    this.currentIndex.Set(context, currentIndex);

                    //UpdateFields
                    UpdateFields(context);

                    //Return to the activity condition to check if we need to contine to run this section of code
                    InternalExecute(context, instance);


                    // The count grows after the condition is scheduled but before it runs, so
                    // OnEvaluatorFinished already sees the new value. Example: with MaxLoopCount
                    // 1000, after the 1000th pass the count is 1000, and the loop stops even if
                    // the condition is still true.
                    loopCountVariable.Set(context, loopCountVariable.Get(context) + 1);
                    return;
                }

                if (onChildComplete == null)
                {
                    onChildComplete = new CompletionCallback(InternalExecuteActivities);
                }

                //Get the next activity
                Activity current = this.Activities[currentIndex];

                Log("Schedule child " + current.DisplayName);
                // Only one child runs at a time; the next is scheduled from onChildComplete when
                // this one finishes.
                context.ScheduleActivity(current, onChildComplete);

                //Update the current index
                this.currentIndex.Set(context, ++currentIndex);



            }
            catch (Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                throw;
            }
        }

        /// <summary>
        /// A false result, or reaching MaxLoopCount, schedules nothing more, and the loop
        /// completes.
        /// </summary>
        private void OnEvaluatorFinished(NativeActivityContext context, ActivityInstance completedInstance, bool result)
        {
            Log("While->OnEvaluatorFinished");
            Log("result=" + result.ToString());
            if (result)
            {
                if (loopCountVariable.Get(context) < MaxLoopCount)
                { 
                    // Null is passed as the instance; the pass does not depend on it.
                    InternalExecuteActivities(context, null);
                }
            }
        }

        /// <summary>
        /// Flattens the loop body: each activity is followed by the nested children a
        /// GartaniaBaseActivity or Parallel reports.
        /// </summary>
        public override List<Activity> GetChildActivities()
        {
            List<Activity> children = new List<Activity>();

            foreach (Activity activity in Activities)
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

        protected void Validate(NativeActivityMetadata metadata)
        {
            // Only the condition is mandatory; an empty child list passes validation.
            if (String.IsNullOrEmpty(Condition))
            {
                metadata.AddValidationError("Please fill mandatory fields");
            }
        }
        #endregion
    }
}
