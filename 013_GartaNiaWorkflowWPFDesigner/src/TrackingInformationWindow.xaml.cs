/*
 * Loads the tracking records for one workflow instance id, shows them in a grid, and loads the
 * instance's stored workflow definition into a workflow designer beside it. The constructor runs a
 * fixed chain: tracking data and designer first, then the workflow and instance, then the log,
 * instance and object panels, and finally the labels. Later steps rely on Designer, HelperService,
 * Instance and RootActivity being set by earlier ones. A TrackingInformationService published to
 * the designer links both sides. Clicking an activity in the designer selects its record in the
 * grid, and selecting a record passes the activity name to the service and highlights every record
 * with that name. When no instance matches the id, Instance stays null and the log, instance and
 * object panels stay empty.
 */
using GartaNia.Fundamentals.Enums;
using GartaNia.Fundamentals.Model;
using GartaNia.Fundamentals.Model.AddressBook;
using GartaNia.Fundamentals.Model.Notification;
using GartaNia.Fundamentals.Model.Workflow;
using GartaNia.Fundamentals.Model.WFForm;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Label = GartaNia.Fundamentals.Label;
namespace GartaNia.Workflow.WPFDesigner
{
 /// <summary>
 /// Interaktionslogik für TrackingInformationWindow.xaml
 /// </summary>
 public partial class TrackingInformationWindow : Window
 {
  public Guid InstanceId { get; set; }

  /// <summary>
  /// The full tracking list, Error records included. Indents, the name lookup for designer clicks
  /// and highlighting all run over this list, while the grid shows a filtered list filled from the
  /// same items.
  /// </summary>
  GartaNiaObjectList<WorkflowTrackingItem> WorkflowTrackingList;

  private System.Activities.Presentation.WorkflowDesigner Designer { get; set; }

  private GartaNia.Workflow.ActivitiesV2.GartaniaSequenceActivity RootActivity { get; set; }

  public Provider Provider { get; set; }

  private WorkflowInstance Instance { get; set; }

  private TrackingInformationService TrackingService { get; set; }

  private DesignerHelperService HelperService { get; set; }

  /// <summary>
  /// The window is fully loaded when the constructor returns, so creating it runs every database
  /// load and the designer setup.
  /// </summary>
  public TrackingInformationWindow(Provider provider, Guid instance)
  {
   Provider = provider;
   InstanceId = instance;
   InitializeComponent();
   InitializeInternal();
  }


  private void InitializeInternal()
  {
   DesignerHelperService.SaveIcons();
   // Must come before LoadWorkflow, because LoadWorkflow calls Designer.Load on the designer
   // created here. LoadWorkflow in turn sets the Instance that the three following fill steps
   // read.
   LoadTrackingInfoAndDesigner();
   LoadWorkflow();
   LoadWorkflowLog();
   FillInstanceInfo();
   FillObjectInfo();
   // RootActivity is only set in LoadWorkflow, so this has to follow it; it stays null when no
   // instance was found.
   HelperService.Root = RootActivity;
   ApplyLabels();
  }


  /// <summary>
  /// Lädt die Tracking Information und erstellt die Designer Instanz. Hier wird
  /// der HelperService registriert um im Designer auf bestimmte Anforderungen zu reagieren.
  /// Die TrackingInformation wird im TrackingService angebunden.
  /// </summary>
  private void LoadTrackingInfoAndDesigner()
  {
   WorkflowTracking tracking = GartaNia.Fundamentals.Model.Workflow.WorkflowTracking.LoadTrackingWorkflowItems(Provider, InstanceId);
   WorkflowTrackingList = tracking.Items;


   GartaNiaObjectList<WorkflowTrackingItem> list = new GartaNiaObjectList<WorkflowTrackingItem>();
   foreach (WorkflowTrackingItem item in WorkflowTrackingList)
   {
    // Records whose status is "Error" are left out of the grid but stay in WorkflowTrackingList.
    if (item.StatusString != "Error") list.Add(item);
   }

   // Runs after the filtered list is built, so the indents written here show on the same items in
   // the grid.
   RecalculateIndent();

   TrackingInfoDataGrid.ItemsSource = list;

   DesignerHelperService.ApplyAttributes();
   Designer = new System.Activities.Presentation.WorkflowDesigner();
   DesignerBorder.Child = Designer.View;
   HelperService = new DesignerHelperService(Designer, Provider, true);
   TrackingService = new TrackingInformationService(tracking.Items);
   // Both services are published under their runtime type, so code inside the designer can fetch
   // them from the context by that type.
   Designer.Context.Services.Publish(HelperService.GetType(), HelperService);
   Designer.Context.Services.Publish(TrackingService.GetType(), TrackingService);
   TrackingService.OnActivityClicked += TrackingService_OnActivityClicked;
  }


