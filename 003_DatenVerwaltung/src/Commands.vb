' Shared RoutedCommand instances that XAML and code-behind refer to as static fields, so a command
' source and its CommandBinding match only when both use the same field. Each instance is created
' once, when the class is first used, and no shown code replaces it.
#Region "Using"

Imports System.Windows
Imports System.Windows.Input

#End Region ' Using

#Region "RoutedCommands"

''' <summary>
''' Defines RoutedCommands for this application.
''' </summary>
Public Class Commands

#Region "Fields"

    ''' <summary>
    ''' These commands use Object as owner type. The name only labels the command; the field
    ''' instance is what routes it.
    ''' </summary>
    Public Shared ItemEdit As RoutedCommand = New RoutedCommand("ItemEdit", GetType(Object))
    Public Shared ItemDelete As RoutedCommand = New RoutedCommand("ItemDelete", GetType(Object))
    Public Shared Item2Edit As RoutedCommand = New RoutedCommand("Item2Edit", GetType(Object))
    ''' <summary>
    ''' Made with the parameterless constructor, so no name or owner type is given.
    ''' </summary>
    Public Shared Item2Delete As RoutedCommand = New RoutedCommand
    Public Shared ItemPrint As RoutedCommand = New RoutedCommand
    Public Shared ItemInfo As RoutedCommand = New RoutedCommand
    Public Shared ItemAttache As RoutedCommand = New RoutedCommand("ItemAttache", GetType(Object))
    Public Shared ItemRemove As RoutedCommand = New RoutedCommand("ItemRemove", GetType(Object))
    Public Shared ButtenClickEvent As RoutedCommand = New RoutedCommand

#End Region ' Fields

End Class

#End Region ' RoutedCommands
