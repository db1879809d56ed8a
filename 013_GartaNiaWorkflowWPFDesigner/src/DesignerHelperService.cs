/*
 * Connects a WPF workflow designer to the rest of the program. Two static setup steps map each
 * activity type to the designer class that draws it and write the embedded icon images to a
 * per-application read-only folder. An instance holds the designer, the provider, the root
 * activity, the workflow version and a fixed tracking flag. Root and WorkflowVersion are set after
 * construction and must be assigned before ValidateName or GetWorkflowPropertyList runs, because
 * both read them without a null check. Callers report revalidation through OnRevalidate, which
 * raises this class's events, and can ask TryRefresh to force the designer view through a layout
 * pass.
 */
using System;
using System.ComponentModel;

using GartaNia.Fundamentals.Model.Workflow;
using GartaNia.Workflow.ActivitiesV2;
using System.Activities;
using System.Activities.Presentation;
using System.Activities.Presentation.Metadata;
using GartaNia.Workflow.WPFDesigner.Designers;
using GartaNia.Workflow.Activities;
using GartaNia.Fundamentals.Model;
using System.IO;
using File = System.IO.File;
using Activity = System.Activities.Activity;

namespace GartaNia.Workflow.WPFDesigner
{
    /// <summary>
    /// Can be created to help using the workflow designer.
    /// </summary>
    public class DesignerHelperService
    {
        #region Private variables
        /// <summary>
        /// Backing field for IsTrackingMode; it is assigned only through the private setter, so
        /// after the constructor it does not change.
        /// </summary>
        bool _IsTrackingMode = false;
        #endregion

        #region Events
        /// <summary>
        /// Event called when the OnRevalidate function is called.
        /// </summary>
        public event Revalidated OnRevalidated;

        /// <summary>
        /// Called when the activity data of an activity has changed, so a code generation is needed.
        /// </summary>
        public event EventHandler OnActivityDataChanged;
        #endregion

