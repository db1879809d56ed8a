/*
 * Hosts a Windows Workflow Foundation designer in a WPF window, where the latest version of a
 * workflow can be edited, saved as a draft or published. There are two ways to build the window.
 * The normal path loads the version's stored XAML bytes, or starts an empty root sequence when
 * there is no version. The migration path converts the latest published version of an older
 * workflow's System.Workflow markup into new activities under a fresh root. Designer model
 * changes, helper-service events and edits to the property grid all set the shared WorkflowChanged
 * flag and enable Save, and revalidation decides whether Publish is enabled. Saving writes the
 * designer to a temporary file, copies its bytes into the version, and persists the version and
 * then its properties.
 */
using GartaNia.Fundamentals;
using GartaNia.Fundamentals.Enums;
using GartaNia.Fundamentals.Functions.IO;
using GartaNia.Fundamentals.Model;
using GartaNia.Fundamentals.Model.Workflow;
using GartaNia.SharedControls;
using GartaNia.SharedControls.My;
using GartaNia.SharedControls.Workflow;
using GartaNia.Workflow.ActivitiesV2;
using GartaNia.Workflow.Common;
using System;
using System.Activities;
using System.Activities.Core.Presentation;
using System.Activities.Presentation;
using System.Activities.Presentation.Services;
using System.Activities.Presentation.Toolbox;
using System.Activities.Statements;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Interop;
using System.Xml;
using Label = GartaNia.Fundamentals.Label;
using Activity = System.Activities.Activity;

namespace GartaNia.Workflow.WPFDesigner
{
    /// <summary>
    /// Interaction logic for DesignerWindow.xaml
    /// </summary>
    public partial class DesignerWindow : Window
    {
        public Provider Provider;
        /// <summary>
        /// MigrateWorkflow replaces this instance with a new one after InitializeDesigner has
        /// already created one, so anything wired to the designer must be wired again for each
        /// instance.
        /// </summary>
        private WorkflowDesigner Designer { get; set; }
        /// <summary>
        /// Set by LoadWorkflow from the model root, by InitInternal for a workflow with no version,
        /// or by MigrateWorkflow. Naming, event ids, tags and error checks all scan its children,
        /// so it must be set before any model change is handled.
        /// </summary>
        private GartaniaSequenceActivity RootActivity { get; set; }
        public Fundamentals.Model.Workflow.Workflow Workflow { get; set; }
        public bool IsDeleted { get; set; }
        /// <summary>
        /// Assigned by the caller. SaveWorkflow iterates it to build the field name/type map, so it
        /// has to be assigned before any save.
        /// </summary>
        public List<GartaNiaField> GartaniaFields { get; set; }

        /// <summary>
        /// Set to true by every kind of edit and cleared only in SaveWorkflow. Window_Closing reads
        /// it to decide whether to prompt.
        /// </summary>
        private bool WorkflowChanged { get; set; }

        /// <summary>
        /// Properties removed from the grid are kept here until the next save, so that the ones
        /// already stored can be deleted at that point.
        /// </summary>
        private List<WorkflowVersionProperty> DeletedProperties { get; set; }

        /// <summary>
        /// Null when the grid has no selection. The cast assumes that every grid row is a
        /// WorkflowVersionProperty.
        /// </summary>
        private WorkflowVersionProperty SelectedProperty => (WorkflowVersionProperty)WorkflowPropertiesGrid.SelectedItem;

        private static string ReadOnlyFolderName => DesignerHelperService.ReadOnlyFolderName;

        /// <summary>
        /// Provider and Workflow must be assigned before InitInternal runs, because labels, toolbox
        /// filtering by table and loading all read them.
        /// </summary>
        public DesignerWindow(Fundamentals.Model.Workflow.Workflow workflow, Provider provider)
        {
            Provider = provider;
            Workflow = workflow;
            this.InitializeComponent();
            InitInternal();
        }

        /// <summary>
        /// Save is enabled straight away because the migrated workflow exists only in memory until
        /// it is saved. The wait cursor covers the whole conversion.
        /// </summary>
        public DesignerWindow(Fundamentals.Model.Workflow.Workflow oldWorkflow, Fundamentals.Model.Workflow.Workflow migratedWorkflow, Provider provider)
        {
            var oldCursor = System.Windows.Forms.Cursor.Current;
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

            Provider = provider;
            Workflow = migratedWorkflow;
            InitializeComponent();
            InitMigration(oldWorkflow);
            this.ButtonSave.IsEnabled = true;

            System.Windows.Forms.Cursor.Current = oldCursor;
        }

