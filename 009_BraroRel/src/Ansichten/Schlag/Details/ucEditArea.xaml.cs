/*
 * Turns routed edit, delete and show-track commands raised inside the control into calls on the
 * VmSchlagMain held as DataContext, each carrying the command parameter as a Guid. Every handler
 * shows a message box first, then calls the view model only if the DataContext has that type, so
 * under any other DataContext the command has no further effect.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;


namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucEditArea.xaml
    /// </summary>
    public partial class ucEditArea : UserControl
    {
        public ucEditArea()
        {
            InitializeComponent();
        }
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            MessageBox.Show("Edit command executed. " + e.Parameter?.ToString()+" Datacontext: "+this.DataContext.ToString());
            VmSchlagMain vmSchlag = this.DataContext as VmSchlagMain;
            // The parameter must be a boxed Guid, because unboxing null or any other type throws.
            if (vmSchlag != null)
                vmSchlag.OnBuchungEdit(this, (Guid)e.Parameter);
        }
        private void OnItemDelete(object sender, ExecutedRoutedEventArgs e)
        {
            MessageBox.Show("Delete command executed." + e.Parameter?.ToString());
            VmSchlagMain vmSchlag= this.DataContext as VmSchlagMain;
            if (vmSchlag != null)
                vmSchlag.OnBuchungDelete((Guid)e.Parameter);
        }
        private void OnShowTrack(object sender, ExecutedRoutedEventArgs e)
        {
            MessageBox.Show("Delete command executed." + e.Parameter?.ToString());
            VmSchlagMain vmSchlag = this.DataContext as VmSchlagMain;
            if (vmSchlag != null)
                vmSchlag.OnBuchungSpur((Guid)e.Parameter);
        }
    }
}
