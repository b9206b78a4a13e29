/*
 * A small control that shows a two-letter code and a background brush for a storage action or a
 * biogas mode. Setting LagerBereich or BiogasBereich runs a static callback. The callback writes
 * KText and points BackFarbe at a brush resource through a resource reference. A click inside the
 * control is raised again as the bubbling ButtonClick routed event, so a parent can handle many
 * buttons in one place. Both callbacks also write the static _bereichTyp field.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Datenmodel.Lagerung;

namespace BraroRel.Controls
{
    /// <summary>
    /// Interaction logic for BereichErfassenButton.xaml
    /// </summary>
    public partial class BereichErfassenButton : UserControl
    {
        /// <summary>
        /// Records which of the two properties last changed; it stays None until a callback has
        /// run.
        /// </summary>
        private enum BereichTyp
        {
            None,
            Lager,
            Biogas
        }
        /// <summary>
        /// The field is static, so one value is shared by every instance in the process, and each
        /// callback overwrites it for all of them.
        /// </summary>
        private static BereichTyp _bereichTyp = BereichTyp.None;
        /// <summary>
        /// NaWaRo is the default of BiogasBereich and has no case in the lookups, so it maps to the
        /// code "??" and the brush key "Transparent".
        /// </summary>
        public enum BioGasModus
        {
            NaWaRo,
            Pflanzen,
            SubstratAufnahme,
            RestAbgabe
        }

        public BereichErfassenButton()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The change callback runs only when the value differs from the current one, so setting
        /// Einlagerung, the default, on a fresh button never fires it.
        /// </summary>
        public LagerAktionsTyp LagerBereich
        {
            get { return (LagerAktionsTyp)GetValue(LagerBereichProperty); }
            set { SetValue(LagerBereichProperty, value); }
        }

        // Using a DependencyProperty as the backing store for LagerBereich.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty LagerBereichProperty =
            DependencyProperty.Register("LagerBereich", typeof(LagerAktionsTyp), typeof(BereichErfassenButton), new PropertyMetadata(LagerAktionsTyp.Einlagerung, OnBereichLager));


        /// <summary>
        /// Maps the new LagerAktionsTyp to a code and a brush key. For example, Kontrolle gives
        /// KText "KO" and a reference to the resource "Brush_LV_KO".
        /// </summary>
        private static void OnBereichLager(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            _bereichTyp = BereichTyp.Lager;
            BereichErfassenButton btn = (BereichErfassenButton)d;
            d.SetValue(KTextProperty, GetLagerKurzbezeichnung((LagerAktionsTyp)e.NewValue));
            // SetResourceReference stores the key, not a brush. The brush is looked up in the
            // control's resource scope and follows later changes to that resource.
            btn.SetResourceReference(BackFarbeProperty, GetLagerFarbe((LagerAktionsTyp)e.NewValue));

        }

        /// <summary>
        /// The default is NaWaRo, so the callback only fires on a change to another mode. A button
        /// left at NaWaRo and never given a LagerBereich keeps an empty KText and a yellow
        /// BackFarbe.
        /// </summary>
        public BioGasModus BiogasBereich
        {
            get { return (BioGasModus)GetValue(BiogasBereichProperty); }
            set { SetValue(BiogasBereichProperty, value); }
        }

        // Using a DependencyProperty as the backing store for BiogasBereich.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty BiogasBereichProperty =
            DependencyProperty.Register("BiogasBereich", typeof(BioGasModus), typeof(BereichErfassenButton), new PropertyMetadata(BioGasModus.NaWaRo, OnBereichBiogas));

        /// <summary>
        /// Works like OnBereichLager for the biogas modes. For example, RestAbgabe gives KText "Gä"
        /// and the brush key "Brush_BGas_GRest". Switching back to NaWaRo later gives "??" and
        /// "Transparent".
        /// </summary>
        private static void OnBereichBiogas(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            _bereichTyp = BereichTyp.Biogas;
            BereichErfassenButton btn = (BereichErfassenButton)d;
            d.SetValue(KTextProperty, GetBGasKurzbezeichnung((BioGasModus)e.NewValue));
            btn.SetResourceReference(BackFarbeProperty, GetBGasFarbe((BioGasModus)e.NewValue));
        }


        /// <summary>
        /// With bubble routing, a panel or window above several buttons can handle all their clicks
        /// with one handler and read the clicked control from e.Source.
        /// </summary>
        public static readonly RoutedEvent ButtonClickEvent =
          EventManager.RegisterRoutedEvent("ButtonClick", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(BereichErfassenButton));

        /// <summary>
        /// This wrapper lets XAML and code attach handlers as a normal event. The handlers are kept
        /// in the element's routed-event handler store.
        /// </summary>
        public event RoutedEventHandler ButtonClick
        {
            add { AddHandler(ButtonClickEvent, value); }
            remove { RemoveHandler(ButtonClickEvent, value); }
        }

        /// <summary>
        /// Raises the click again as ButtonClick with this control as the source, so listeners see
        /// the BereichErfassenButton instead of the element that raised the first Click.
        /// </summary>
        private void BereichButton_Click(object sender, RoutedEventArgs e)
        {
            this.RaiseEvent(new RoutedEventArgs(ButtonClickEvent, this));
        }

        /// <summary>
        /// Returns a resource key, not a brush; the caller resolves it with SetResourceReference.
        /// NaWaRo and any other value without a case get "Transparent".
        /// </summary>
        private static string GetBGasFarbe(BioGasModus bereich)
        {
            string res = "";
            switch (bereich)
            {
                case BioGasModus.Pflanzen:
                    res = "Brush_BGas_OrgMat";
                    break;
                case BioGasModus.SubstratAufnahme:
                    res = "Brush_BGas_Substrat";
                    break;
                case BioGasModus.RestAbgabe:
                    res = "Brush_BGas_GRest";
                    break;
                default:
                    res = "Transparent";
                    break;
            }
            return res;
        }

        /// <summary>
        /// Einlagern shares "Brush_LV_Ein" with Einlagerung, so the two look alike.
        /// </summary>
        private static string GetLagerFarbe(LagerAktionsTyp bereich)
        {
            string res = "";
            switch (bereich)
            {
                case LagerAktionsTyp.Auslagerung:
                    res = "Brush_LV_Aus";
                    break;
                case LagerAktionsTyp.Behandlung:
                    res = "Brush_LV_Behand";
                    break;
                case LagerAktionsTyp.Einlagerung:
                    res = "Brush_LV_Ein";
                    break;
                case LagerAktionsTyp.Kontrolle:
                    res = "Brush_LV_KO";
                    break;
                case LagerAktionsTyp.Luft:
                    res = "Brush_LV_Luft";
                    break;
                case LagerAktionsTyp.Reinigung:
                    res = "Brush_LV_Rein";
                    break;
                case LagerAktionsTyp.Schädling:
                    res = "Brush_LV_Schad";
                    break;
                case LagerAktionsTyp.Umlagerung:
                    res = "Brush_LV_Um";
                    break;
                case LagerAktionsTyp.Vorfall:
                    res = "Brush_LV_Vor";
                    break;
                case LagerAktionsTyp.Einlagern:
                    res = "Brush_LV_Ein";
                    break;
                // Any LagerAktionsTyp value without a case above gets "Transparent".
                default:
                    res = "Transparent";
                    break;
            }
            return res;
        }

        /// <summary>
        /// Gives the code shown as KText. Einlagerung and Einlagern both give "EI", and any value
        /// without a case gives "??".
        /// </summary>
        private static string GetLagerKurzbezeichnung(LagerAktionsTyp bereich)
        {
            string res = "";
            switch (bereich)
            {
                case LagerAktionsTyp.Auslagerung:
                    res = "AU";
                    break;
                case LagerAktionsTyp.Behandlung:
                    res = "PS";
                    break;
                case LagerAktionsTyp.Einlagerung:
                    res = "EI";
                    break;
                case LagerAktionsTyp.Kontrolle:
                    res = "KO";
                    break;
                case LagerAktionsTyp.Luft:
                    res = "LU";
                    break;
                case LagerAktionsTyp.Reinigung:
                    res = "RE";
                    break;
                case LagerAktionsTyp.Schädling:
                    res = "SK";
                    break;
                case LagerAktionsTyp.Umlagerung:
                    res = "UM";
                    break;
                case LagerAktionsTyp.Vorfall:
                    res = "VO";
                    break;
                case LagerAktionsTyp.Einlagern:
                    res = "EI";
                    break;
                default:
                    res = "??";
                    break;
            }
            return res;
        }
        /// <summary>
        /// Uses the same pattern as the storage codes. NaWaRo has no case here and therefore shows
        /// "??".
        /// </summary>
        private static string GetBGasKurzbezeichnung(BioGasModus bereich)
        {
            string res = "";
            switch (bereich)
            {
                case BioGasModus.Pflanzen:
                    res = "Na";
                    break;
                case BioGasModus.SubstratAufnahme:
                    res = "Su";
                    break;
                case BioGasModus.RestAbgabe:
                    res = "Gä";
                    break;
                default:
                    res = "??";
                    break;
            }
            return res;
        }

        /// <summary>
        /// The callbacks normally set this as a resource reference, and Brushes.Yellow shows until
        /// one has run. Setting it directly replaces the resource reference, until a later callback
        /// sets a new one.
        /// </summary>
        public Brush BackFarbe
        {
            get { return (Brush)GetValue(BackFarbeProperty); }
            set { SetValue(BackFarbeProperty, value); }
        }

        // Using a DependencyProperty as the backing store for BackFarbe.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty BackFarbeProperty =
            DependencyProperty.Register("BackFarbe", typeof(Brush), typeof(BereichErfassenButton), new PropertyMetadata(Brushes.Yellow));

        /// <summary>
        /// Starts as an empty string, and each callback overwrites it with a two-letter code.
        /// </summary>
        public string KText
        {
            get { return (string)GetValue(KTextProperty); }
            set { SetValue(KTextProperty, value); }
        }

        // Using a DependencyProperty as the backing store for KText.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty KTextProperty =
            DependencyProperty.Register("KText", typeof(string), typeof(BereichErfassenButton), new PropertyMetadata(""));

        /// <summary>
        /// Always returns true and is not a dependency property, so a binding reads true once and
        /// never gets a change notification.
        /// </summary>
        public bool ZeigeText
        {
            get { return true; }
        }


        /// <summary>
        /// Also always returns true and has no setter.
        /// </summary>
        public bool Farbig
        {
            get { return true; }
        }
    }
}
