Namespace XmlAuftrag
''' <summary>
''' Klasse zh tauschen von Parmaeter mit externen Programmen Parameter wie Lohnt wer mach was wann wo ect
''' </summary>
    Public Class AuftragsContainer

    ''' <summary>
    ''' Created with the object, so fields can be added without a Nothing check.
    ''' </summary>
    Public Property SchlagListe As New List(Of AuftragSchlag)


    Public Property Worker As NodeAttribut
    Public Property Kultur As NodeAttribut
    Public Property Sorte As NodeAttribut
    Public Property ProduktGuppe1 As NodeAttribut
    ''' <summary>
    ''' Plain numbers, unlike the NodeAttribut members, so no XML node is kept for them.
    ''' </summary>
    Public Property Bereich1 As Int32
    Public Property Bereich2 As Int32

    Public Property Produkt1 As NodeAttribut
    Public Property ProduktGuppe2 As NodeAttribut


    Public Property Produkt2 As NodeAttribut


    Public GülleEH As Boolean


End Class

End Namespace