        /// <summary>
        /// A fresh version has to exist before MigrateWorkflow runs, because that method adds the
        /// copied properties to Workflow.LatestVersion. WorkflowChanged is set so that closing
        /// without saving prompts the user.
        /// </summary>
        private void InitMigration(Fundamentals.Model.Workflow.Workflow oldWorkflow)
        {
            InitializeDesigner();

            Workflow.LatestVersion = WorkflowVersion.Create(Provider);
            Workflow.LatestVersion.Workflow = Workflow;

            MigrateWorkflow(oldWorkflow.WorkflowId);

            WorkflowSurface.ClearTags();
            RecollectActivityTags();
            WorkflowPropertiesGrid.ItemsSource = Workflow.LatestVersion.WorkflowVersionProperties;
            WorkflowChanged = true;
        }

        /// <summary>
        /// Metadata registration, old-surface cleanup and attribute application all run before the
        /// toolbox is filled and the designer is created. Edit and Delete stay disabled until a
        /// grid row is selected.
        /// </summary>
        private void InitializeDesigner()
        {
            DesignerHelperService.SaveIcons();
            ApplyLabels();
            DeletedProperties = new List<WorkflowVersionProperty>();
            var activityDesignerMetadata = new DesignerMetadata();
            activityDesignerMetadata.Register();
            WorkflowSurface.CleanupOldSurface();
            DesignerHelperService.ApplyAttributes();
            AddActivities();
            Designer = new WorkflowDesigner();
            DesignerBorder.Child = Designer.View;
            ButtonEditProperty.IsEnabled = false;
            ButtonDeleteProperty.IsEnabled = false;
        }

        /// <summary>
        /// A null LatestVersion means the workflow has no stored version yet. In that case a new
        /// version is created, together with an empty root sequence named after the workflow.
        /// Otherwise the stored XAML is loaded and RootActivity comes from the model root. Both
        /// paths then bind the grid, hook ModelChanged and publish the helper service into the
        /// designer context, where code holding that context can retrieve it.
        /// </summary>
        private void InitInternal()
        {
            InitializeDesigner();

            if (Workflow.LatestVersion != null)
            {
                LoadWorkflow();
                WorkflowSurface.ClearTags();
                RecollectActivityTags();
                Title = Label.GetLabel("@workflow_designingworkflow", Workflow.Name);
            }
            else
            {
                Workflow.LatestVersion = WorkflowVersion.Create(Provider);
                Workflow.LatestVersion.Workflow = Workflow;
                RootActivity = new GartaniaSequenceActivity();
                RootActivity.DisplayName = Workflow.Name;
                Designer.Load(RootActivity);
                WorkflowSurface.ClearTags();
            }
            WorkflowPropertiesGrid.ItemsSource = Workflow.LatestVersion.WorkflowVersionProperties;
            Designer.Context.Services.GetService<ModelService>().ModelChanged += this.Service_ModelChanged;
            // The helper service receives the root and the version before it is published, and its
            // revalidation and data-change events are routed to this window's handlers.
            var desginerHelperService = new DesignerHelperService(Designer, Provider);
            desginerHelperService.Root = RootActivity;
            desginerHelperService.WorkflowVersion = Workflow.LatestVersion;
            desginerHelperService.OnRevalidated += this.OnRevalidate;
            desginerHelperService.OnActivityDataChanged += OnActivityDataChanged;
            Designer.Context.Services.Publish(desginerHelperService.GetType(), desginerHelperService);
        }

        /// <summary>
        /// Raised by the helper service. It marks the workflow dirty even when the designer model
        /// itself did not change.
        /// </summary>
        public void OnActivityDataChanged(object sender, EventArgs e)
        {
            this.WorkflowChanged = true;
            this.ButtonSave.IsEnabled = true;
        }

