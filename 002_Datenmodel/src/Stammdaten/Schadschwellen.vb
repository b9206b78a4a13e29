Namespace Stammdaten
''' <summary>
''' Damage threshold classes A to E, grouped by KontrollId. Each id is KontrollId * 10 plus the
''' class position, e.g. group 1001 gives 10011 (A) to 10015 (E).
''' </summary>
Public Class Schadschwellen

    Inherits StammdatenMaster
    ''' <summary>
    ''' Holds each KontrollId once, in the order its first class is added; reordering the Add calls
    ''' reorders this list.
    ''' </summary>
    Public GruppenListe As New List(Of Integer)
    ''' <summary>
    ''' Fills the inherited MapObject with every threshold class and builds GruppenListe as it goes.
    ''' VB runs field initializers after the base constructor and before this body, so GruppenListe
    ''' already exists when the first Add call uses it.
    ''' </summary>
    Public Sub New()

        ' Groups with limits rise from A to D, and E is 10000 in every such group, e.g. 1001: 1,
        ' 5, 10, 25, 10000.
        Add(10011, 1001, "A", 1)
        ' Class B of group 1001 gets id 1001 * 10 + 2 = 10012. The same rule gives 10011 for A and
        ' 10015 for E.
        Add(10012, 1001, "B", 5)
        Add(10013, 1001, "C", 10)
        Add(10014, 1001, "D", 25)
        Add(10015, 1001, "E", 10000)
        ' Groups added without a limit keep Schwelle at 0 and HatSchwellenWerte False.
        Add(10021, 1002, "A")
        ' With no limit given, these calls go to the three-parameter Add overload and the
        ' three-parameter Schadschwelle constructor.
        Add(10022, 1002, "B")
        Add(10023, 1002, "C")
        Add(10024, 1002, "D")
        Add(10025, 1002, "E")
        ' Groups 1003, 1004 and 1005 share the limits 5, 10, 25, 50, 10000. Each still has its own
        ' five ids and its own GruppenListe entry.
        Add(10031, 1003, "A", 5)
        Add(10032, 1003, "B", 10)
        Add(10033, 1003, "C", 25)
        Add(10034, 1003, "D", 50)
        Add(10035, 1003, "E", 10000)
        Add(10041, 1004, "A", 5)
        Add(10042, 1004, "B", 10)
        Add(10043, 1004, "C", 25)
        Add(10044, 1004, "D", 50)
        Add(10045, 1004, "E", 10000)
        Add(10051, 1005, "A", 5)
        Add(10052, 1005, "B", 10)
        Add(10053, 1005, "C", 25)
        Add(10054, 1005, "D", 50)
        Add(10055, 1005, "E", 10000)
        ' Limits need not be whole numbers; this group starts at 0.1, which is why Schwelle is a
        ' Double.
        Add(10061, 1006, "A", 0.1)
        Add(10062, 1006, "B", 1)
        Add(10063, 1006, "C", 2)
        Add(10064, 1006, "D", 5)
        Add(10065, 1006, "E", 10000)
        Add(10071, 1007, "A", 1)
        Add(10072, 1007, "B", 2)
        Add(10073, 1007, "C", 3)
        Add(10074, 1007, "D", 5)
        Add(10075, 1007, "E", 10000)
        ' No group 1008 is added, so GruppenListe goes straight from 1007 to 1009.
        Add(10091, 1009, "A")
        Add(10092, 1009, "B")
        Add(10093, 1009, "C")
        Add(10094, 1009, "D")
        Add(10095, 1009, "E")
        Add(10101, 1010, "A")
        Add(10102, 1010, "B")
        Add(10103, 1010, "C")
        Add(10104, 1010, "D")
        Add(10105, 1010, "E")
        Add(10111, 1011, "A")
        Add(10112, 1011, "B")
        Add(10113, 1011, "C")
        Add(10114, 1011, "D")
        Add(10115, 1011, "E")
        Add(10121, 1012, "A")
        Add(10122, 1012, "B")
        Add(10123, 1012, "C")
        Add(10124, 1012, "D")
        Add(10125, 1012, "E")
        Add(10131, 1013, "A")
        Add(10132, 1013, "B")
        Add(10133, 1013, "C")
        Add(10134, 1013, "D")
        Add(10135, 1013, "E")
        Add(10141, 1014, "A")
        Add(10142, 1014, "B")
        Add(10143, 1014, "C")
        Add(10144, 1014, "D")
        Add(10145, 1014, "E")
        Add(10151, 1015, "A")
        Add(10152, 1015, "B")
        Add(10153, 1015, "C")
        Add(10154, 1015, "D")
        Add(10155, 1015, "E")
        Add(10161, 1016, "A")
        Add(10162, 1016, "B")
        Add(10163, 1016, "C")
        Add(10164, 1016, "D")
        Add(10165, 1016, "E")
        Add(10171, 1017, "A")
        Add(10172, 1017, "B")
        Add(10173, 1017, "C")
        Add(10174, 1017, "D")
        Add(10175, 1017, "E")
        Add(10181, 1018, "A")
        Add(10182, 1018, "B")
        Add(10183, 1018, "C")
        Add(10184, 1018, "D")
        Add(10185, 1018, "E")
        Add(10191, 1019, "A")
        Add(10192, 1019, "B")
        Add(10193, 1019, "C")
        Add(10194, 1019, "D")
        Add(10195, 1019, "E")
        ' Four-digit groups keep the same id rule, e.g. 1131 * 10 + 1 = 11311. Ids therefore stay
        ' unique only while each group has at most nine classes.
        Add(11311, 1131, "A")
        Add(11312, 1131, "B")
        Add(11313, 1131, "C")
        Add(11314, 1131, "D")
        Add(11315, 1131, "E")
        Add(11321, 1132, "A")
        Add(11322, 1132, "B")
        Add(11323, 1132, "C")
        Add(11324, 1132, "D")
        Add(11325, 1132, "E")
        Add(11331, 1133, "A")
        Add(11332, 1133, "B")
        Add(11333, 1133, "C")
        Add(11334, 1133, "D")
        Add(11335, 1133, "E")
        Add(11341, 1134, "A")
        Add(11342, 1134, "B")
        Add(11343, 1134, "C")
        Add(11344, 1134, "D")
        Add(11345, 1134, "E")
        Add(11351, 1135, "A")
        Add(11352, 1135, "B")
        Add(11353, 1135, "C")
        Add(11354, 1135, "D")
        Add(11355, 1135, "E")
        Add(11361, 1136, "A")
        Add(11362, 1136, "B")
        Add(11363, 1136, "C")
        Add(11364, 1136, "D")
        Add(11365, 1136, "E")
        Add(11371, 1137, "A")
        Add(11372, 1137, "B")
        Add(11373, 1137, "C")
        Add(11374, 1137, "D")
        Add(11375, 1137, "E")
        Add(11381, 1138, "A")
        Add(11382, 1138, "B")
        Add(11383, 1138, "C")
        Add(11384, 1138, "D")
        Add(11385, 1138, "E")
        Add(11391, 1139, "A")
        Add(11392, 1139, "B")
        Add(11393, 1139, "C")
        Add(11394, 1139, "D")
        Add(11395, 1139, "E")
        Add(11401, 1140, "A")
        Add(11402, 1140, "B")
        Add(11403, 1140, "C")
        Add(11404, 1140, "D")
        Add(11405, 1140, "E")
        Add(11411, 1141, "A")
        Add(11412, 1141, "B")
        Add(11413, 1141, "C")
        Add(11414, 1141, "D")
        Add(11415, 1141, "E")
        Add(11421, 1142, "A")
        Add(11422, 1142, "B")
        Add(11423, 1142, "C")
        Add(11424, 1142, "D")
        Add(11425, 1142, "E")
        Add(11431, 1143, "A")
        Add(11432, 1143, "B")
        Add(11433, 1143, "C")
        Add(11434, 1143, "D")
        Add(11435, 1143, "E")
        ' Group 1151 is skipped; after 1150 the next group added is 1152.
        Add(11501, 1150, "A")
        Add(11502, 1150, "B")
        Add(11503, 1150, "C")
        Add(11504, 1150, "D")
        Add(11505, 1150, "E")
        Add(11521, 1152, "A")
        Add(11522, 1152, "B")
        Add(11523, 1152, "C")
        Add(11524, 1152, "D")
        Add(11525, 1152, "E")
        Add(11531, 1153, "A")
        Add(11532, 1153, "B")
        Add(11533, 1153, "C")
        Add(11534, 1153, "D")
        Add(11535, 1153, "E")
        Add(12661, 1266, "A")
        Add(12662, 1266, "B")
        Add(12663, 1266, "C")
        Add(12664, 1266, "D")
        Add(12665, 1266, "E")
        Add(12931, 1293, "A")
        Add(12932, 1293, "B")
        Add(12933, 1293, "C")
        Add(12934, 1293, "D")
        Add(12935, 1293, "E")
        Add(13031, 1303, "A")
        Add(13032, 1303, "B")
        Add(13033, 1303, "C")
        Add(13034, 1303, "D")
        Add(13035, 1303, "E")
        ' Group 1350 uses the same limits as groups 1003 to 1005.
        Add(13501, 1350, "A", 5)
        Add(13502, 1350, "B", 10)
        Add(13503, 1350, "C", 25)
        Add(13504, 1350, "D", 50)
        Add(13505, 1350, "E", 10000)
        ' Groups 1351, 1353 and 1354 share the limits 5, 20, 50, 75, 10000.
        Add(13511, 1351, "A", 5)
        Add(13512, 1351, "B", 20)
        Add(13513, 1351, "C", 50)
        Add(13514, 1351, "D", 75)
        Add(13515, 1351, "E", 10000)
        Add(13521, 1352, "A", 2)
        Add(13522, 1352, "B", 5)
        Add(13523, 1352, "C", 10)
        Add(13524, 1352, "D", 25)
        Add(13525, 1352, "E", 10000)
        Add(13531, 1353, "A", 5)
        Add(13532, 1353, "B", 20)
        Add(13533, 1353, "C", 50)
        Add(13534, 1353, "D", 75)
        Add(13535, 1353, "E", 10000)
        Add(13541, 1354, "A", 5)
        Add(13542, 1354, "B", 20)
        Add(13543, 1354, "C", 50)
        Add(13544, 1354, "D", 75)
        Add(13545, 1354, "E", 10000)
        ' Class A here has limit 0 but HatSchwellenWerte is still True, so test HatSchwellenWerte,
        ' not Schwelle = 0, to find groups with limits.
        Add(13551, 1355, "A", 0)
        Add(13552, 1355, "B", 10)
        Add(13553, 1355, "C", 20)
        Add(13554, 1355, "D", 50)
        Add(13555, 1355, "E", 10000)
        Add(13561, 1356, "A", 5)
        Add(13562, 1356, "B", 10)
        Add(13563, 1356, "C", 25)
        Add(13564, 1356, "D", 50)
        Add(13565, 1356, "E", 10000)
        Add(13571, 1357, "A", 5)
        Add(13572, 1357, "B", 10)
        Add(13573, 1357, "C", 25)
        Add(13574, 1357, "D", 50)
        Add(13575, 1357, "E", 10000)
        Add(13581, 1358, "A", 5)
        Add(13582, 1358, "B", 10)
        Add(13583, 1358, "C", 25)
        Add(13584, 1358, "D", 50)
        Add(13585, 1358, "E", 10000)
        ' Group 1359 is the last one added, so it ends GruppenListe.
        Add(13591, 1359, "A", 1)
        Add(13592, 1359, "B", 5)
        Add(13593, 1359, "C", 20)
        Add(13594, 1359, "D", 50)
        Add(13595, 1359, "E", 10000)

    End Sub

    ''' <summary>
    ''' Both overloads add the element before registering its group, so a duplicate id throws and
    ''' the group is not recorded by that call.
    ''' </summary>
    Private Overloads Sub Add(ByVal id As Integer, kontrollId As Integer, name As String)
        ' Stores the element under its id and uses the constructor that leaves HatSchwellenWerte
        ' False.
        MapObject.Add(id, New Schadschwelle(id, kontrollId, name))
        ' Contains scans the list linearly, which keeps each group once. The scan runs once per
        ' class, so five times for each group.
        If GruppenListe.Contains(kontrollId) = False Then
            ' Appending at the end keeps groups in the order their first class was added. For
            ' example, 1001 is at index 0 and 1002 at index 1.
            GruppenListe.Add(kontrollId)
        End If
    End Sub
    ''' <summary>
    ''' Integer arguments such as 5 or 0 widen to Double, so every call with a fourth argument uses
    ''' this overload. This includes the limit 0 of class 1355 A.
    ''' </summary>
    Private Overloads Sub Add(id As Integer, kontrollId As Integer, name As String, schwelle As Double)
        MapObject.Add(id, New Schadschwelle(id, kontrollId, name, schwelle))
        If GruppenListe.Contains(kontrollId) = False Then
            GruppenListe.Add(kontrollId)
        End If
    End Sub

    ''' <summary>
    ''' One threshold class; Id is its own key and KontrollId the group it belongs to.
    ''' </summary>
    Public Class Schadschwelle
        Inherits StammdatenElement
        ''' <summary>
        ''' Each entry in the constructor has KontrollId equal to Id \ 10, e.g. 13551 \ 10 = 1355.
        ''' This class does not check or enforce that rule.
        ''' </summary>
        Public Property KontrollId As Integer
        ''' <summary>
        ''' Class E holds 10000 in each group that has limits. No value in the table is higher than
        ''' that.
        ''' </summary>
        Public Property Schwelle As Double
        Public Property HatSchwellenWerte As Boolean
        ''' <summary>
        ''' Leaves Schwelle at its default 0 and HatSchwellenWerte False.
        ''' </summary>
        Public Sub New(id As Integer, kontrollId As Integer, name As String)
            ' VB names ignore case, so the parameter id hides the inherited Id property. Without
            ' Me, the line would assign the parameter to itself and leave the property unset.
            Me.Id = id
            Me.KontrollId = kontrollId
            Me.Name = name
        End Sub
        Public Sub New(id As Integer, kontrollId As Integer, name As String, schwelle As Double)
            Me.Id = id
            Me.KontrollId = kontrollId
            Me.Name = name
            ' The value is stored as given. Nothing here checks that the limits rise from A to E
            ' or that they are not negative.
            Me.Schwelle = schwelle
            ' Set only by this constructor, so it marks classes given a limit even when that limit
            ' is 0.
            Me.HatSchwellenWerte = True
        End Sub
    End Class

End Class
End Namespace
