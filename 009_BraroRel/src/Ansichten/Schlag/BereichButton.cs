using Datenmodel.Buchen;
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Button of one booking area: shows the area and raises ButtonClick with itself as source,
    /// so the handler reads the Bereich of the new booking from it.
    /// </summary>
    public class BereichButton : Button
    {
        public static readonly DependencyProperty BereichProperty =
            DependencyProperty.Register("Bereich", typeof(BuchungsBereich), typeof(BereichButton), new PropertyMetadata(BuchungsBereich.Unbekannt, (d, e) => ((BereichButton)d).Content = e.NewValue.ToString()));

        public BuchungsBereich Bereich
        {
            get { return (BuchungsBereich)GetValue(BereichProperty); }
            set { SetValue(BereichProperty, value); }
        }

        public static readonly RoutedEvent ButtonClickEvent =
            EventManager.RegisterRoutedEvent("ButtonClick", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(BereichButton));

        public event RoutedEventHandler ButtonClick
        {
            add { AddHandler(ButtonClickEvent, value); }
            remove { RemoveHandler(ButtonClickEvent, value); }
        }

        protected override void OnClick()
        {
            base.OnClick();
            RaiseEvent(new RoutedEventArgs(ButtonClickEvent, this));
        }
    }
}
