using System;
using System.Activities.Presentation;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace GartaNia.Workflow.WPFDesigner.Designers
{
    /// <summary>
    /// Base of the activity designers. It draws the icon that IconPath names, limits the width to
    /// MaxControlWidth, and shows an edit button (EditButtonVisible) that opens EditActivity, as a
    /// double-click on the designer does, and an add button (AddVisible) that calls AddItem.
    /// Revalidate tells the DesignerHelperService that the activity's data was changed.
    /// </summary>
    public class DesignerBase : ActivityDesigner
    {
        /// <summary>
        /// Maximum width of an ordinary activity.
        /// </summary>
        protected const int NormalWidth = 250;

        /// <summary>
        /// Maximum width of activities that hold other activities or long texts.
        /// </summary>
        protected const int WideWidth = 500;

        public DesignerBase()
        {
            Loaded += DesignerBase_Loaded;
        }

        /// <summary>
        /// Full path of the designer's 16 by 16 icon; Nothing keeps the default icon.
        /// </summary>
        public virtual string IconPath
        {
            get { return null; }
        }

        public virtual int MaxControlWidth
        {
            get { return NormalWidth; }
        }

        public virtual Visibility EditButtonVisible
        {
            get { return Visibility.Visible; }
        }

        public virtual Visibility AddVisible
        {
            get { return Visibility.Collapsed; }
        }

        /// <summary>
        /// True while a tracking instance is shown instead of the workflow being edited.
        /// </summary>
        public bool IsTrackingMode
        {
            get
            {
                DesignerHelperService helperService = Context == null ? null : Context.Services.GetService<DesignerHelperService>();
                return helperService != null && helperService.IsTrackingMode;
            }
        }

        /// <summary>
        /// Opens the activity's properties dialog.
        /// </summary>
        protected virtual void EditActivity()
        {
        }

        /// <summary>
        /// Adds a child item (for example a branch) to the activity.
        /// </summary>
        protected virtual void AddItem()
        {
        }

        /// <summary>
        /// Called after the activity's data was edited: the helper service revalidates and
        /// reports the changed data.
        /// </summary>
        protected void Revalidate()
        {
            DesignerHelperService helperService = Context.Services.GetService<DesignerHelperService>();
            if (helperService != null)
            {
                helperService.OnRevalidate(true);
            }
        }

        protected override void OnMouseDoubleClick(MouseButtonEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (!e.Handled && CanEdit())
            {
                e.Handled = true;
                EditActivity();
            }
        }

        private bool CanEdit()
        {
            return EditButtonVisible == Visibility.Visible && !IsTrackingMode;
        }

        private void DesignerBase_Loaded(object sender, RoutedEventArgs e)
        {
            MaxWidth = MaxControlWidth;

            // A designer that set its own icon keeps it.
            if (Icon == null && !string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
            {
                Icon = new DrawingBrush(new ImageDrawing(new BitmapImage(new Uri(IconPath)), new Rect(0, 0, 16, 16)));
            }

            StackPanel body = new StackPanel();
            body.Children.Add(CreateButtons());
            WorkflowItemsPresenter children = CreateChildrenPresenter();
            if (children != null)
            {
                body.Children.Add(children);
            }

            if (Content == null)
            {
                Content = body;
            }
            else if (Content is ContentPresenter && ((ContentPresenter)Content).Content == null)
            {
                ((ContentPresenter)Content).Content = body;
            }
        }

        /// <summary>
        /// Activities that hold other activities (Activities or Branches) show them below the
        /// buttons, where more can be dropped.
        /// </summary>
        private WorkflowItemsPresenter CreateChildrenPresenter()
        {
            if (ModelItem == null)
            {
                return null;
            }
            foreach (string propertyName in new[] { "Activities", "Branches" })
            {
                System.Activities.Presentation.Model.ModelProperty property = ModelItem.Properties[propertyName];
                if (property != null && property.IsCollection)
                {
                    return new WorkflowItemsPresenter { Items = property.Collection, HintText = "...", Margin = new Thickness(4) };
                }
            }
            return null;
        }

        private StackPanel CreateButtons()
        {
            StackPanel panel = new StackPanel { Orientation = Orientation.Horizontal, HorizontalAlignment = HorizontalAlignment.Right };

            Button editButton = new Button { Content = "...", Margin = new Thickness(2), Padding = new Thickness(4, 0, 4, 0) };
            editButton.Visibility = IsTrackingMode ? Visibility.Collapsed : EditButtonVisible;
            editButton.Click += (s, args) => { if (CanEdit()) EditActivity(); };
            panel.Children.Add(editButton);

            Button addButton = new Button { Content = "+", Margin = new Thickness(2), Padding = new Thickness(4, 0, 4, 0) };
            addButton.Visibility = AddVisible;
            addButton.Click += (s, args) => AddItem();
            panel.Children.Add(addButton);

            return panel;
        }
    }
}
