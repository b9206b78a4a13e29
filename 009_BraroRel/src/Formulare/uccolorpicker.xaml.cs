/*
 * User control that exposes a string SelectedColor as a dependency property, so the chosen colour
 * can take part in bindings, styles and the WPF property system.
 */
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using BraroRel.Menu;
using BraroRel.Modelle;
using ASSWControls;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;

namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for uccolorpicker.xaml
    /// </summary>
    public partial class ucColorPicker : UserControl
    {
        public ucColorPicker()
        {
            this.InitializeComponent();
        }

        #region Dependency Property SelectedColor
        /// <summary>
        /// Empty UIPropertyMetadata means a null default and no change callback. Bindings to it are
        /// one-way unless they set Mode=TwoWay.
        /// </summary>
        public static readonly DependencyProperty SelectedColorProperty = DependencyProperty.Register(
            nameof(SelectedColor), typeof(string), typeof(ucColorPicker), new UIPropertyMetadata());

        public string SelectedColor
        {
            // The wrapper only calls GetValue and SetValue. WPF bindings bypass it, so code added
            // here would not run on bound updates.
            get => (string)GetValue(SelectedColorProperty);
            set => SetValue(SelectedColorProperty, value);
        }
        #endregion
    }
}
