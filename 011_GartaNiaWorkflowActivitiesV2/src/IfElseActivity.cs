using System.Activities;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Microsoft.VisualBasic.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class IfElseActivity : ComplexActivityBase
    {
        Collection<Variable> variables;
        Variable<int> currentIndex;
        CompletionCallback<bool> onEvaluatorFinished;

        List<VisualBasicValue<bool>> vbEvaluatorList { get; set; }

        public Collection<Activity> Branches { get; set; }

        public IfElseActivity() : base()
        {
            variables = new Collection<Variable>();
            currentIndex = new Variable<int>();
            Branches = new Collection<Activity>();

            VisualBasicSettings settings = new VisualBasicSettings();
            settings.ImportReferences.Add(new VisualBasicImportReference()
            {
                Assembly = typeof(EvaluationHelper).Assembly.GetName().Name,
                Import = typeof(EvaluationHelper).Namespace
            });
            VisualBasic.SetSettings(this, settings);
        }

        protected override void CacheMetadata(NativeActivityMetadata metadata)
        {
            try
            {
                SerializedFieldTypes = ((GartaniaSequenceActivity)metadata.Environment.Root).SerializedFieldTypes;

                TableId = ((GartaniaSequenceActivity)metadata.Environment.Root).TableId;
                RecordId = ((GartaniaSequenceActivity)metadata.Environment.Root).RecordId;
                WorkflowVersionId = ((GartaniaSequenceActivity)metadata.Environment.Root).WorkflowVersionId;

                EvaluationHelper helper = new EvaluationHelper();
                Variable<EvaluationHelper> helperVar = new Variable<EvaluationHelper>
                ("helper", ctx => helper);
                metadata.AddImplementationVariable(helperVar);
                vbEvaluatorList = new List<VisualBasicValue<bool>>();

                if (RecordId > 0)
                {
                    metadata.AddImplementationVariable(currentIndex);
                    LoadFields(metadata);

                    foreach (IfElseBranchActivity item in Branches)
                    {
                        if (!string.IsNullOrEmpty(item.Condition))
                        {
                            VisualBasicValue<bool> cond = new VisualBasicValue<bool>(item.Condition);
                            vbEvaluatorList.Add(cond);
                            metadata.AddImplementationChild(cond);
                        }
                    }
                }


                base.CacheMetadata(metadata);
            }
            catch (System.Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                throw;
            }
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);

            UpdateFields(context);
        }

        protected override void InternalExecute(NativeActivityContext context, ActivityInstance instance)
        {
            try
            {
                int index = 0;
                if (vbEvaluatorList.Count == 0)
                {
                    if (Branches.Count > 0 && string.IsNullOrEmpty(((IfElseBranchActivity)Branches[Branches.Count - 1]).Condition))
                    {
                        context.ScheduleActivity(Branches[Branches.Count - 1]);
                    }
                    return;
                }
                currentIndex.Set(context, index);
                onEvaluatorFinished = new CompletionCallback<bool>(OnEvaluatorFinished);
                context.ScheduleActivity(vbEvaluatorList[index], onEvaluatorFinished);
            }
            catch (System.Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
                throw;
            }
        }

        void OnEvaluatorFinished(NativeActivityContext context, ActivityInstance completedInstance, bool result)
        {
            try
            {
                var stage = currentIndex.Get(context);

                if (result)
                {
                    context.ScheduleActivity(Branches[stage]);
                }
                else
                {
                    stage++;
                    if (stage == Branches.Count - 1 && string.IsNullOrEmpty(((IfElseBranchActivity)Branches[stage]).Condition))
                    {
                        // this path has empty condition so it should be the last one
                        context.ScheduleActivity(Branches[stage]);

                        return;
                    }

                    if (stage == vbEvaluatorList.Count)
                    {
                        return;
                    }

                    currentIndex.Set(context, stage);
                    context.ScheduleActivity(vbEvaluatorList[stage], onEvaluatorFinished);
                }
            }
            catch (System.Exception ex)
            {
                Log(ex.Message);
                Log(ex.StackTrace);
            }
        }

        public override List<Activity> GetChildActivities()
        {
            var result = new List<Activity>();

            foreach (Activity item in Branches)
            {
                result.Add(item);

                if (item is GartaniaBaseActivity)
                {
                    result.AddRange(((GartaniaBaseActivity)item).GetChildActivities());

                }
            }

            return result;
        }
    }
}
