Imports System.ComponentModel.Design

Namespace AnalogClock
''' <summary>
''' Keeps the array at exactly twelve items, the only length the Symbols.Items setter accepts.
''' </summary>
Friend Class SymbolArrayEditor
    Inherits ArrayEditor

    Public Sub New()
        MyBase.New(GetType(Symbol()))
    End Sub

    ' restricts the user to remove a symbol item
    Protected Overrides Function CanRemoveInstance(ByVal value As Object) As Boolean
        ' All (12) symbol instances cannot be removed
        Return False
    End Function

    ' restricts the user to add a symbol item
    Protected Overrides Function CreateInstance(ByVal itemType As Type) As Object
        ' All (12) symbol instances cannot be created
        Throw New InvalidOperationException("Sorry you cannot Add/Remove items. The Analog Clock must have 12 symbols!")
    End Function

    ' show the items listed
    Protected Overrides Function CanSelectMultipleInstances() As Boolean
        Return True
    End Function
End Class
End Namespace
