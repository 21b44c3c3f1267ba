Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Reflection

Namespace AnalogClock

  ''' <summary>
  ''' This structure contains information describing what options should be used for drawing elements.
  ''' </summary>
  <Serializable()>
  <DebuggerNonUserCode()>
  <TypeConverter(GetType(DrawingObjectConverter))>
  Public Structure DrawingObject
#Region " FIELDS "
    Private _drawObject As DrawObject
    Private _penWidth As Single
#End Region

#Region " PROPERTIES "
    ''' <summary>
    ''' Indicates the drawing object (Pen or Brush) for the element.
    ''' </summary>
    <Description("Indicates the drawing object (Pen or Brush) for the element."),
     DefaultValue(GetType(DrawObject), "Brush")>
    Public Property DrawObject As DrawObject
      Get
        Return Me._drawObject
      End Get
      Set(ByVal value As DrawObject)
        ' Only named DrawObject members are accepted; a cast number outside the enum throws
        ' InvalidEnumArgumentException rather than being stored.
        If ([Enum].IsDefined(GetType(DrawObject), value)) Then
          If (Me._drawObject <> value) Then
            Me._drawObject = value
          End If
        Else : Throw New InvalidEnumArgumentException("value", value, GetType(DrawObject))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the drawing pen's width for the element.
    ''' </summary>
    <Description("Indicates the drawing pen's width for the element."),
     DefaultValue(1.0F)>
    Public Property PenWidth As Single
      Get
        Return Me._penWidth
      End Get
      Set(ByVal value As Single)
        If (Me._penWidth <> value) Then
          Me._penWidth = value
        End If
      End Set
    End Property
#End Region

    ''' <summary>
    ''' Pen width defaults to 1 when only the drawing object is given.
    ''' </summary>
    Public Sub New(ByVal drawObject As DrawObject)
      Me.New(drawObject, 1.0F)
    End Sub

    ''' <summary>
    ''' Stores both values as given, without the enum check the DrawObject setter applies. The
    ''' converter's designer code calls this two-argument constructor.
    ''' </summary>
    Public Sub New(ByVal drawObject As DrawObject,
                   ByVal penWidth As Single)
      Me._drawObject = drawObject
      Me._penWidth = penWidth
    End Sub

