/*
 * Links a timeline lane's view to its TimelineSatz: edit commands climb three parent levels to
 * OnBuchungEdit with the parameter as a Guid, and each new TimelineSatz DataContext receives the
 * lane's ScrollViewer.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Ansichten.Schlag.Timeline
{
    /// <summary>
    /// Interaktionslogik für ucTimelineSatz.xaml
    /// </summary>
    public partial class ucTimelineSatz : UserControl
    {
        public ucTimelineSatz()
        {
            InitializeComponent();
        }
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
                {
        TimelineSatz vmSatz = this.DataContext as TimelineSatz;
        if (vmSatz != null)
            vmSatz.parent.parent.parent.OnBuchungEdit(this, (Guid)e.Parameter);
    }

        private void scvSatz_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // A lane that is taken off the rebuilt timeline gets a disconnected DataContext.
            if (this.DataContext is not TimelineSatz vmSatz) return;
            // The cast requires this handler to be attached to a ScrollViewer; any other sender
            // throws.
            vmSatz.scvSatz=(ScrollViewer)sender;
            System.Diagnostics.Debug.WriteLine("SatzDC :" + vmSatz.ToString());
        }
    }
}