        #region Constructors
        /// <summary>
        /// Creates a designer helper instance.
        /// </summary>
        /// <param name="designer">The workflow designer instance.</param>
        /// <param name="provider">The provided provider.</param>
        /// <param name="isTrackingMode">False, if the user currently edits the workflow. True, if the user views a tracking instance.</param>
        public DesignerHelperService(WorkflowDesigner designer, Provider provider, bool isTrackingMode = false)
        {
            // TryRefresh is the only member that uses the designer, so a null designer is accepted
            // here and only fails there.
            this.Designer = designer;
            this.Provider = provider;
            // The mode is fixed for the lifetime of the instance because the property setter is
            // private.
            this.IsTrackingMode = isTrackingMode;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets the workflow designer.
        /// </summary>
        private WorkflowDesigner Designer { get; set; }

        /// <summary>
        /// Registers the attributes for the placement in the designer.
        /// </summary>
        public static void ApplyAttributes()
        {
            // The builder only collects the mappings; none of them takes effect until the finished
            // table is added to the metadata store at the end of the method.
            AttributeTableBuilder builder = new AttributeTableBuilder();
            // A DesignerAttribute on an activity type names the WPF designer class that the
            // workflow designer uses to draw instances of that type.
            builder.AddCustomAttributes(typeof(GartaniaSequenceActivity), new DesignerAttribute(typeof(GartaniaSequenceActivityDesigner)));
            builder.AddCustomAttributes(typeof(SendEmailActivity), new DesignerAttribute(typeof(SendEmailActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.DelayActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.DelayActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.WhileActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.WhileActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.CreateDocumentFromTemplateActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.CreateDocumentFromTemplateActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.SendFormActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.SendFormActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.CreateArchiveCabinetActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.CreateArchiveCabinetActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.CreateDepartmentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.CreateDepartmentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.IfElseBranchActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.IfElseBranchActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.IfElseActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.IfElseActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExecuteSqlActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExecuteSqlActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.SignDocumentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.SignDocumentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.AssignTaxonomyActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.AssignTaxonomyActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.CreateCaseActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.CreateCaseActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.CreateTaskActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.CreateTaskActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.DeleteDocumentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.DeleteDocumentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.DeleteVersionHistoryActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.DeleteVersionHistoryActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExternalPublishToTelleRaActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExternalPublishToTelleRaActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExternalPublishToSharePointActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExternalPublishToSharePointActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExternalUnpublishFromTelleRaActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExternalUnpublishFromTelleRaActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExternalUnpublishFromSharePointActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExternalUnpublishFromSharePointActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.LogEventActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.LogEventActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.MoveArchiveCabinetActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.MoveArchiveCabinetActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.MoveDepartmentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.MoveDepartmentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.MoveDocumentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.MoveDocumentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.PublishDocumentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.PublishDocumentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.RemergeDocumentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.RemergeDocumentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ReadDocumentContentActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ReadDocumentContentActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.SendDocumentByEmailActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.SendDocumentByEmailActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.SetMetaformFieldActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.SetMetaformFieldActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.StartWorkflowActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.StartWorkflowActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExternalProgramActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExternalProgramActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.MoveFileActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.MoveFileActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.MoveFormActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.MoveFormActivityDesigner)));
            // The framework's own Parallel statement also gets a designer from this project, so
            // parallel branches are drawn with these visuals instead of the framework's default
            // designer.
            builder.AddCustomAttributes(typeof(System.Activities.Statements.Parallel), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ParallelActivityDesigner)));
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.ExecuteWebRequestActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.ExecuteWebRequestActivityDesigner)));
            // The designer class name differs from the activity type name here, so a search by
            // matching names will not find this pair.
            builder.AddCustomAttributes(typeof(GartaNia.Workflow.ActivitiesV2.TerminateWorkflowActivity), new DesignerAttribute(typeof(GartaNia.Workflow.WPFDesigner.Designers.TerminateActivityDesigner)));

            // MetadataStore is global to the application domain, so these mappings apply to every
            // designer created after this call, and calling the method again adds another table
            // with the same attributes.
            MetadataStore.AddAttributeTable(builder.CreateTable());
        }

        /// <summary>
        /// Saves all the workflow icons in the ReadOnly folder
        /// </summary>
        public static void SaveIcons()
        {
            // The folder must exist before any Save call below, because saving an image into a
            // missing directory throws.
            GartaNia.Fundamentals.Functions.Folder.CheckExistsOrCreateFolder(DesignerHelperService.ReadOnlyFolderName);
            string path;

            // Each block writes one embedded image only if no file of that name exists yet, so an
            // existing file is never overwritten and a changed resource image does not replace an
            // older copy.
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "DocumentFromTemplate_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.DocumentFromTemplate_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "email_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.email_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "nav_refresh_blue.png");
            if (!File.Exists(path))
                Properties.Resources.nav_refresh_blue.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "window_gear.png");
            if (!File.Exists(path))
                Properties.Resources.window_gear.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Timer_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.Timer_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Cabinet_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.Cabinet_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "OU_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.OU_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "CustomIfElseActivity.png");
            if (!File.Exists(path))
                Properties.Resources.CustomIfElseActivity.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "table_sql_run.png");
            if (!File.Exists(path))
                Properties.Resources.table_sql_run.Save(path);
            // The file is stored under exactly this name, with no extension added, so any code
            // that loads it must use the same name.
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "sign_document_16x16");
            if (!File.Exists(path))
                Properties.Resources.sign_document_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "TaskChecked_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.TaskChecked_16x16.Save(path);
            // As above, this name has no extension, so the file on disk is called exactly
            // "DeleteDocumentActivity".
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "DeleteDocumentActivity");
            if (!File.Exists(path))
                Properties.Resources.DeleteDocumentActivity.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "DocumentFinishEditing_16x16");
            if (!File.Exists(path))
                Properties.Resources.DocumentFinishEditing_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "FolderClosed_16x16");
            if (!File.Exists(path))
                Properties.Resources.FolderClosed_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Journal_16x16");
            if (!File.Exists(path))
                Properties.Resources.Journal_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "ExternalPublish_16x16");
            if (!File.Exists(path))
                Properties.Resources.ExternalPublish_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "ExternalUnpublish_16x16");
            if (!File.Exists(path))
                Properties.Resources.ExternalUnpublish_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "notebook_edit");
            if (!File.Exists(path))
                Properties.Resources.notebook_edit.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Move_16x16");
            if (!File.Exists(path))
                Properties.Resources.Move_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Tick_16x16");
            if (!File.Exists(path))
                Properties.Resources.Tick_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "document_readcontent_16x16");
            if (!File.Exists(path))
                Properties.Resources.document_readcontent_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Publish_16x16");
            if (!File.Exists(path))
                Properties.Resources.Publish_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "element_into");
            if (!File.Exists(path))
                Properties.Resources.element_into.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "application_run_plain_16x16");
            if (!File.Exists(path))
                Properties.Resources.application_run_plain_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "Delete_16x16");
            if (!File.Exists(path))
                Properties.Resources.Delete_16x16.Save(path);
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "window_gear.png");
            if (!File.Exists(path))
                Properties.Resources.window_gear.Save(path);
            // The file name differs from the resource name: the FlowChart_16x16 resource is saved
            // as "FlowChart.png".
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "FlowChart.png");
            if (!File.Exists(path))
                Properties.Resources.FlowChart_16x16.Save(path);
            // Each file is written as a separate check-then-save step, so an exception on one
            // image stops the method and leaves the images after it unsaved.
            path = Path.Combine(DesignerHelperService.ReadOnlyFolderName, "WebRequest_16x16.png");
            if (!File.Exists(path))
                Properties.Resources.WebRequest_16x16.Save(path);
        }

        /// <summary>
        /// Gets the workflow root activity.
        /// </summary>
        public GartaniaBaseActivity Root { get; set; }

        /// <summary>
        /// Gets the workflow version.
        /// </summary>
        public WorkflowVersion WorkflowVersion { get; set; }

        /// <summary>
        /// Gets the provider.
        /// </summary>
        public Provider Provider { get; set; }

        /// <summary>
        /// Gets the flag that indicates if the the designer has to be opened in "Edit" mode (isTrackingMode = false) or "Tracking" mode.
        /// </summary>
        public bool IsTrackingMode
        {
            get
            {
                return _IsTrackingMode;
            }
            // Private, so only the constructor can switch between edit and tracking mode.
            private set
            {
                _IsTrackingMode = value;
            }
        }

        /// <summary>
        /// Gets the relative path of the folder, where the read-only files are stored.
        /// </summary>
        public static string ReadOnlyFolderName
        {
            // The path is worked out again on every access by asking the shared IO helper for the
            // read-only application data folder of the "Workflow" area; SaveIcons uses it for
            // every file.
            get
            {
                // Set the ReadOnly folder
                return Fundamentals.Functions.IO.Path.GetAppDataReadOnlyFolder("Workflow");
            }
        }
        #endregion

        #region Public functions
        /// <summary>
        /// Validates, if the new activity name can be used within the workflow.
        /// </summary>
        /// <param name="name">The new activity name.</param>
        /// <param name="checkedActivity">The activity, which is checked.</param>
        /// <returns></returns>
        public bool ValidateName(string name, Activity checkedActivity)
        {
            // Root must be set before this runs. Only the activities returned by
            // Root.GetChildActivities are compared, and a null name or a null DisplayName on any
            // of them throws.
            foreach (Activity activity in this.Root.GetChildActivities())
            {
                // The activity being renamed is skipped, so keeping its current name is allowed.
                // Names are compared after ToLower, so "Send Mail" and "send mail" conflict.
                if ((!activity.Equals(checkedActivity))                        // not the same activity
                    && ((activity.DisplayName.ToLower()) == (name.ToLower()))  // names are the same
                    )
                {
                    // The first clash decides the result and the rest of the children are not
                    // checked.
                    return false;
                }
            }
            // This is also the result when Root has no children.
            return true;
        }

        /// <summary>
        /// Gets the list of workflow properties as a data structure.
        /// </summary>
        /// <returns>The list of properties.</returns>
        public WorkflowPropertyList GetWorkflowPropertyList()
        {
            WorkflowPropertyList workflowProperties = new WorkflowPropertyList();

            // WorkflowVersion must be set before this runs. Each version property gives one entry
            // with an empty value, in the version's order, and duplicate names are not filtered
            // out.
            foreach (WorkflowVersionProperty property in this.WorkflowVersion.WorkflowVersionProperties)
            {
                workflowProperties.Add(new WorkflowProperty(property.Name, string.Empty));
            }

            return workflowProperties;
        }
        #endregion

        #region Public functions and delegates
        #region Delegates
        /// <summary>
        /// A delegate, that can be created, if it should be informed, if a revalidation has occured.
        /// </summary>
        public delegate void Revalidated();
        #endregion

        /// <summary>
        /// Called, if a revalidation has happened.
        /// </summary>
        /// <param name="activityDataChanged">True, if the activity data has changed as well.</param>
        public void OnRevalidate(bool activityDataChanged)
        {
            // The null check means nothing is raised when there are no subscribers.
            if (OnRevalidated != null)
            {
                this.OnRevalidated();
            }

            // OnRevalidated has already been raised at this point, so revalidation handlers always
            // run before the data-changed handlers.
            if (activityDataChanged)
            {
                if (OnActivityDataChanged != null)
                {
                    // The sender is this service, so handlers can tell which designer helper
                    // raised the event.
                    this.OnActivityDataChanged(this, EventArgs.Empty);
                }
            }
        }

        /// <summary>
        /// Refreshes the workflow designer.
        /// </summary>
        public void TryRefresh()
        {
            // The three Invalidate calls mark arrange, measure and rendering as stale, and
            // UpdateLayout then runs the pending layout passes at once instead of waiting for the
            // dispatcher.
            this.Designer.View.InvalidateArrange();
            this.Designer.View.InvalidateMeasure();
            this.Designer.View.InvalidateVisual();
            this.Designer.View.UpdateLayout();
        }
        #endregion
    }
}
