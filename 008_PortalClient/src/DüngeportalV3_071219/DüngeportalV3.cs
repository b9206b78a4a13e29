namespace PortalClient.DüngeportalV3_071219
{
    #pragma warning disable // Disable all warnings

    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public enum ReferenzdatenType
    {
        [System.Runtime.Serialization.EnumMember(Value = "KULTUREN")]
        KULTUREN = 0,
    
        [System.Runtime.Serialization.EnumMember(Value = "GEMARKUNGEN")]
        GEMARKUNGEN = 1,
    
        [System.Runtime.Serialization.EnumMember(Value = "VORFRUECHTE")]
        VORFRUECHTE = 2,
    
        [System.Runtime.Serialization.EnumMember(Value = "ZWISCHENFRUECHTE")]
        ZWISCHENFRUECHTE = 3,
    
        [System.Runtime.Serialization.EnumMember(Value = "DUENGER")]
        DUENGER = 4,
    
        [System.Runtime.Serialization.EnumMember(Value = "BODENARTEN")]
        BODENARTEN = 5,
    
        [System.Runtime.Serialization.EnumMember(Value = "ACKERZAHL")]
        ACKERZAHL = 6,
    
        [System.Runtime.Serialization.EnumMember(Value = "WASSERSCHUTZGEBIET")]
        WASSERSCHUTZGEBIET = 7,
    
        [System.Runtime.Serialization.EnumMember(Value = "AUSWASCHUNGSRISIKOKLASSE")]
        AUSWASCHUNGSRISIKOKLASSE = 8,
    
        [System.Runtime.Serialization.EnumMember(Value = "DUENGEVERFAHREN_GEMUESE")]
        DUENGEVERFAHREN_GEMUESE = 9,
    
        [System.Runtime.Serialization.EnumMember(Value = "LEGUMINOSENANTEIL")]
        LEGUMINOSENANTEIL = 10,
    
        [System.Runtime.Serialization.EnumMember(Value = "BODENART_GRUENLAND")]
        BODENART_GRUENLAND = 11,
    
        [System.Runtime.Serialization.EnumMember(Value = "GEHALTSKLASSEN")]
        GEHALTSKLASSEN = 12,
    
        [System.Runtime.Serialization.EnumMember(Value = "FUTTERMITTEL")]
        FUTTERMITTEL = 13,
    
        [System.Runtime.Serialization.EnumMember(Value = "SAATGUT")]
        SAATGUT = 14,
    
        [System.Runtime.Serialization.EnumMember(Value = "TIERISCHES_PRODUKT")]
        TIERISCHES_PRODUKT = 15,
    
        [System.Runtime.Serialization.EnumMember(Value = "TIER")]
        TIER = 16,
    
        [System.Runtime.Serialization.EnumMember(Value = "DUENGER_EINHEIT")]
        DUENGER_EINHEIT = 17,
    
        [System.Runtime.Serialization.EnumMember(Value = "DUENGER_NAEHRSTOFF_EINHEIT")]
        DUENGER_NAEHRSTOFF_EINHEIT = 18,
    
        [System.Runtime.Serialization.EnumMember(Value = "BILANZSUMMENZEILE_TYPE")]
        BILANZSUMMENZEILE_TYPE = 19,
    
        [System.Runtime.Serialization.EnumMember(Value = "HALTUNGSVERFAHREN")]
        HALTUNGSVERFAHREN = 20,
    
        [System.Runtime.Serialization.EnumMember(Value = "PFLANZENBAU_NUTZUNG")]
        PFLANZENBAU_NUTZUNG = 21,
    
        [System.Runtime.Serialization.EnumMember(Value = "GROBFUTTER_NUTZUNG")]
        GROBFUTTER_NUTZUNG = 22,
    
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("NJsonSchema", "9.13.18.0 (Newtonsoft.Json v11.0.0.0)")]
    public enum Anonymous
    {
        [System.Runtime.Serialization.EnumMember(Value = "JAHR_1")]
        JAHR_1 = 0,
    
        [System.Runtime.Serialization.EnumMember(Value = "JAHR_2")]
        JAHR_2 = 1,
    
        [System.Runtime.Serialization.EnumMember(Value = "JAHR_3")]
        JAHR_3 = 2,
    
        [System.Runtime.Serialization.EnumMember(Value = "KOMPOST")]
        KOMPOST = 3,
    
        [System.Runtime.Serialization.EnumMember(Value = "ORG_DUENGER")]
        ORG_DUENGER = 4,
    
    }
    
}
