using GartaNia.Workflow.Common;
using System;
using System.Activities;
using System.Xml.Serialization;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    /// <summary>
    /// Set Metaform Activity
    /// </summary>
    public class SetMetaformFieldActivity : SimpleActivity<SetMetaFormFieldsActivityData>
    {
        #region Protected Methods

        /// <summary>
        /// Empty on purpose: no fields are mandatory.
        /// </summary>
        protected override void Validate(NativeActivityMetadata metadata)
        {
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            // The list is rebuilt on each run from the current workflow properties.
            ActivityData.WorkflowPropertyList = new WorkflowPropertyList();
            foreach (string key in InternalProperties.Propertis.Keys)
            {
                // Example: "Workflow.Status" is sent as "Status"; every occurrence of the prefix
                // is removed, not just a leading one.
                string workflowKey = key.Replace("Workflow.", "");
                // Properties with a null value are skipped entirely rather than sent empty.
                if (InternalProperties.Propertis[key] != null)
                {
                    Log("Key=" + workflowKey + " value=" + InternalProperties.Propertis[key].ToString());
                    ActivityData.WorkflowPropertyList.Add(new WorkflowProperty(workflowKey, InternalProperties.Propertis[key].ToString()));
                }
            }
        }

        #endregion 
    }
}
