Imports System.ComponentModel
Imports System.Globalization

Namespace AnalogClock
''' <summary>
''' Shows a Single fraction as a percentage and reads it back, e.g. 0.82 as "82%". The "%" sign may
''' be left out when typing.
''' </summary>
Public Class PercentageConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            If culture Is Nothing Then culture = CultureInfo.CurrentCulture
            Dim text As String = CStr(value).Trim().TrimEnd("%"c).TrimEnd()
            Return CSng(Double.Parse(text, NumberStyles.Float, culture) / 100)
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is Nothing Then
            Throw New ArgumentNullException("destinationType")
        End If
        If TypeOf value Is Single AndAlso destinationType Is GetType(String) Then
            If culture Is Nothing Then culture = CultureInfo.CurrentCulture
            ' Rounded to two decimals, so the Single 0.82 shows as "82%" and not "81.99999928%".
            Return Math.Round(CDbl(CSng(value)) * 100, 2).ToString(culture) & "%"
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
End Namespace
