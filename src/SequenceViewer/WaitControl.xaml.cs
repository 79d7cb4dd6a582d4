/*
 * Once the control has loaded, its code-behind looks up the CycleCircles storyboard in the
 * control's own resources and starts it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;
using System.Windows.Threading;

namespace SequenceViewer
{
    public partial class WaitControl : UserControl
    {
        public WaitControl()
        {
            InitializeComponent();
            this.Loaded += WaitControl_Loaded;
        }

        void WaitControl_Loaded(object sender, RoutedEventArgs e)
        {
            var sb = this.Resources["CycleCircles"] as Storyboard;
            // If the resource is absent or not a Storyboard, the as-cast yields null and no
            // animation runs.
            if (sb != null)
                sb.Begin();
        }
    }
}
