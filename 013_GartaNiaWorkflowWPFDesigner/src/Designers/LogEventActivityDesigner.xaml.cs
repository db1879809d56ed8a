using GartaNia.SharedControls.UITypeEditors.ActivityDesigner;
using GartaNia.Workflow.ActivitiesV2;
using GartaNia.Workflow.ActivitiesV1;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Interaktionslogik für LogEventActivityDesigner.xaml
    /// </summary>
    public partial class LogEventActivityDesigner
    {
        #region private properties

        /// <summary>
        /// Gets the activity.
        /// </summary>
        /// <value>The activity.</value>
        private LogEventActivity Activity { get; set; }
        #endregion

        #region public properties

        /// <summary>
        /// Gets the icon path.
        /// </summary>
        /// <value>The icon path.</value>
        public override string IconPath => DesignerWindow.GetImagePath("notebook_edit");
        #endregion

        #region public constructor
        /// <summary>
        /// Initializes a new instance of the LogEventActivityDesigner class.
        /// </summary>
        public LogEventActivityDesigner()
        {
            InitializeComponent();
            // The designer's icon brush uses the same image that IconPath names, drawn into a 16
            // by 16 box.
            Icon = new DrawingBrush();
            Icon.Drawing = new ImageDrawing(new BitmapImage(new Uri(DesignerWindow.GetImagePath("notebook_edit"))), new Rect(0, 0, 16, 16));
        }
        #endregion

        #region private methods
        /// <summary>
        /// Checks the name of the activity.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <param name="usedName">Out: The used name.</param>
        /// <returns>True, wenn name ok</returns>
        private bool CheckActivityName(string name, ref string usedName)
        {
            // The activity is read again from the model item so the name is checked against the
            // current instance, not one left in the field by an earlier edit.
            Activity = (LogEventActivity)ModelItem.GetCurrentValue();
            // The name is handed back unchanged; this check never substitutes another name.
            usedName = name;
            // The result of ValidateName is inverted: this returns true exactly when ValidateName
            // returns false.
            return !Context.Services.GetService<DesignerHelperService>().ValidateName(name,
                                                                                      Activity);
        }
        #endregion

        #region protected methods

        /// <summary>
        /// Edits the activity.
        /// </summary>
        protected override void EditActivity()
        {
            Activity = (LogEventActivity)ModelItem.GetCurrentValue();

            // Data is created on first edit so the reads below have an object; it stays on the
            // activity even if the dialog is cancelled.
            if (Activity.ActivityData == null) Activity.ActivityData = new LogEventActivityData();
            LogEvent form = new LogEvent(Context.Services.GetService<DesignerHelperService>().WorkflowVersion);
            form.CheckNameDelegate = CheckActivityName;
            form.ActivityName = Activity.DisplayName;
            // ToArray gives the dialog its own array, so the activity's entries change only when
            // OK writes them back.
            form.ActivityLogEntries = Activity.ActivityData.ActivityLogEntries.ToArray();
            form.TextMessage = Activity.ActivityData.TextMessage;
            form.FilePath = Activity.ActivityData.FilePath;
            form.ActivityDescription = Activity.Description;

            if (form.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                Activity.DisplayName = form.ActivityName;
                Activity.ActivityData.ActivityLogEntries = form.ActivityLogEntries;
                Activity.ActivityData.TextMessage = form.TextMessage;
                Activity.ActivityData.FilePath = form.FilePath;
                Activity.Description = form.ActivityDescription;
                // Workflow validation runs only after every field is written, so it sees the new
                // name and settings.
                Context.Services.GetService<System.Activities.Presentation.Validation.ValidationService>().ValidateWorkflow();
                Revalidate();
            }

        }
        #endregion
        #region private events

        /// <summary>
        /// Handles the Loaded event of the ActivityDesigner control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="RoutedEventArgs" /> instance containing the event data.</param>
        private void ActivityDesigner_Loaded(object sender, RoutedEventArgs e)
        {

        }
        #endregion
    }
}
