' Lets the forms designer and property grid handle Symbol values. A symbol can be turned into an
' InstanceDescriptor that calls Symbol's twelve-argument constructor with all its current values,
' or into a short display string. Every other conversion goes to ExpandableObjectConverter, which
' lets the grid expand a symbol's properties.
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Reflection

Namespace AnalogClock
Friend Class SymbolConverter
    Inherits ExpandableObjectConverter

    Public Sub New()
    End Sub
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

        ' Reporting InstanceDescriptor support is what lets designer code serialization write a
        ' constructor call for each symbol.
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

        If destinationType Is Nothing Then
            Throw New ArgumentNullException("destinationType")
        End If

        If TypeOf value Is Symbol AndAlso destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Dim symbolItem As Symbol = CType(value, Symbol)
            Dim _instanceDescriptor As System.ComponentModel.Design.Serialization.InstanceDescriptor = Nothing
            ' Types and values must line up one-for-one with the constructor's parameters. If the
            ' signature changes, GetConstructor returns Nothing and the request falls through to
            ' the base converter.
            Dim ci As System.Reflection.ConstructorInfo = GetType(Symbol).GetConstructor(New System.Type() {GetType(Single), GetType(String), GetType(Font), GetType(Color), GetType(Point),
                                                                                                             GetType(Integer), GetType(Boolean), GetType(Boolean), GetType(SymbolStyle), GetType(Single), GetType(Single), GetType(TextRenderingHint)})
            If ci IsNot Nothing Then
                ' True marks the descriptor complete, so the constructor call alone recreates the
                ' symbol without further property assignments.
                _instanceDescriptor = New InstanceDescriptor(ci, New Object() {symbolItem.Angle, symbolItem.Text, symbolItem.Font, symbolItem.Color, symbolItem.Offset,
                                                                               symbolItem.Index, symbolItem.Visible, symbolItem.Upright, symbolItem.Style, symbolItem.ClockRadius, symbolItem.RelativeRadius, symbolItem.Rendering}, True)
            End If
            If _instanceDescriptor IsNot Nothing Then
                Return _instanceDescriptor
            End If
        ElseIf TypeOf value Is Symbol AndAlso destinationType Is GetType(String) Then
            Dim symbolItem As Symbol = CType(value, Symbol)
            ' For example, a Classic symbol at index 0 displays as "Symbol: {XII}".
            Return "Symbol: {" + symbolItem.Text + "}"

        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
End Namespace
