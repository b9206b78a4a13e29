Imports System.Windows.Input

''' <summary>
''' Befehle der Oberflächen, gebunden in XAML über x:Static
''' </summary>
Public Class MyCommands
    ''' <summary>
    ''' Each command takes its field name via NameOf and MyCommands as owner type, so renaming a
    ''' field also renames the command. A RoutedCommand only routes through the element tree, and
    ''' the work is done by whichever CommandBinding handles it.
    ''' </summary>
    Public Shared ReadOnly editItem As New RoutedCommand(NameOf(editItem), GetType(MyCommands))
    Public Shared ReadOnly deleteItem As New RoutedCommand(NameOf(deleteItem), GetType(MyCommands))
    Public Shared ReadOnly linkItem As New RoutedCommand(NameOf(linkItem), GetType(MyCommands))
    Public Shared ReadOnly multiWahl As New RoutedCommand(NameOf(multiWahl), GetType(MyCommands))
    Public Shared ReadOnly DeleteZUO As New RoutedCommand(NameOf(DeleteZUO), GetType(MyCommands))
    Public Shared ReadOnly SpurTrennen As New RoutedCommand(NameOf(SpurTrennen), GetType(MyCommands))
    Public Shared ReadOnly ContexMenuEvent As New RoutedCommand(NameOf(ContexMenuEvent), GetType(MyCommands))
    Public Shared ReadOnly sendCommand As New RoutedCommand(NameOf(sendCommand), GetType(MyCommands))
End Class
