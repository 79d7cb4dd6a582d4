using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using Bio.IO.GenBank;
using System.Reflection;

namespace SequenceViewer
{
    /// <summary>
    /// Interaction logic for AnnotationMaster.xaml
    /// </summary>
    public partial class AnnotationMaster : UserControl
    {
        List<string> Qualifiers;
        private bool _addMode = true;
        private MainWindow _ownerWindow;
        private long _seqMax = 0;
        private FeatureItem _selectedFeatureItem = null;

        public AnnotationMaster()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Initialize the given AnnotationMaster based on the type provided.
        /// </summary>
        /// <param name="addMode">True if it is add mode. False if it is edit mode.</param>
        /// <param name="start">If addMode is true, this indicates the featureItem's location start position. Else it is ignored.</param>
        /// <param name="end">If addMode is true, this indicates the featureItem's location end position. Else it is ignored.</param>
        /// <param name="max">The maximum length possible for the featureItem's location. If its greater than this, its invalid.</param>
        /// <param name="fi">If addMode is false, this contains the feature item that needs to be edited. Else it is ignored.</param>
        public void Initialize(bool addMode, MainWindow owner, int start, int end, long max, FeatureItem fi)
        {
            _addMode = addMode;
            _ownerWindow = owner;

            // Zero is treated as "no position given" and leaves the box empty for the user to
            // fill.
            txtStart.Text = start == 0 ? string.Empty : start.ToString();
            txtEnd.Text = end == 0 ? string.Empty : end.ToString();

            _seqMax = max;
            _selectedFeatureItem = fi;

            if (_addMode)
            {
                cbKey.IsEnabled = true;
                txtStart.IsEnabled = true;
                txtEnd.IsEnabled = true;
            }
            else
            {
                txtStart.IsEnabled = false;
                txtEnd.IsEnabled = false;

                // Set feature Key. A key that is not in the list selects nothing, so Qualifiers
                // stays null and no qualifier row is shown.
                cbKey.SelectedItem = fi.Key;
                cbKey.IsEnabled = false;

                // The stored label carries surrounding double quotes (btnOK_Click adds them), so
                // they are stripped before showing it for editing.
                txtLabel.Text = fi.Label.Replace("\"", "");

                foreach (var item in fi.Qualifiers)
                {
                    // If it a standard qualifier or should be dispayed
                    // Display it in the UI
                    if (Qualifiers != null && Qualifiers.Contains(item.Key.Replace("\"", "")))
                    {
                        AddQualifierRow(item.Key.Replace("\"",""), item.Value);
                    }
                }
            }

        }

        private void AnnotationMaster_Loaded(object sender, RoutedEventArgs e)
        {
            //Load the feature keys

            //Get type infomration
            Type t = typeof(StandardFeatureKeys);

            //Select the feature keys
            cbKey.ItemsSource = t.GetFields(BindingFlags.Static | BindingFlags.Public)
                                 .Where(f => f.IsLiteral && !f.IsInitOnly)
                                 .OrderBy(f => f.Name)
                                 .Select(f => f.GetRawConstantValue());
        }

        private void cbKey_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            //Remove the qualifier rows of the previous feature
            DeleteChildrenRecursive(stkPanel);

            string selectedFeature = cbKey.SelectedItem as string;

            if (string.IsNullOrEmpty(selectedFeature))
            {
                return;
            }

            //Dummy location
            FeatureItem temp = new FeatureItem(selectedFeature, new Location());
            // The standard feature object is built only to read its type through reflection; the
            // empty Location is never used.
            FeatureItem standardFeature = StandardFeatureMap.GetStandardFeatureItem(temp);

            Type standardFeatureType = standardFeature.GetType();
            Type qualifierNamesType = typeof(StandardQualifierNames);

            //Load the qualifiers that the selected feature supports
            var qualifiers = from p in standardFeatureType.GetProperties()
                             from q in qualifierNamesType.GetFields(BindingFlags.Static | BindingFlags.Public)
                             where p.Name != "Key" && p.Name != "Label" && p.Name != "Location" && p.Name != "Qualifiers"
                                   && q.IsLiteral && !q.IsInitOnly && p.Name == q.Name
                             orderby q.Name
                             select q.GetRawConstantValue() as string;

            Qualifiers = qualifiers.ToList();
        }

        private void Hyperlink_Click(object sender, RoutedEventArgs e)
        {
            AddQualifierRow(string.Empty ,null);
        }