  /// <summary>
  /// Nests records by status. An Executing record takes the current depth and raises it, and a
  /// Closed or Faulted record lowers it first and takes the lowered value, so it lines up with its
  /// opening record. Example: A Executing 0, B Executing 1, B Closed 1, A Closed 0. Records with
  /// any other status take the current depth unchanged.
  /// </summary>
  private void RecalculateIndent()
  {
   int indent = 0;
   foreach (WorkflowTrackingItem item in WorkflowTrackingList)
   {
    item.Indent = indent;
    if (item.StatusString == "Executing") indent++;
    if (item.StatusString == "Closed" || item.StatusString == "Faulted")
    {
     indent--;
     item.Indent = indent;
    }
   }
  }


  /// <summary>
  /// Wird immer aufgerufen, wenn eine Aktivität im Designer angeklickt wird.
  /// </summary>
  /// <param name="sender"></param>
  /// <param name="e"></param>
  void TrackingService_OnActivityClicked(object sender, TrackingInformationService.SelectedActivityChangedEventArgs e)
  {
   foreach (WorkflowTrackingItem item in WorkflowTrackingList)
   {
    // The first record whose name matches wins, even when one activity has several records such as
    // Executing and Closed. Setting SelectedItem raises TrackingInfoDataGrid_SelectionChanged,
    // which also runs the highlighting.
    if (item.Name == e.ActivityName)
    {
     TrackingInfoDataGrid.SelectedItem = item;
     return;
    }
   }
  }


  /// <summary>
  /// Lädt alle Log-Einträge die das Objekt bisher angerissen hat
  /// und trägt diese in das Grid ein.
  /// </summary>
  private void LoadWorkflowLog()
  {
   if (Instance != null)
   {
    GartaNiaObjectList<WorkflowActivityLogEntry> list = GartaNia.Fundamentals.Model.Workflow.WorkflowActivityLogEntry.LoadByTrackedItem(Provider, Instance.RecordId, Instance.TableId);
    // Keeps only log entries of this instance, comparing the instance strings without regard to
    // case. The load returns every entry for the tracked record, which can include other
    // instances.
    list = new GartaNiaObjectList<WorkflowActivityLogEntry>(list.Where(x => x.WorkflowInstance.ToLower() == Instance.WorkflowInstance.ToLower()));
    // Sorts ascending by entry id, so the log reads in creation order.
    list.Sort("WorkflowActivityLogEntryId", System.ComponentModel.ListSortDirection.Ascending);
    WorkflowLogDataGrid.ItemsSource = list;
   }
  }


  /// <summary>
  /// Füllt die Instanzinfos ein.
  /// </summary>
  private void FillInstanceInfo()
  {
   if (Instance != null)
   {
    StateValueLabel.Content = Instance.State.ToString();
    InitiatedValueLabel.Content = Instance.Initiated.ToString();
    // The label is cleared first and filled only for a year after 2000; otherwise the date stays
    // blank. The same holds for Completed below.
    StartedValueLabel.Content = "";
    if (Instance.Started.Year > 2000) StartedValueLabel.Content = Instance.Started.ToString();
    CompletedValueLabel.Content = "";
    if (Instance.Completed.Year > 2000) CompletedValueLabel.Content = Instance.Completed.ToString();
    InstanceIdValueLabel.Content = Instance.WorkflowInstance;
    ErrorValueTextBlock.Text = Instance.LastError;
    // With no error text, the error label, the text and the copy button are all hidden, so the
    // copy button is never usable with an empty error.
    if (string.IsNullOrEmpty(Instance.LastError))
    {
     CopyErrorButton.IsEnabled = false;
     ErrorValueTextBlock.Text = "-";
     CopyErrorButton.Visibility = Visibility.Collapsed;
     ErrorValueTextBlock.Visibility = Visibility.Collapsed;
     ErrorLabel.Visibility = Visibility.Collapsed;
    }
   }
  }


