/*
 * Chooses a display template for a stock action by mapping its action type to a resource key and
 * resolving that key from the container; every other case falls back to the base selector.
 */
using System.Windows;
using System.Windows.Controls;
using Datenmodel;
using Datenmodel.Lagerung;

namespace BraroRel.Ansichten.Lager {

    internal class LagerBuchungsTemplateSelector: DataTemplateSelector {

        public override DataTemplate SelectTemplate(object item, DependencyObject container) {

            // Resource lookup needs a FrameworkElement, since only it offers TryFindResource.
            if (container is FrameworkElement containerElement) {
                LagerAktionMaster Aktion = item as LagerAktionMaster;

                if (Aktion != null) {
                    string templateKey        = string.Empty;

                    // Each action type maps to one key; a type not listed here keeps the initial
                    // key.
                    if (Aktion.AktionsTyp == LagerAktionsTyp.Einlagerung) templateKey             = "EinTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Umlagerung) templateKey     = "UmTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Auslagerung) templateKey        = "AusTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Behandlung) templateKey     = "BeHaTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Kontrolle) templateKey =  "KoTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Luft) templateKey        =  "LuftTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Reinigung) templateKey      =  "ReinTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Vorfall) templateKey        =  "VorTemplate";
                    else if (Aktion.AktionsTyp == LagerAktionsTyp.Schädling) templateKey = "Schaedlinge";

                    // TryFindResource searches the container, its ancestors and the application
                    // resources, returning null instead of throwing when the key is absent, so the
                    // pattern fails and execution falls through to the base call.
                    if (containerElement.TryFindResource(templateKey) is DataTemplate result) {
                        return result;
                    }
                }
            }

            return base.SelectTemplate(item, container);
        }
    }
}