        private void AddQualifierRow(string qualifierKey, List<string> qualifierValue)
        {
            // Add a row for new qualifier
            Grid inputGrid = new Grid();
            inputGrid.Margin = new Thickness(2, 0, 2, 0);
            inputGrid.ColumnDefinitions.Add(new ColumnDefinition());
            inputGrid.ColumnDefinitions.Add(new ColumnDefinition());
            inputGrid.ColumnDefinitions.Add(new ColumnDefinition());
            inputGrid.RowDefinitions.Add(new RowDefinition());

            // Add the qualifier drop down
            ComboBox cb = new ComboBox();
            // Rows share the Qualifiers list of the feature key selected when they were created.
            cb.ItemsSource = Qualifiers;
            cb.SelectionChanged += new SelectionChangedEventHandler(cb_SelectionChanged);
            inputGrid.Children.Add(cb);
            Grid.SetColumn(cb, 0);
            cb.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            cb.Margin = new Thickness(2);

            // Right hand panel will have two components:
            // (1) Input (TextBox/CheckBox)
            // (2) A hyperlink to add more input (for qualifiers with multiple inputs)

            // The panel that holds both components together
            Grid rhpG = new Grid();
            rhpG.ColumnDefinitions.Add(new ColumnDefinition());
            rhpG.ColumnDefinitions.Add(new ColumnDefinition());
            rhpG.RowDefinitions.Add(new RowDefinition());
            rhpG.ColumnDefinitions[0].Width = new GridLength(10, GridUnitType.Star);
            rhpG.ColumnDefinitions[1].Width = new GridLength(10, GridUnitType.Auto);
            rhpG.Margin = new Thickness(2);
           
            //The (1) Add the qualifier input box
            TextBox c = new TextBox();            
            c.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            c.Margin = new Thickness(2, 0, 2, 0);

            StackPanel cPn = new StackPanel();
            cPn.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            cPn.Children.Add(c);

            rhpG.Children.Add(cPn);
            Grid.SetColumn(cPn, 0);

            //The (2) Add hyperlink to add another input
            Hyperlink hl = new Hyperlink(new Run("Add"));
            hl.Click += new RoutedEventHandler(hl_Click);
            hl.TextDecorations = null;
            TextBlock tbhl = new TextBlock(hl);
            tbhl.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            tbhl.Visibility = System.Windows.Visibility.Collapsed;
            tbhl.Margin = new Thickness(2);
            rhpG.Children.Add(tbhl);

            Grid.SetColumn(tbhl, 1);

            inputGrid.Children.Add(rhpG);
            Grid.SetColumn(rhpG, 1);

            // Add a remove button
            Button rb = new Button();
            rb.Margin = new Thickness(2);
            rb.Content = "Remove";
            inputGrid.Children.Add(rb);
            Grid.SetColumn(rb, 2);
            rb.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            rb.Click += new RoutedEventHandler(rb_Click);


            //Define the widths
            inputGrid.ColumnDefinitions[0].Width = new GridLength(140);
            inputGrid.ColumnDefinitions[1].Width = new GridLength(10, GridUnitType.Star);
            inputGrid.ColumnDefinitions[2].Width = new GridLength(10, GridUnitType.Auto);
            inputGrid.RowDefinitions[0].Height = new GridLength(10, GridUnitType.Auto);


            //Add qualifier control to table
            stkPanel.Children.Add(inputGrid);

            //Now Populate the value - Useful when this method is used to add the initial row
            if (qualifierKey != string.Empty) // qualifierKey is not empty, then add row
            {
                //Add the key to combobox input
                cb.SelectedItem = qualifierKey;

                //Add the value to TextBox/CheckBox input
                //1. Find if its boolean
                bool ret = false;

                //2. Get the stack panel
                StackPanel input =  (StackPanel) ((Grid)((Grid) cb.Parent).Children[1]).Children[0];

                // A qualifierValue with several entries becomes one TextBox per value in the same
                // row; a single entry goes through the boolean check below.
                if (qualifierValue.Count > 1)
                {
                    //Add the first row's data
                    ((TextBox)input.Children[0]).Text = qualifierValue[0];

                    //Now add as many times we need
                    for (int i = 1; i < qualifierValue.Count; i++)
                    {
                        //Add a new row
                        input.Children.Add(new TextBox());

                        ((TextBox)input.Children[i]).Text = qualifierValue[i];
                    }
                }
                else // Only one value exists
                {
                    // A value that parses as a boolean (for example "True") is written to a
                    // CheckBox where cb_SelectionChanged built one when cb.SelectedItem was set
                    // above; a string qualifier keeps its TextBox.
                    if (Boolean.TryParse(qualifierValue[0], out ret) && input.Children[0] is CheckBox)
                    {
                        ((CheckBox)input.Children[0]).IsChecked = ret;
                    }
                    else
                    {
                        ((TextBox)input.Children[0]).Text = qualifierValue[0];
                    }
                }
            }
        }

