/*
 * Reads a document's content on the server and stores the reply in the variable tagged
 * documentContent.
 */
using System;
using System.Collections.Generic;
using System.Activities;
using GartaNia.Workflow.Common;
using System.Xml.Serialization;
using GartaNia.Workflow.ActivitiesV1;
using GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common;
using GartaNia.Workflow.Activities;

namespace GartaNia.Workflow.ActivitiesV2
{
    public class ReadDocumentContentActivity : SimpleActivity<ReadDocumentContentActivityData>
    {
       
        public override List<string> GetActivityTags()
        {
            return new List<string>() { FormTag("documentContent") };
        }

        protected override void BeforeInternalExecute(NativeActivityContext context)
        {
            base.BeforeInternalExecute(context);
            // Whatever ActivityData held before is replaced by a new empty instance, so values set
            // in the designer are not sent. InternalExecute then fills in the workflow ids.
            ActivityData = new ReadDocumentContentActivityData();
        }

        protected override void AfterInternalExecute(NativeActivityContext context)
        {
            try
            {
                // Failures here are only logged, and the base class still stores the activity log.
                CreateUpdateVariable(context, FormTag("documentContent"), ServerResult);
            }
            catch (Exception ex)
            {
                Log("AfterInternalExecute Exception " + ex.Message);
                Log("AfterInternalExecute Exception " + ex.StackTrace );
            }

        }
    }
}