  /// <summary>
  /// Füllt die ObjektInformationen aus.
  /// </summary>
  private void FillObjectInfo()
  {
   if (Instance == null) return;
   // The checks are independent ifs, but each compares against a different TableId, so at most one
   // branch fills the fields. A table type not listed here leaves all four fields empty.
   if (Instance.TableId == TableId.Document)
   {
    Document doc = Document.LoadById(Provider, Instance.RecordId, false, false, false, false, false, false, false);
    if (doc != null)
    {
     ObjectNameValueLabel.Content = doc.Title;
     ObjectTypeValueLabel.Content = Label.GetLabel("@general_document");
     ObjectNumberValueLabel.Content = doc.Number;
     ObjectIdValueLabel.Content = doc.Id;
    }
   }
   if (Instance.TableId == TableId.File)
   {
    File file = File.LoadById(Provider, Instance.RecordId, false, false, true, true, false, false);
    if (file != null)
    {
     ObjectNameValueLabel.Content = file.Title;
     ObjectTypeValueLabel.Content = Label.GetLabel("@general_file");
     ObjectNumberValueLabel.Content = file.Number;
     ObjectIdValueLabel.Content = file.Id;
    }
   }
   if (Instance.TableId == TableId.Company)
   {
    Company company = (Company)GartaNia.Fundamentals.Model.AddressBook.Contact.LoadById(Provider, Instance.RecordId, false, false);
    if (company != null)
    {
     ObjectNameValueLabel.Content = company.DisplayName;
     ObjectTypeValueLabel.Content = Label.GetLabel("@general_company");
     ObjectNumberValueLabel.Content = company.Account;
     ObjectIdValueLabel.Content = company.ContactId;
    }
   }
   if (Instance.TableId == TableId.Person)
   {
    Person person = (Person)GartaNia.Fundamentals.Model.AddressBook.Contact.LoadById(Provider, Instance.RecordId, false, false);
    if (person != null)
    {
     ObjectNameValueLabel.Content = person.DisplayName;
     ObjectTypeValueLabel.Content = Label.GetLabel("@general_person");
     ObjectNumberValueLabel.Content = person.Account;
     ObjectIdValueLabel.Content = person.ContactId;
    }
   }
   if (Instance.TableId == TableId.Notification)
   {
    // As in the branches above, a missing notification or form record leaves the fields empty.
    Notification task = Notification.LoadById(Provider, Instance.RecordId, false, false, false);
    if (task != null)
    {
     ObjectNameValueLabel.Content = task.Subject;
     ObjectTypeValueLabel.Content = Label.GetLabel("@task_task");
     ObjectNumberValueLabel.Content = "-";
     ObjectIdValueLabel.Content = task.NotificationId;
    }
   }
   if (Instance.TableId == TableId.FormData)
   {
    FormData form = FormData.LoadById(Provider, Instance.RecordId, false);
    if (form != null)
    {
     ObjectNameValueLabel.Content = form.Name;
     ObjectTypeValueLabel.Content = Label.GetLabel("@general_form");
     ObjectNumberValueLabel.Content = "-";
     ObjectIdValueLabel.Content = form.FormDataId;
    }
   }
  }


  /// <summary>
  /// Lädt den Xoml-Workflow.
  /// </summary>
  private void LoadWorkflow()
  {
   Instance = WorkflowInstance.LoadByGuid(Provider, InstanceId.ToString());
   if (Instance != null)
   {
    WorkflowVersion version = WorkflowVersion.LoadById(Provider, Instance.WorkflowVersionId);
    // A stored version without a published file name gets a random name, so the temp file has a
    // name to be written under.
    if (string.IsNullOrEmpty(version.PublishedFileName)) version.PublishedFileName = "Workflow_" + System.Guid.NewGuid().ToString() + ".xaml";
    string file = System.IO.Path.Combine(GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp(), version.PublishedFileName);
    // Designer.Load reads from a file path, so the stored workflow bytes are first written to the
    // temp folder and the file is deleted again after loading.
    System.IO.File.WriteAllBytes(file, version.XomlFile);
    Designer.Load(file);
    // Aktuelles Root-Element
    System.Activities.Presentation.Services.ModelService model = Designer.Context.Services.GetService<System.Activities.Presentation.Services.ModelService>();
    // The cast assumes the stored workflow root is a GartaniaSequenceActivity; any other root type
    // throws here.
    RootActivity = (GartaNia.Workflow.ActivitiesV2.GartaniaSequenceActivity)model.Root.GetCurrentValue();

    // Lokale Kopie löschen
    if (System.IO.File.Exists(file)) System.IO.File.Delete(file);
   }
  }


