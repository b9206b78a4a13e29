// Stand-in for PfLogosC.BereichsLogo (outside logo library): only the logo choice for the biogas
// screens that DatenVerwaltung sets (vmMaterialVerwaltung.Logo).
namespace PfLogosC
{
    public class BereichsLogo
    {
        public enum BioGasModus
        {
            Material,
            Gaerrest
        }
    }
}