        /// <summary>
        /// Publish is enabled only when none of the activities returned by
        /// RootActivity.GetChildActivities() is a GartaniaBaseActivity reporting HasErrors;
        /// children of other types are never checked. The scan stops at the first error found. Tags
        /// are rebuilt first, so they match the current tree.
        /// </summary>
        public void OnRevalidate()
        {
            bool hasErrors = false;

            RecollectActivityTags();

            foreach (var activity in RootActivity.GetChildActivities())
            {
                if (activity is GartaniaBaseActivity && ((GartaniaBaseActivity)activity).HasErrors)
                {
                    hasErrors = true;
                    break;
                }
            }

            ButtonPublish.IsEnabled = !hasErrors;
        }

        /// <summary>
        /// Builds the toolbox. A common set of activities is always added, and more depend on
        /// Workflow.TableId: Document adds eleven, Archive adds two and Form adds one. The list is
        /// then sorted by display name and appended to the first toolbox category, which therefore
        /// must already exist.
        /// </summary>
        private void AddActivities()
        {
            List<ToolboxItemWrapper> wrappers = new List<ToolboxItemWrapper>();

            wrappers.Add(new ToolboxItemWrapper(typeof(GartaniaSequenceActivity), GetImagePath("window_gear.png"), Label.GetLabel("@Workflow_SequenceActivity")));
			wrappers.Add(new ToolboxItemWrapper(typeof(SendEmailActivity), GetImagePath("email_16x16.png"), Label.GetLabel("@Workfllow_SendEmailActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(DelayActivity), GetImagePath("Timer_16x16.png"), Label.GetLabel("@Workflow_DelayActivity")));
			wrappers.Add(new ToolboxItemWrapper(typeof(WhileActivity), GetImagePath("nav_refresh_blue.png"), Label.GetLabel("@Workflow_WhileActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(CreateDocumentFromTemplateActivity), GetImagePath("DocumentFromTemplate_16x16.png"), Label.GetLabel("@Workflow_CreateDocumentFromTemplateActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(SendFormActivity), GetImagePath("window_gear.png"), Label.GetLabel("@Workflow_SendFormActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(CreateArchiveCabinetActivity), GetImagePath("Cabinet_16x16.png"), Label.GetLabel("@Function.OUFolder_Create")));
            wrappers.Add(new ToolboxItemWrapper(typeof(CreateDepartmentActivity), GetImagePath("OU_16x16.png"), Label.GetLabel("@Function.OU_Create")));
            wrappers.Add(new ToolboxItemWrapper(typeof(IfElseActivity), GetImagePath("CustomIfElseActivity.png"), Label.GetLabel("@Workfllow_IfElseActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(ExecuteSqlActivity), GetImagePath("table_sql_run.png"), Label.GetLabel("@Workflow_ExecuteSqlActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(CreateCaseActivity), GetImagePath("FolderClosed_16x16"), Label.GetLabel("@General_CreateProjectActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(CreateTaskActivity), GetImagePath("TaskChecked_16x16.png"), Label.GetLabel("@Workflow_CreateTaskActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(LogEventActivity), GetImagePath("notebook_edit"), Label.GetLabel("@Workflow_LogEventActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(MoveArchiveCabinetActivity), GetImagePath("Move_16x16"), Label.GetLabel("@DNWE_MoveArchiveCabinet")));
            wrappers.Add(new ToolboxItemWrapper(typeof(MoveDepartmentActivity), GetImagePath("Move_16x16"), Label.GetLabel("@General_MoveDepartament")));
            wrappers.Add(new ToolboxItemWrapper(typeof(SetMetaformFieldActivity), GetImagePath("element_into"), Label.GetLabel("@Workflow_SetMetaformFieldsActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(StartWorkflowActivity), GetImagePath("Tick_16x16"), Label.GetLabel("@Workflow_StartWorkflowActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(ExternalProgramActivity), GetImagePath("application_run_plain_16x16"), Label.GetLabel("@General_ExternalProgramActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(TerminateWorkflowActivity), GetImagePath("Delete_16x16"), Label.GetLabel("@Workflow_TerminateActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(Parallel), GetImagePath("FlowChart.png"), Label.GetLabel("@Workflow_ParallelActivity")));
            wrappers.Add(new ToolboxItemWrapper(typeof(ExecuteWebRequestActivity), GetImagePath("WebRequest_16x16.png"), Label.GetLabel("@WF_ExecuteWebRequest")));

            // These activities are offered only for workflows bound to documents.
            if (Workflow.TableId == TableId.Document)
            {
                wrappers.Add(new ToolboxItemWrapper(typeof(AssignTaxonomyActivity), GetImagePath("Journal_16x16"), Label.GetLabel("@Workflow_AssignTaxonomyActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(DeleteDocumentActivity), GetImagePath("DeleteDocumentActivity"), Label.GetLabel("@Workflow_DeleteDocumentActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(DeleteVersionHistoryActivity), GetImagePath("DeleteDocumentActivity"), Label.GetLabel("@General_DeleteVersionHistory")));
                wrappers.Add(new ToolboxItemWrapper(typeof(MoveDocumentActivity), GetImagePath("Move_16x16"), Label.GetLabel("@General_MoveDocumentActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(PublishDocumentActivity), GetImagePath("Tick_16x16"), Label.GetLabel("@Workflow_PublishDocumentActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(ReadDocumentContentActivity), GetImagePath("document_readcontent_16x16"), Label.GetLabel("@ToolboxService_ReadDocContent")));
                wrappers.Add(new ToolboxItemWrapper(typeof(RemergeDocumentActivity), GetImagePath("Publish_16x16"), Label.GetLabel("@Workflow_RemergeDocumentActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(SendDocumentByEmailActivity), GetImagePath("email_16x16.png"), Label.GetLabel("@Workflow_SendDocumentByEmailActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(SignDocumentActivity), GetImagePath("sign_document_16x16"), Label.GetLabel("@ToolboxService_DOcSigningActivity")));
				wrappers.Add(new ToolboxItemWrapper(typeof(ExternalPublishToTelleRaActivity), GetImagePath("ExternalPublish_16x16"), Label.GetLabel("@Workflow_ExternalPublishToTelleraActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(ExternalUnpublishFromTelleRaActivity), GetImagePath("ExternalUnpublish_16x16"), Label.GetLabel("@Workflow_ExternalUnpublishFromTelleraActivity")));
            }

            if (Workflow.TableId == TableId.Archive)
            {
                wrappers.Add(new ToolboxItemWrapper(typeof(AssignTaxonomyActivity), GetImagePath("Journal_16x16"), Label.GetLabel("@Workflow_AssignTaxonomyActivity")));
                wrappers.Add(new ToolboxItemWrapper(typeof(MoveFileActivity), GetImagePath("Move_16x16"), Label.GetLabel("@Workflow_MoveFileActivity")));
            }

            if (Workflow.TableId == TableId.Form)
            {
                wrappers.Add(new ToolboxItemWrapper(typeof(MoveFormActivity), GetImagePath("Move_16x16"), Label.GetLabel("@Workflow_MoveFormActivity")));
            }

            // The sort uses the localized labels, so toolbox order can differ between languages.
            wrappers.Sort((x, y) => x.DisplayName.CompareTo(y.DisplayName));
            foreach (var wrapper in wrappers)
            {
                DesignerToolBox.Categories[0].Tools.Add(wrapper);
            }
        }

        /// <summary>
        /// The image name is used as given, with or without an extension. For example, "Move_16x16"
        /// becomes the read-only folder combined with "Move_16x16".
        /// </summary>
        public static string GetImagePath(string imageName)
        {
            return System.IO.Path.Combine(ReadOnlyFolderName, imageName);
        }

        /// <summary>
        /// Every model change enables Save, marks the workflow dirty and rebuilds the tags. Added
        /// items get extra handling: a default name is replaced by a unique generated one, a
        /// SendFormActivity receives the next event id, and an IfElseActivity gets two branches.
        /// Revalidation runs last, so the state of Publish reflects the change.
        /// </summary>
        private void Service_ModelChanged(object sender, ModelChangedEventArgs e)
        {
            this.ButtonSave.IsEnabled = true;
            WorkflowChanged = true;

            RecollectActivityTags();

            if (e.ModelChangeInfo.ModelChangeType == ModelChangeType.CollectionItemAdded)
            {
                object newActivity = e.ModelChangeInfo.Value.GetCurrentValue();
                if (newActivity is Activity)
                {
                    Activity activity = (Activity)newActivity;
                    // The name is regenerated only while DisplayName still equals the type name,
                    // so names set by the user or carried in by the new item are kept. For
                    // example, a dropped DelayActivity becomes "Delay(1)".
                    if (activity.DisplayName == newActivity.GetType().Name)
                    {
                        activity.DisplayName = GenerateActivityName((Activity)newActivity);
                    }

                    // Matches the exact type only, so a subclass of SendFormActivity would not
                    // receive an event id here.
                    if (typeof(SendFormActivity) == newActivity.GetType())
                    {
                        ((SendFormActivity)newActivity).EventId = GetNewEventId();
                    }
                }

                // A new if/else starts with two branches that get generated "If(n)" names. Only
                // the first branch is marked ConditionIsMandatory.
                if (newActivity is IfElseActivity)
                {
                    IfElseBranchActivity activity = new IfElseBranchActivity();
                    activity.DisplayName = GenerateActivityName(activity);
                    activity.ConditionIsMandatory = true;
                    ((IfElseActivity)newActivity).Branches.Add(activity);

                    IfElseBranchActivity activity2 = new IfElseBranchActivity();
                    activity2.DisplayName = GenerateActivityName(activity2);
                    ((IfElseActivity)newActivity).Branches.Add(activity2);
                }
            }

            OnRevalidate();
        }

        /// <summary>
        /// Strips "Activity" from the type name and appends the first counter in parentheses that
        /// no existing child uses; an IfElseBranchActivity uses "If" as its base. For example, if
        /// Delay(1) and Delay(2) exist, a DelayActivity gets Delay(3). Replace removes every
        /// occurrence of "Activity", not only a trailing one.
        /// </summary>
        private string GenerateActivityName(Activity activity)
        {
            string nameExp = "{0}({1})";
            int counter = 1;
            string baseName = activity.GetType().Name;
            if (typeof(IfElseBranchActivity) == activity.GetType())
            {
                baseName = "If";
            }

            baseName = baseName.Replace("Activity", string.Empty);
            string name = string.Format(nameExp, baseName, counter.ToString());

            while (ActivityNameExist(name))
            {
                counter += 1;
                name = string.Format(nameExp, baseName, counter.ToString());
            }

            return name;
        }

        /// <summary>
        /// Rebuilds the surface's tag list from scratch, so tags from activities that have been
        /// removed disappear. Only GartaniaBaseActivity children contribute tags.
        /// </summary>
        private void RecollectActivityTags()
        {
            WorkflowSurface.ClearTags();

            foreach (var activity in RootActivity.GetChildActivities())
            {
                if (activity is GartaniaBaseActivity)
                {
                    foreach (string tag in ((GartaniaBaseActivity)activity).GetActivityTags())
                    {
                        WorkflowSurface.AddTag(tag);
                    }
                }
            }
        }

        /// <summary>
        /// The comparison ignores case, so "delay(1)" counts as taken when "Delay(1)" exists.
        /// </summary>
        private bool ActivityNameExist(string name)
        {
            foreach (var activity in RootActivity.GetChildActivities())
            {
                if (name.ToLower() == activity.DisplayName.ToLower())
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns one more than the highest EventId among the SendFormActivity children, and 1
        /// when there are none. For example, existing ids 2 and 5 give 6.
        /// </summary>
        private int GetNewEventId()
        {
            var ev = 0;
            foreach (Activity activity in RootActivity.GetChildActivities())
            {
                if (typeof(SendFormActivity) == activity.GetType())
                {
                    ev = Math.Max(((SendFormActivity)activity).EventId, ev);
                }
            }

            return ev + 1;

        }

        /// <summary>
        /// A draft save. Save is disabled until the next change enables it again.
        /// </summary>
        private void ButtonSave_Click(object sender, RoutedEventArgs e)
        {
            SaveWorkflow(false);
            ButtonSave.IsEnabled = false;
        }

        /// <summary>
        /// Returns false, having saved nothing, only when a publish is not confirmed with Yes.
        /// Otherwise it persists the workflow, records the field types and property tags on the
        /// root, handles versioning and deleted properties, and serializes the designer. It then
        /// saves the version first, so that the id it returns can be stamped on each property
        /// before the property is saved.
        /// </summary>
        private bool SaveWorkflow(bool publish)
        {
            if (publish)
            {
                IntPtr handle = new System.Windows.Interop.WindowInteropHelper(this).Handle;
                var confirmResult = SharedControls.My.Application.MsgBoxCustom(Label.GetLabel("@workflow_confirmpublishworkflow"), Label.GetLabel("@workflow_publishworkflow"), Label.GetLabel("@General_Publish"), Label.GetLabel("@General_Cancel"), "", handle);
                if (confirmResult != System.Windows.Forms.DialogResult.Yes)
                {
                    return false;
                }
            }

            Workflow.Save();

            WorkflowChanged = false;

            // When a field name occurs more than once, the first occurrence decides its type. The
            // map is stored on the root as an XML string, so it travels inside the saved XAML.
            var nametypes = new GartaNiaDictionary<string, string>();
            foreach (var field in GartaniaFields)
            {
                if (!nametypes.ContainsKey(field.FieldName))
                {
                    nametypes.Add(field.FieldName, field.FieldType);
                }
            }

            RootActivity.SerializedFieldTypes = nametypes.ToXmlString();

            // The root's internal property list is rebuilt from the version's current properties,
            // so deleted properties drop out of the serialized root.
            RootActivity.ClearInternalProperties();
            foreach (WorkflowVersionProperty property in Workflow.LatestVersion.WorkflowVersionProperties)
            {
                RootActivity.AddProperty(Activities.WorkflowProperty.GetTag(property.Name, false));
            }

            RootActivity.SerializeInternalProperties();

            Workflow.LatestVersion.WorkflowId = Workflow.WorkflowId;
            Workflow.LatestVersion.Version = Workflow.LatestVersion.Version;
            // Saving over a published version produces the next version number with the id reset
            // to 0. For example, published version 3 is saved as version 4.
            if (Workflow.LatestVersion.Published)
            {
                Workflow.LatestVersion.Version = Workflow.LatestVersion.Version + 1;
                Workflow.LatestVersion.WorkflowVersionId = 0;
            }

            // Only properties with a positive id are deleted; properties that were removed before
            // ever being stored are simply dropped.
            foreach (var property in DeletedProperties)
            {
                if (property.WorkflowVersionPropertyId > 0)
                {
                    property.Delete();
                }
            }

            // Published is set after the version check above, so it describes this save rather
            // than the loaded state.
            Workflow.LatestVersion.Published = publish;
            var folder = System.IO.Path.Combine(Fundamentals.Functions.IO.Path.GartaNiaTemp());
            // A GUID file name keeps separate saves from colliding in the shared temp folder.
            // PublishedFileName is later used by LoadWorkflow to recreate the file.
            string fileName = "Workflow_" + Guid.NewGuid().ToString() + ".xaml";
            var path = System.IO.Path.Combine(folder, fileName);
            Designer.Save(path);

            Workflow.LatestVersion.PublishedFileName = fileName;
            // The same serialized bytes are stored as both the editable file and the published
            // file.
            Workflow.LatestVersion.XomlFile = System.IO.File.ReadAllBytes(path);
            Workflow.LatestVersion.PublishedFile = System.IO.File.ReadAllBytes(path);

            Workflow.IsNewWorkflow = true;
            var versionId = Workflow.LatestVersion.Save();
            foreach (WorkflowVersionProperty property in Workflow.LatestVersion.WorkflowVersionProperties)
            {
                property.WorkflowVersionId = versionId;
                property.Save();
            }

            // The temporary file is removed only after its bytes have been read into the version.
            if (System.IO.File.Exists(path))
            {
                System.IO.File.Delete(path);
            }

            return true;
        }

        /// <summary>
        /// Writes the stored XAML bytes to a temp file, loads the designer from that path and
        /// deletes the file. The root is then read from ModelService; it must be a
        /// GartaniaSequenceActivity, otherwise the cast throws.
        /// </summary>
        private void LoadWorkflow()
        {
            var folder = Fundamentals.Functions.IO.Path.GartaNiaTemp();
            if (string.IsNullOrEmpty(Workflow.LatestVersion.PublishedFileName))
            {
                //In case of migration no file is delivered from DAL
                Workflow.LatestVersion.PublishedFileName = "Workflow_" + Guid.NewGuid().ToString() + ".xaml";
            }

            string path = System.IO.Path.Combine(folder, Workflow.LatestVersion.PublishedFileName);
            System.IO.File.WriteAllBytes(path, Workflow.LatestVersion.XomlFile);
            Designer.Load(path);
            if (System.IO.File.Exists(path))
            {
                System.IO.File.Delete(path);
            }
            ModelService modelService = Designer.Context.Services.GetService<ModelService>();
            RootActivity = (GartaniaSequenceActivity)modelService.Root.GetCurrentValue();
        }

        /// <summary>
        /// The window closes only after a confirmed publish. Because SaveWorkflow clears
        /// WorkflowChanged, closing does not prompt again.
        /// </summary>
        private void ButtonPublish_Click(object sender, RoutedEventArgs e)
        {
            if (SaveWorkflow(true))
            {
                Close();
            }
        }

        /// <summary>
        /// Opens WorkflowEditField for the current workflow as a modal dialog.
        /// </summary>
        private void ButtonCheck_Click(object sender, RoutedEventArgs e)
        {
            var workflowForm = new WorkflowEditField(Workflow, true);
            workflowForm.ShowDialog();
        }

        /// <summary>
        /// Sets the button captions and a default title. For an existing version, InitInternal
        /// later replaces the title.
        /// </summary>
        private void ApplyLabels()
        {
            this.SaveLabel.Content = Label.GetLabel("@General_Save");
            this.EditPropertiesLabel.Content = Label.GetLabel("@General_EditProperties");
            this.PublishLabel.Content = Label.GetLabel("@General_Publish");
            AddPropertyLabel.Content = Label.GetLabel("@General_Add");
            EditPropertyLabel.Content = Label.GetLabel("@General_edit");
            DeletePropertyLabel.Content = Label.GetLabel("@General_delete");
            LabelProperties.Content = Label.GetLabel("@general_properties");
            Title = Label.GetLabel("@Workflow_DesigningWorkflow", Provider, Workflow.Name);
        }

        /// <summary>
        /// The new property is added only when the dialog returns OK, and it goes into the
        /// collection that the grid is bound to.
        /// </summary>
        private void ButtonAddProperty_Click(object sender, RoutedEventArgs e)
        {
            var form = new AddPropertyForm(Workflow.LatestVersion, Provider);
            if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Workflow.LatestVersion.WorkflowVersionProperties.Add(form.Property);
                ButtonSave.IsEnabled = true;
                WorkflowChanged = true;
            }
        }

        /// <summary>
        /// The dialog receives the selected property itself; on OK this method only marks the
        /// workflow dirty.
        /// </summary>
        private void ButtonEditProperty_Click(object sender, RoutedEventArgs e)
        {
            var form = new AddPropertyForm(SelectedProperty, Workflow.LatestVersion, Provider);
            if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                ButtonSave.IsEnabled = true;
                WorkflowChanged = true;
            }

        }

        /// <summary>
        /// Edit and Delete are enabled only while a row is selected.
        /// </summary>
        private void WorkflowPropertiesGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ButtonEditProperty.IsEnabled = SelectedProperty != null;
            ButtonDeleteProperty.IsEnabled = SelectedProperty != null;
        }

        /// <summary>
        /// The property is queued in DeletedProperties before it is removed, because SaveWorkflow
        /// deletes stored properties only from that list. Nothing changes unless the user confirms
        /// with Yes.
        /// </summary>
        private void ButtonDeleteProperty_Click(object sender, RoutedEventArgs e)
        {
            if (SelectedProperty != null)
            {
                IntPtr handle = new System.Windows.Interop.WindowInteropHelper(this).Handle;
                if (SharedControls.My.Application.MsgBoxCustom(Label.GetLabel("@Workflow_ConfirmSelectedPropertyDelete", Provider), Label.GetLabel("@General_GartaNia"), Label.GetLabel("@General_delete"), Label.GetLabel("@General_Cancel"), "", handle) == System.Windows.Forms.DialogResult.Yes)
                {
                    DeletedProperties.Add(SelectedProperty);
                    Workflow.LatestVersion.WorkflowVersionProperties.Remove(SelectedProperty);
                    ButtonSave.IsEnabled = true;
                    WorkflowChanged = true;
                }
                
            }
        }

        /// <summary>
        /// Asks only when there are unsaved changes. Yes saves as a draft and lets the window
        /// close, Cancel keeps the window open, and any other answer closes it without saving.
        /// </summary>
        private void Window_Closing(object sender, CancelEventArgs e)
        {
            if (WorkflowChanged)
            {
                System.IntPtr ptr = new System.Windows.Interop.WindowInteropHelper(this).Handle;
                System.Windows.Forms.DialogResult result = SharedControls.My.Application.MsgBoxCustom(Label.GetLabel("@general_confirmsavechanges"), Label.GetLabel("@general_savechanges"), Label.GetLabel("@General_Save"), Label.GetLabel("@general_donotsave"), Label.GetLabel("@general_Cancel"), ptr);
                if (result == System.Windows.Forms.DialogResult.Yes)
                {
                    SaveWorkflow(false);
                }
                else if (result == System.Windows.Forms.DialogResult.Cancel)
                {
                    e.Cancel = true;
                    return;
                }
            }

        }

        /// <summary>
        /// Loads the latest published version of the old workflow, writes its markup to a temp file
        /// and deserializes it with the System.Workflow.ComponentModel markup serializer; the root
        /// must be a CompositeActivity. Each top-level child is converted by MigrationHelper and
        /// appended to a new root sequence. A new designer is then created and wired in the same
        /// way as in InitInternal.
        /// </summary>
        private void MigrateWorkflow(int workflowId)
        {
            WorkflowVersion workflowVersion = WorkflowVersion.LoadLatestPublishedVersion(Provider, workflowId);

            string folder = System.IO.Path.Combine(Fundamentals.Functions.IO.Path.GartaNiaTemp());
            string path = System.IO.Path.Combine(folder, "ololo.xoml");
            System.IO.File.WriteAllBytes(path, workflowVersion.XomlFile);


            XmlTextReader xmlTextReader = new XmlTextReader(path);
            // With XmlResolver set to null, the reader does not resolve external resources such as
            // DTDs referenced by the markup.
            xmlTextReader.XmlResolver = null;
            System.Workflow.ComponentModel.Serialization.WorkflowMarkupSerializer serializer = new System.Workflow.ComponentModel.Serialization.WorkflowMarkupSerializer();
            System.Workflow.ComponentModel.Activity activity = (System.Workflow.ComponentModel.Activity)serializer.Deserialize(xmlTextReader);
            xmlTextReader.Close();
            
            System.Workflow.ComponentModel.CompositeActivity container = (System.Workflow.ComponentModel.CompositeActivity)activity;
            GartaniaSequenceActivity newWorkflow = new GartaniaSequenceActivity();
            newWorkflow.DisplayName = workflowVersion.Workflow.Name;

            // Only the name and data type of each property are copied, into new property objects.
            // This happens before the activities are converted, because the conversion receives
            // the new property list.
            foreach (WorkflowVersionProperty property in workflowVersion.WorkflowVersionProperties)
            {
                WorkflowVersionProperty newProperty = WorkflowVersionProperty.Create(Provider);
                newProperty.DataType = property.DataType;
                newProperty.Name = property.Name;
                Workflow.LatestVersion.WorkflowVersionProperties.Add(newProperty);
            }

            foreach (System.Workflow.ComponentModel.Activity child in container.Activities)
            {
                MigrationHelper.AddActivity(newWorkflow.Activities, MigrationHelper.GetNewActivityByOld(child, Workflow.LatestVersion.WorkflowVersionProperties, Provider));
            }

            // The temp file is deleted only after the reader has been closed and the conversion is
            // finished.
            System.IO.File.Delete(path);


            // This replaces the designer created in InitializeDesigner and puts its view into the
            // border in place of the old one.
            Designer = new WorkflowDesigner();
            DesignerBorder.Child = Designer.View;

            RootActivity = newWorkflow;
            Designer.Load(RootActivity);
            Designer.Context.Services.GetService<ModelService>().ModelChanged += this.Service_ModelChanged;
            var desginerHelperService = new DesignerHelperService(Designer, Provider);
            desginerHelperService.Root = RootActivity;
            desginerHelperService.WorkflowVersion = Workflow.LatestVersion;
            desginerHelperService.OnRevalidated += this.OnRevalidate;
            desginerHelperService.OnActivityDataChanged += OnActivityDataChanged;
            Designer.Context.Services.Publish(desginerHelperService.GetType(), desginerHelperService);
        }
    }
}
