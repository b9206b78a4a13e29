// Stand-in for FENNETOControls.NumberBox (outside control library): a TextBox that takes digits only.
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace FENNETOControls
{
    public class NumberBox : TextBox
    {
        public NumberBox()
        {
            DataObject.AddPastingHandler(this, (s, e) =>
            {
                var text = e.DataObject.GetData(typeof(string)) as string;
                if (text == null || !text.All(char.IsDigit)) e.CancelCommand();
            });
        }

        protected override void OnPreviewTextInput(TextCompositionEventArgs e)
        {
            if (!e.Text.All(char.IsDigit)) e.Handled = true;
            base.OnPreviewTextInput(e);
        }
    }
}