  private void ApplyLabels()
  {
   CloseLabel.Content = Label.GetLabel("@General_Close");

   // Headers are set by column position, so they follow the column order of the grid definitions.
   TrackingInfoDataGrid.Columns[0].Header = Label.GetLabel("@general_occured");
   TrackingInfoDataGrid.Columns[1].Header = Label.GetLabel("@general_name");
   TrackingInfoDataGrid.Columns[2].Header = Label.GetLabel("@general_status");
   TrackingInfoDataGrid.Columns[3].Header = Label.GetLabel("@general_duration");

   WorkflowLogDataGrid.Columns[0].Header = Label.GetLabel("@general_date");
   WorkflowLogDataGrid.Columns[1].Header = Label.GetLabel("@note_text");

   TrackingInformationLabel.Content = Label.GetLabel("@general_trackinginfo");
   StateLabel.Content = Label.GetLabel("@workflow_state");
   InitiatedLabel.Content = Label.GetLabel("@general_initiated");
   StartedLabel.Content = Label.GetLabel("@workflow_started");
   CompletedLabel.Content = Label.GetLabel("@general_taskcompleted");
   InstanceIdLabel.Content = "InstanceId";
   ErrorLabel.Content = Label.GetLabel("@general_error");
   InstanceTabItem.Header = Label.GetLabel("@workflow_workflowinstance");
   WorkflowLogTabItem.Header = Label.GetLabel("@workflow_workflowlog");

   ObjectTabItem.Header = Label.GetLabel("@Workflow_ObjectInfo");
   ObjectNameLabel.Content = Label.GetLabel("@general_name");
   ObjectTypeLabel.Content = Label.GetLabel("@general_type");
   ObjectNumberLabel.Content = Label.GetLabel("@general_number2");
   ObjectIdLabel.Content = Label.GetLabel("@workflow_baseobjectidentifier");
  }


  private void ButtonClose_Click(object sender, RoutedEventArgs e)
  {
   Close();
  }



  private void CopyInstanceIdButton_Click(object sender, RoutedEventArgs e)
  {
   // Copies the instance's workflow instance string, the same value shown in InstanceIdValueLabel.
   System.Windows.Forms.Clipboard.SetText(Instance.WorkflowInstance);
  }


  private void CopyErrorButton_Click(object sender, RoutedEventArgs e)
  {
   System.Windows.Forms.Clipboard.SetText(Instance.LastError);
  }


  private void CopyObjectNumberButton_Click(object sender, RoutedEventArgs e)
  {
   // Content is null when no object was found; then nothing is copied.
   if (ObjectNumberValueLabel.Content == null) return;
   System.Windows.Forms.Clipboard.SetText(ObjectNumberValueLabel.Content.ToString());
  }


  private void CopyObjectidButton_Click(object sender, RoutedEventArgs e)
  {
   // Content is null when no object was found; then nothing is copied.
   if (ObjectIdValueLabel.Content == null) return;
   System.Windows.Forms.Clipboard.SetText(ObjectIdValueLabel.Content.ToString());
  }


  /// <summary>
  /// Scrollt im Designer zur gewählten Aktivität
  /// </summary>
  /// <param name="sender"></param>
  /// <param name="e"></param>
  private void TrackingInfoDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
  {
   if (TrackingInfoDataGrid.SelectedItem == null) return;
   // The record's activity name goes to the tracking service, which is how the designer is told
   // which activity to scroll to.
   TrackingService.SelectedActivityChanged(((WorkflowTrackingItem)TrackingInfoDataGrid.SelectedItem).Name);
   //Markiert den gewählten Eintrag im DataGrid.
   HighlightRecords(((WorkflowTrackingItem)TrackingInfoDataGrid.SelectedItem).Name);
  }


  private void HighlightRecords(string name)
  {
   // Sets Highlight for every record, true only where the name matches, so highlights from an
   // earlier selection are cleared and all records of the chosen activity are marked.
   foreach (WorkflowTrackingItem item in WorkflowTrackingList) item.Highlight = (item.Name == name);
  }
 }
}
