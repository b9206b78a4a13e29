' Declares two enums. The selection modes carry Description texts for display; the PDF content
' enum has none, so GetEnumDescription returns its member names.
Imports System.ComponentModel

Namespace Duengebedarf

    Public Enum AuswahlModus
        <Description("Alle Erstkulturen")>
        AlleErstkulturen
        <Description("Erstkulturen wählen")>
        ErstkulturenWählen
        <Description("Weitere Nutzugen wählen")>
        WeiterNutzungeWählen
    End Enum

    Public Enum PDFinhalt
        NBed
        PKMgBed
        Bilanz
        Stoffstrom
    End Enum

End Namespace
