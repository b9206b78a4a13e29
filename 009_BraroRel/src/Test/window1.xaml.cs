/*
 * Test window that only loads its layout defined in XAML.
 */
using System.Windows;
using System.Windows.Controls;
using Datenmodel;




namespace BraroRel.Test
{
    public partial class Window1 : Window
    {
        public Window1()
        {
            this.InitializeComponent();

        }
    }
}