        void rb_Click(object sender, RoutedEventArgs e)
        {
            //The Remove button. Grid is sender.Parent
            //Remove the qualifier controls
            stkPanel.Children.Remove((sender as Button).Parent as Grid);
        }

        void hl_Click(object sender, RoutedEventArgs e)
        {
            //The Add hyperlink
            //Add new textbox to Grid -> StackPanel
            ((StackPanel)((Grid)((TextBlock)((Hyperlink)sender).Parent).Parent).Children[0]).Children.Add(new TextBox());
        }

        void cb_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            Grid selectContainer = (sender as ComboBox).Parent as Grid;

            if (selectContainer == null)
            {
                MessageBox.Show("NULL");
                return;
            }

            //The dropdown changed. Get the selected item.
            string selectedQualifier = ((ComboBox)sender).SelectedItem as string;

            //Check if we can allow more than one qualifier
            string selectedFeature = cbKey.SelectedItem as string;

            //Dummy location
            FeatureItem temp = new FeatureItem(selectedFeature, new Location());
            FeatureItem standardFeature = StandardFeatureMap.GetStandardFeatureItem(temp);

            Type standardFeatureType = standardFeature.GetType();
            // Maps the selected qualifier string back to its StandardQualifierNames field name,
            // which must match a property of the standard feature type; Single throws if no field
            // or more than one field has that value.
            PropertyInfo propertyInfo = standardFeatureType.GetProperty(typeof(StandardQualifierNames).GetFields(
                BindingFlags.Static | BindingFlags.Public)
                .Where(q => (q.GetRawConstantValue() as string) == selectedQualifier)
                .Select(q => q.Name).Single());

            //Check if it has a List<string> - It can have duplicates hense it has to be a List.
            TextBlock tb = (TextBlock)((Grid)((Grid)((ComboBox)sender).Parent).Children[1]).Children[1];
            // A generic property type means the qualifier may hold several values, so the "Add"
            // link is shown to allow extra text boxes.
            if (propertyInfo.PropertyType.IsGenericType)
            {
                tb.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                tb.Visibility = System.Windows.Visibility.Collapsed;
            }

            //Get the stack panel
            StackPanel input = (StackPanel)((Grid)((Grid)((ComboBox)sender).Parent).Children[1]).Children[0];

            //Clear any children
            input.Children.Clear();

            // There are no List properties that aren't string

