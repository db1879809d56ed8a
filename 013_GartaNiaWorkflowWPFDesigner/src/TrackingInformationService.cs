/*
 * Answers status and error questions about workflow activities from a list of tracking records,
 * and passes selection and click notifications on to subscribers as events. Records match an
 * activity by name after ToLower on both sides. The list is read from last to first, so later
 * records take priority over earlier ones.
 */
using GartaNia.Fundamentals.Model;
using GartaNia.Fundamentals.Model.Workflow;
using System;
using System.Linq;

namespace GartaNia.Workflow.WPFDesigner
{
    public class TrackingInformationService
    {
        #region

        public event EventHandler<SelectedActivityChangedEventArgs> OnActivityClicked;

        public event EventHandler<SelectedActivityChangedEventArgs> OnSelectedActivityChanged;

        private GartaNiaObjectList<WorkflowTrackingItem> WorkflowItems
        {
            get;
            set;
        }
        #endregion

        /// <summary>
        /// The list may be null; both queries then return their empty result.
        /// </summary>
        public TrackingInformationService(GartaNiaObjectList<WorkflowTrackingItem> workflowItems)
        {
            this.WorkflowItems = workflowItems;
        }

        /// <summary>
        /// Works in two passes. An Error record anywhere for the name wins, even over a later
        /// Closed record: for the records A Executing, A Error, A Closed the result is Error.
        /// </summary>
        public WorkflowTrackingItem.ActivityExecutionStatus GetActivityStatus(string activityName)
        {
            // Catch, if there are no workflow items.
            if (this.WorkflowItems == null)
            {
                return WorkflowTrackingItem.ActivityExecutionStatus.NotExecuted;
            }
            // With an empty list both loops would also fall through to NotExecuted.
            if (this.WorkflowItems.Count() == 0)
            {
                return WorkflowTrackingItem.ActivityExecutionStatus.NotExecuted;
            }

            // Step 1: Check the status from the end

            // backwards, so that if a error was met, it returns error 
            for (int i = this.WorkflowItems.Count - 1; i >= 0; i--)
            {
                // A null record name or a null activityName throws here.
                if (this.WorkflowItems[i].Name.ToLower() == activityName.ToLower())
                {
                    switch (this.WorkflowItems[i].StatusString)
                    {
                        case "Error":
                            return Fundamentals.Model.Workflow.WorkflowTrackingItem.ActivityExecutionStatus.Error;
                    }
                }
            }

            // Step 2: Check for the last executed or executing state

            for (int i = this.WorkflowItems.Count - 1; i >= 0; i--)
            {
                // Without an error, the latest Closed or Executing record decides the result. Any
                // other status string is skipped, and if no record matches the result is
                // NotExecuted.
                if (this.WorkflowItems[i].Name.ToLower() == activityName.ToLower())
                {
                    switch (this.WorkflowItems[i].StatusString)
                    {
                        case "Closed":
                            return Fundamentals.Model.Workflow.WorkflowTrackingItem.ActivityExecutionStatus.Executed;
                        case "Executing":
                            return Fundamentals.Model.Workflow.WorkflowTrackingItem.ActivityExecutionStatus.Executing;
                    }
                }
            }

            return WorkflowTrackingItem.ActivityExecutionStatus.NotExecuted;
        }

        /// <summary>
        /// Returns the Details of the latest Error record for the name, or an empty string if there
        /// is none.
        /// </summary>
        public string GetActivityError(string activityName)
        {
            if (this.WorkflowItems == null)
            {
                return string.Empty;
            }

            // from backward, take the last error (might have been more than one)
            for (int i = this.WorkflowItems.Count - 1; i >= 0; i--)
            {
                if (this.WorkflowItems[i].Name.ToLower() == activityName.ToLower())
                {
                    switch (this.WorkflowItems[i].StatusString)
                    {
                        case "Error":
                            return this.WorkflowItems[i].Details;
                    }
                }
            }
            return string.Empty;
        }

        public void SelectedActivityChanged(string activityName)
        {
            if (OnSelectedActivityChanged != null)
            {
                // The sender is null, so handlers learn which activity was selected only from the
                // event arguments.
                OnSelectedActivityChanged(null, new SelectedActivityChangedEventArgs(activityName));
            }
        }

        public void ActivityClicked(string activityName)
        {
            // A click first raises the selection event and then the click event, so selection
            // handlers run before click handlers.
            this.SelectedActivityChanged(activityName);
            if (OnActivityClicked != null)
            {
                OnActivityClicked(null, new SelectedActivityChangedEventArgs(activityName));
            }
        }

        public class SelectedActivityChangedEventArgs : EventArgs
        {
            public string ActivityName
            {
                get;
                set;
            }

            public SelectedActivityChangedEventArgs(string activityName)
            {
                this.ActivityName = activityName;
            }
        }
    }
}
