' Shared routed commands that controls can bind to and handle by name, so one command object links
' a menu item or button to the handler found in the element tree. The first six get a name and
' Object as owner type; the rest use the parameterless constructor and set neither.
Imports System.Windows.Input

Public Class Commands

    ''' <summary>
    ''' Named commands give the name string as the command's Name and register Object as the owner
    ''' type.
    ''' </summary>
    Public Shared ItemEdit As New RoutedCommand("ItemEdit", GetType(Object))
    Public Shared ItemDelete As New RoutedCommand("ItemDelete", GetType(Object))
    Public Shared Item2Edit As New RoutedCommand("Item2Edit", GetType(Object))
    Public Shared Item2Delete As New RoutedCommand("Item2Delete", GetType(Object))
    Public Shared ItemPrint As New RoutedCommand("ItemPrint", GetType(Object))
    Public Shared ItemInfo As New RoutedCommand("ItemInfo", GetType(Object))
    ''' <summary>
    ''' From here on, commands are created without a name or owner type.
    ''' </summary>
    Public Shared SchlagVerschieben As RoutedCommand = New RoutedCommand()
    Public Shared ZeigeSpur As RoutedCommand = New RoutedCommand()
    Public Shared BuchungAuschecken As RoutedCommand = New RoutedCommand()
    Public Shared ItemSave As RoutedCommand = New RoutedCommand()
    Public Shared ZeigePdfN As RoutedCommand = New RoutedCommand()
    Public Shared ZeigePdfPK As RoutedCommand = New RoutedCommand()
    Public Shared ContexMenuEvent As RoutedCommand = New RoutedCommand()
    Public Shared ExportOptionWahl As RoutedCommand = New RoutedCommand()
    Public Shared ItemSend As RoutedCommand = New RoutedCommand()
    Public Shared Trennen As RoutedCommand = New RoutedCommand()


End Class
