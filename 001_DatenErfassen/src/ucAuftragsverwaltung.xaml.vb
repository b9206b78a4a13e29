' Routes the item commands of the order list to the vmAuftrag DataContext. Each handler sets the
' clicked order from the command parameter, then runs the matching view-model action.
Imports Datenmodel.Buchen

Public Class ucAuftragsverwaltung

    Private Sub OnItemEdit(sender As Object, args As Input.ExecutedRoutedEventArgs)
        ' DataContext must be a vmAuftrag. AktuellerAuftrag is set before the call so that the
        ' action sees the order passed as the command parameter.
        Dim V = TryCast(DataContext, vmAuftrag)
        V.AktuellerAuftrag = args.Parameter
        V.OnItemEdit()

    End Sub


    Private Sub OnItemDelete(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim V = TryCast(DataContext, vmAuftrag)
        V.AktuellerAuftrag = args.Parameter
        V.OnItemDelete()

    End Sub
    Private Sub OnItemPrint(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim V = TryCast(DataContext, vmAuftrag)
        V.AktuellerAuftrag = args.Parameter
        V.OnItemPrint()
    End Sub
    Private Sub OnItemSend(sender As Object, args As Input.ExecutedRoutedEventArgs)
        Dim V = TryCast(DataContext, vmAuftrag)
        V.AktuellerAuftrag = args.Parameter
        V.OnItemSend()
    End Sub
End Class