            if (propertyInfo.PropertyType.IsGenericType || propertyInfo.PropertyType == typeof(string))
            {
                TextBox c = new TextBox();
                input.Children.Add(c);
            }
            else if (propertyInfo.PropertyType == typeof(bool))
            {
                //Add control
                CheckBox cb = new CheckBox();
                cb.Margin = new Thickness(5);
                input.Children.Add(cb);
            }
        }

        /// <summary>
        /// Clears nested panels before clearing this one so every qualifier row's controls are
        /// detached from their parents.
        /// </summary>
        private void DeleteChildrenRecursive(Panel panel)
        {
            foreach (UIElement child in panel.Children)
            {                
                //If it is a Panel, call recursively
                if (child is Panel)
                {
                    DeleteChildrenRecursive(child as Panel);
                }
            }

            panel.Children.Clear();
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            //Validate input
            List<string> validateResult = Validate();

            if (validateResult != null && validateResult.Count > 0)
            {
                StringBuilder msg = new StringBuilder();

                foreach (string item in validateResult)
                {
                    msg.AppendLine(item);
                }

                MessageBox.Show(msg.ToString());
                return;
            }

            //Key
            string key = cbKey.SelectedItem as string;
            //Name
            string label = txtLabel.Text;
            //Start
            string start = txtStart.Text;
            //End
            string end = txtEnd.Text;

            FeatureItem featureItem;

            if (_addMode)
            {
                //Create a new feature
                featureItem = new FeatureItem(key,
                                              new LocationBuilder().GetLocation(start + ".." + end));
            }
            else //else its edit mode!
            {
                featureItem = _selectedFeatureItem;

                // Clear the qualifiers that the editor shows - Really important! The rows below
                // add them back; the others are kept.
                foreach (string shown in featureItem.Qualifiers.Keys.Where(k => Qualifiers.Contains(k.Replace("\"", ""))).ToList())
                    featureItem.Qualifiers.Remove(shown);
            }

            // Always enclose label in double quotes (just as bioedit does)
            featureItem.Label = "\"" + label + "\"";

            // Used only for its runtime type, to find the qualifier property types that decide how
            // each row is read.
            FeatureItem standardFeature = StandardFeatureMap.GetStandardFeatureItem(featureItem);

            Type standardFeatureType = standardFeature.GetType();

            foreach (Grid child in stkPanel.Children)
            {
                //Get the qualifier and value
                string qualifier = (child.Children[0] as ComboBox).SelectedItem as string;

                // A row whose qualifier was never chosen adds nothing.
                if (qualifier == null)
                    continue;

                PropertyInfo propertyInfo = standardFeatureType.GetProperty(typeof(StandardQualifierNames).GetFields(
                BindingFlags.Static | BindingFlags.Public)
                .Where(q => (q.GetRawConstantValue() as string) == qualifier)
                .Select(q => q.Name).Single());

                if (propertyInfo.PropertyType == typeof(string))
                {
                    string value = ((TextBox)((StackPanel)((Grid)child.Children[1]).Children[0]).Children[0]).Text;

                    if (!string.IsNullOrEmpty(value))
                    {
                        AddQualifierToFeature(featureItem, qualifier, value);
                    }
                }
                else if (propertyInfo.PropertyType == typeof(bool))
                {
                    // IsChecked is a nullable bool, so this yields "True", "False" or an empty
                    // string when unset; an empty result adds no qualifier.
                    string value = ((CheckBox)((StackPanel)((Grid)child.Children[1]).Children[0]).Children[0]).IsChecked.ToString();

                    if (!string.IsNullOrEmpty(value))
                    {
                        AddQualifierToFeature(featureItem, qualifier, value);
                    }
                }
                else
                {
                    StackPanel sp = (StackPanel)((Grid)child.Children[1]).Children[0];

                    // List-valued qualifiers may have several text boxes; each non-empty one adds
                    // a separate value under the same key.
                    foreach (TextBox v in sp.Children)
                    {
                        if (!string.IsNullOrEmpty(v.Text))
                        {
                            AddQualifierToFeature(featureItem, qualifier, v.Text);
                        }
                    }
                }
            }

            //Notify owner
                //If the operation is Edit / Add Sub Feature then the CurrentFeatureItem will already be set!
                _ownerWindow.CurrentFeatureItem = featureItem;

            //Close Dialog
            this.Visibility = System.Windows.Visibility.Hidden;
        }

        /// <summary>
        /// Validate input
        /// </summary>
        /// <returns>Collection of all validation errors</returns>
        private List<string> Validate()
        {
            int start,
                end;
            //Check if none of the feature values are empty and that they are valid.
            List<string> retCollection = new List<string>();

            if(string.IsNullOrEmpty(cbKey.SelectedItem as string)){
                retCollection.Add("Key is mandatory.");
            }

            if(string.IsNullOrEmpty(txtLabel.Text)){
                retCollection.Add("Label/Name is mandatory.");
            }

            if(string.IsNullOrEmpty(txtStart.Text)){
                retCollection.Add("Location Start (nucleotide) is mandatory.");
            }

            if(string.IsNullOrEmpty(txtEnd.Text)){
                retCollection.Add("Location End (nucleotide) is mandatory.");
            }

            // Start must satisfy 1 <= start < _seqMax; with _seqMax 100, start 100 is rejected but
            // start 99 is allowed.
            if(!Int32.TryParse(txtStart.Text, out start) || start <= 0 || start >= _seqMax)
            {
                retCollection.Add("Location Start (nucleotide) must be a positive integer and less than sequence length.");
            }

            // End must satisfy start < end <= _seqMax, so a single-position location such as 5..5
            // fails here. When start failed to parse, it is 0 and only the upper bound applies to
            // end.
            if(!Int32.TryParse(txtEnd.Text, out end) || end <= start || end > _seqMax)
            {
                retCollection.Add("Location End (nucleotide) must be a positive integer, greater than Location Start and less than or equal to sequence length.");
            }

            return retCollection;
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            _ownerWindow.CurrentFeatureItem = null;
            this.Visibility = System.Windows.Visibility.Hidden;
        }

        private void AddQualifierToFeature(FeatureItem feature, string qualifierKey, string qualifierValue)
        {
            //NOTE: The user is not allowed to add duplicate values inside the master control.
            if (!feature.Qualifiers.ContainsKey(qualifierKey))
            {//Create new list if new key
                // Qualifier values are lists because a key may repeat; the first value for a key
                // creates its list.
                feature.Qualifiers[qualifierKey] = new List<string>();
            }

            feature.Qualifiers[qualifierKey].Add(qualifierValue);
        }

        private void UserControl_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            //Reset UI
            if ((bool)e.NewValue)
            {
                //Reset UI
                cbKey.SelectedIndex = -1;
                txtLabel.Text = string.Empty;
                txtStart.Text = string.Empty;
                txtEnd.Text = string.Empty;
                // Setting SelectedIndex to -1 above also clears the qualifier rows through
                // cbKey_SelectionChanged, which then returns early without rebuilding Qualifiers.
                Qualifiers = null;
            }
        }
    }
}
