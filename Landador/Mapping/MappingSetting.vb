Imports System.Windows.Forms
Namespace Mapping
''' <summary>
''' Holds the window geometry, window state, splitter positions and grid column widths of a mapping
''' window.
''' </summary>
Public Class MappingSetting

    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property State() As FormWindowState = FormWindowState.Normal
    Public Property SplitPosition As Integer
    Public Property LeftSplitPosition As Integer = -1
    Public Property RightSplitPosition As Integer = -1
    ''' <summary>
    ''' The two column-width lists are read-only properties with initializers, so the list instances
    ''' stay fixed and callers change only their contents.
    ''' </summary>
    Public ReadOnly Property LeftGrdColumnsWidth() As New List(Of Integer)()
    Public ReadOnly Property RightGrdColumnsWidth() As New List(Of Integer)()
End Class
End Namespace
