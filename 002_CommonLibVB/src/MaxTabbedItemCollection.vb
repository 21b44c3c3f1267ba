Imports System.Collections.ObjectModel

''' <summary>
''' The items of a MaxTabbedPanelBase. Adding, removing or clearing items makes the owner lay the
''' whole bar out again; assigning through the indexer does not (SwapItems does that itself).
''' </summary>
Public Class MaxTabbedItemCollection
    Inherits Collection(Of MaxTabbedItem)

    Private ReadOnly _owner As MaxTabbedPanelBase

    Public Sub New(owner As MaxTabbedPanelBase)
        _owner = owner
    End Sub

    Public Overloads Function IndexOf(p_key As String) As Integer
        For i As Integer = 0 To Count - 1
            If Items(i).Key = p_key Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes the first match only. An unknown key is ignored.
    ''' </summary>
    Public Overloads Sub Remove(p_key As String)
        Dim i As Integer = IndexOf(p_key)
        If i <> -1 Then Me.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Duplicate keys are dropped without error, and the first item with a key wins.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As MaxTabbedItem)
        If IndexOf(item.Key) <> -1 Then Return
        item.Owner = _owner
        MyBase.InsertItem(index, item)
        _owner.OnItemChanged(Nothing)
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        MyBase.RemoveItem(index)
        _owner.OnItemChanged(Nothing)
    End Sub

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        _owner.OnItemChanged(Nothing)
    End Sub

End Class