#Region " METHODS "
    ''' <summary>
    ''' Gets a value indicating whether this instance and a specified object are equal.
    ''' </summary>
    ''' <param name="obj">The object to compare</param>
    ''' <returns>True if equal, False if not equal.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' Anything that is not a DrawingObject, including Nothing, compares unequal.
      If (TypeOf (obj) Is DrawingObject) Then
        Dim o As DrawingObject = CType(obj, DrawingObject)
        Return ((o._drawObject = Me._drawObject) And _
                (o._penWidth = Me._penWidth))
      End If
      Return False
    End Function

    ''' <summary>
    ''' Returns a hash code for this instance.
    ''' </summary>
    ''' <returns>Returns a hash code for this instance.</returns>
    Public Overrides Function GetHashCode() As Integer
      ' Both fields feed the hash, as in Equals, so equal instances give equal hash codes.
      Return ((CInt(Me._drawObject) << 25) Or (CInt(Me._drawObject) >> 7) Xor Me._penWidth.GetHashCode())
    End Function

    ''' <summary>
    ''' Compares two instances of the DrawingObject.
    ''' </summary>
    ''' <param name="obj1">An instance to compare.</param>
    ''' <param name="obj2">An another instance to compare.</param>
    ''' <returns>Returns True if the objects are not the same.</returns>
    Public Shared Operator <>(ByVal obj1 As DrawingObject, _
                               ByVal obj2 As DrawingObject) As Boolean
      ' Both operators defer to Equals, so the drawing object and the pen width both take part.
      Return Not obj1.Equals(obj2)
    End Operator

    ''' <summary>
    ''' Compares two instances of the DrawingObject.
    ''' </summary>
    ''' <param name="obj1">An instance to compare.</param>
    ''' <param name="obj2">An another instance to compare.</param>
    ''' <returns>Returns True if the objects are the same.</returns>
    Public Shared Operator =(ByVal obj1 As DrawingObject, _
                              ByVal obj2 As DrawingObject) As Boolean
      Return obj1.Equals(obj2)
    End Operator
#End Region

  End Structure

  ''' <summary>
  ''' Lets the property grid show a DrawingObject as text and expand its two properties. It rebuilds
  ''' the value from edits and lets the designer emit constructor code.
  ''' </summary>
  <DebuggerNonUserCode()>
  Public Class DrawingObjectConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, _
                                           ByVal destinationType As Type) As Boolean
      ' Supporting InstanceDescriptor makes the designer write the value as a call to
      ' New(DrawObject, Single).
      If (destinationType Is GetType(InstanceDescriptor)) Then Return True
      Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, _
                                        ByVal culture As CultureInfo, _
                                        ByVal value As Object, _
                                        ByVal destinationType As Type) As Object
      If (destinationType Is Nothing) Then Throw New ArgumentNullException("destinationType")

      If (TypeOf (value) Is DrawingObject) Then
        If (destinationType Is GetType(String)) Then
          Dim obj As DrawingObject = CType(value, DrawingObject)
          If (culture Is Nothing) Then culture = CultureInfo.CurrentCulture
          ' The separator follows the culture; with a ";" list separator the two parts are joined
          ' by "; ".
          Dim sep As String = culture.TextInfo.ListSeparator & " "
          Dim dw As TypeConverter = TypeDescriptor.GetConverter(GetType(DrawObject))
          Dim sgc As TypeConverter = TypeDescriptor.GetConverter(GetType(Single))
          Dim str(1) As String
          str(0) = dw.ConvertToString(context, culture, obj.DrawObject)
          str(1) = sgc.ConvertToString(context, culture, obj.PenWidth)

          ' For Brush the width is left out of the text; Hand.Paint reads PenWidth only when
          ' drawing with a pen.
          If (obj.DrawObject = DrawObject.Brush) Then
            Return str(0)
          Else : Return String.Join(sep, str)
          End If
        End If

        If (destinationType Is GetType(InstanceDescriptor)) Then
          Dim obj As DrawingObject = CType(value, DrawingObject)
          Dim ctor As ConstructorInfo = GetType(DrawingObject).GetConstructor(New Type() {GetType(DrawObject), GetType(Single)})
          ' If the (DrawObject, Single) constructor is not found, the request falls through to the
          ' base converter.
          If (Not ctor Is Nothing) Then Return New InstanceDescriptor(ctor, New Object() {obj.DrawObject, obj.PenWidth})
        End If
      End If

      Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, _
                                             ByVal propertyValues As IDictionary) As Object
      If (propertyValues Is Nothing) Then Throw New ArgumentNullException("propertyValues")
      ' Keys must match the property names exactly, as listed by GetProperties.
      Dim dw As Object = propertyValues("DrawObject")
      Dim pw As Object = propertyValues("PenWidth")

      ' Or does not short-circuit, but TypeOf on Nothing is False, so a missing entry still
      ' reaches the throw.
      If (dw Is Nothing Or pw Is Nothing Or _
          Not TypeOf (dw) Is DrawObject Or _
          Not TypeOf (pw) Is Single) Then _
        Throw New ArgumentException("Invalid property value entry.")

      Return New DrawingObject(CType(dw, DrawObject), CType(pw, Single))
    End Function

    ''' <summary>
    ''' True makes the grid build a new structure through CreateInstance after each sub-property
    ''' edit.
    ''' </summary>
    Public Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
      Return True
    End Function

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, _
                                            ByVal value As Object, _
                                            ByVal attributes() As Attribute) As PropertyDescriptorCollection
      ' A fixed order keeps DrawObject listed before PenWidth whatever sort the grid applies.
      Return TypeDescriptor.GetProperties(GetType(DrawingObject), attributes).Sort(New String() {"DrawObject", "PenWidth"})
    End Function

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
      Return True
    End Function

  End Class
End Namespace
