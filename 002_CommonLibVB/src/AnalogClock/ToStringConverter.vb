Imports System.ComponentModel
Imports System.Globalization

Namespace AnalogClock
''' <summary>
''' Type converter that gives the clock's marker, symbol, hand and center objects short summary
''' text, while inheriting the expandable sub-property behaviour of ExpandableObjectConverter.
''' </summary>
Public Class ToStringConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' The base converter is never consulted here, so the context argument has no effect on the
    ''' answer.
    ''' </summary>
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

        ' Only conversion to string is offered. All other destination types report False.
        If destinationType Is GetType(String) Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        ' A null destination type fails at once rather than reaching the type checks or the base
        ' call.
        If destinationType Is Nothing Then
            Throw New ArgumentNullException("destinationType")
        End If
        ' A string request for a value of none of these types, or a Nothing value, falls through
        ' to the base call below.
        If destinationType Is GetType(String) Then
            ' Collections show their item count. For example, Symbols shows "{12}".
            If TypeOf value Is BigMarkers Then
                Dim bm = CType(value, BigMarkers)
                ' An Items array with no entries gives "{0}".
                Return "{" & bm.Items.Length & "}"
            ElseIf TypeOf value Is SmallMarkers Then
                Dim sm = CType(value, SmallMarkers)
                Return "{" & sm.Items.Length & "}"
            ElseIf TypeOf value Is Symbols Then
                Dim sym = CType(value, Symbols)
                Return "{" & sym.Items.Length & "}"
            ElseIf TypeOf value Is Hand Then
                Dim clockHand = CType(value, Hand)
                ' Unlike the collections, a hand is summarised by its Style text in braces rather
                ' than a count.
                Return "{" + clockHand.Style.ToString + "}"
            ElseIf TypeOf value Is Center Then
                Dim _center = CType(value, Center)
                ' The center uses its PivotalPoint's own text with no added braces.
                Return _center.PivotalPoint.ToString
            End If
        End If
        ' Values of other types use the base conversion.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
End Namespace
