Imports System.ComponentModel.Design

Namespace AnalogClock
''' <summary>
''' Keeps a marker array at its length, the only one the BigMarkers and SmallMarkers Items setters
''' accept.
''' </summary>
Friend Class MarkerArrayEditor
    Inherits ArrayEditor

    Public Sub New()
        MyBase.New(GetType(Marker()))
    End Sub

    ' restricts the user to remove a marker item
    Protected Overrides Function CanRemoveInstance(ByVal value As Object) As Boolean
        Return False
    End Function

    ' restricts the user to add a marker item
    Protected Overrides Function CreateInstance(ByVal itemType As Type) As Object
        Throw New InvalidOperationException("Sorry you cannot Add/Remove items. The Analog Clock must have 12 big and 60 small markers!")
    End Function

    ' show the items listed
    Protected Overrides Function CanSelectMultipleInstances() As Boolean
        Return True
    End Function
End Class
End Namespace
