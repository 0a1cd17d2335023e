' Defines enums for shape, shadow-corner and border-style choices, and a BorderProperties holder
' whose eight settings describe how a border is drawn, including an optional linear gradient
' between two colors. Every property setter stores its value and then raises a parameterless
' PropertyChanged event, so listeners learn that something changed but not what.
' BorderPropertiesConverter lets the Windows Forms designer show the holder as an expandable
' property, edit it as one comma-separated string, and write it into code as a call to the
' eight-argument constructor. The text form, the constructor's parameters and the converter's type
' list all share one order: width, border color, gradient flag, dash style, 3D style, start color,
' end color, gradient mode.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization

Public Enum Shapes
    Rectangle
    RoundedRectangle
    Pentagon
    Octagon
    Circle
    Hexagon
    Triangle
End Enum

Public Enum Shadowpositions
    TopLeft
    TopRight
    BottomRight
    BottomLeft
End Enum

Public Enum BorderStyles
    None
    FixedSingle
    Fixed3D
    Sunken
End Enum

''' <summary>
''' The TypeConverter attribute ties the class to BorderPropertiesConverter, which the designer
''' consults for string editing and code generation.
''' </summary>
<TypeConverter(GetType(BorderPropertiesConverter))> _
Public Class BorderProperties
    ''' <summary>
    ''' The event uses this delegate, so it carries no sender or arguments.
    ''' </summary>
    Delegate Sub PropertyChangedEventHandler()

    Public Event PropertyChanged As PropertyChangedEventHandler

    Dim __StartColor As Color
    Dim __EndColor As Color
    Dim __GradiantStyle As Drawing2D.LinearGradientMode
    Dim __BorderColor As Color
    Dim __BorderWidth As Short
    Dim __BorderStyle As Border3DStyle
    Dim __BorderDashStyle As DashStyle
    Dim __BorderGradiant As Boolean


    ''' <summary>
    ''' Only GradiantStyle has a DefaultValue; 0 is LinearGradientMode.Horizontal.
    ''' NotifyParentProperty makes the property grid refresh the parent property when this
    ''' sub-property changes.
    ''' </summary>
    <DefaultValue(0), Browsable(True), Description("Select the gradiant style for border"), NotifyParentProperty(True)> Public Property GradiantStyle() As Drawing2D.LinearGradientMode
        Get
            Return __GradiantStyle
        End Get

        Set(ByVal Value As Drawing2D.LinearGradientMode)
            __GradiantStyle = Value
            ' Raised after the store so handlers read the new value, and raised even when the
            ' value did not change.
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), Description("Select the end color for border gradiant"), NotifyParentProperty(True)> Public Property EndColor() As Color
        Get
            Return __EndColor
        End Get

        Set(ByVal Value As Color)
            __EndColor = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), Description("Select the starting color for border gradiant"), NotifyParentProperty(True)> Public Property StartColor() As Color
        Get
            Return __StartColor
        End Get

        Set(ByVal Value As Color)
            __StartColor = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), Description("Select the border color"), NotifyParentProperty(True)> Public Property BorderColor() As Color
        Get
            Return __BorderColor
        End Get

        Set(ByVal Value As Color)
            __BorderColor = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any Short, negatives included, and the text form is parsed back with
    ''' CShort.
    ''' </summary>
    <Browsable(True), Description("Select the starting color for border gradiant"), NotifyParentProperty(True)> Public Property BorderWidth() As Short
        Get
            Return __BorderWidth
        End Get

        Set(ByVal Value As Short)
            __BorderWidth = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

    <Browsable(True), Description("Select the starting color for border gradiant"), NotifyParentProperty(True)> Public Property BorderStyle() As Border3DStyle
        Get
            Return __BorderStyle
        End Get

        Set(ByVal Value As Border3DStyle)
            __BorderStyle = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property


    <Browsable(True), Description("Select the Border dash style"), NotifyParentProperty(True)> Public Property BorderDashStyle() As DashStyle
        Get
            Return __BorderDashStyle
        End Get

        Set(ByVal Value As DashStyle)
            __BorderDashStyle = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property


    ''' <summary>
    ''' This is the only constructor, so every instance is built with all eight values. Fields are
    ''' assigned directly, so no PropertyChanged fires here. Its parameter order must match the
    ''' converter's Param array, or GetConstructor there returns Nothing.
    ''' </summary>
    Sub New(ByVal Border_Width As Short, ByVal Border_Color As Color, ByVal Border_Gradiant As Boolean, ByVal Border_DashStyle As DashStyle, ByVal Border_Style As Border3DStyle, ByVal Start_Color As Color, ByVal End_Color As Color, ByVal Gradiant_Style As Drawing2D.LinearGradientMode)
        __StartColor = Start_Color
        __EndColor = End_Color
        __GradiantStyle = Gradiant_Style
        __BorderColor = Border_Color
        __BorderDashStyle = Border_DashStyle
        __BorderGradiant = Border_Gradiant
        __BorderStyle = Border_Style
        __BorderWidth = Border_Width
    End Sub

    <Browsable(True), Description("Set true to draw gradiant border"), NotifyParentProperty(True)> Public Property BorderGradiant() As Boolean
        Get
            Return __BorderGradiant
        End Get

        Set(ByVal Value As Boolean)
            __BorderGradiant = Value
            RaiseEvent PropertyChanged()
        End Set
    End Property

End Class

' TypeConverters are used at design-time to format the native
' object into string that can be used to give you a code behind

Friend Class BorderPropertiesConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' Reporting String lets the property grid accept typed text and pass it to ConvertFrom.
    ''' </summary>
    Overloads Overrides Function CanConvertFrom( _
    ByVal context As ITypeDescriptorContext, _
   ByVal sourceType As Type) As Boolean

        ' We only know how to convert from a string
        If sourceType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    ''' <summary>
    ''' InstanceDescriptor support is what lets the designer emit a constructor call in generated
    ''' code.
    ''' </summary>
    Overloads Overrides Function CanConvertTo( _
    ByVal context As ITypeDescriptorContext, _
   ByVal destinationType As Type) As Boolean

        ' We only know how to convert to an InstanceDescriptor or a string
        If destinationType Is GetType(InstanceDescriptor) Or _
        destinationType Is GetType(String) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Overloads Overrides Function ConvertFrom( _
    ByVal context As ITypeDescriptorContext, _
   ByVal culture As System.Globalization.CultureInfo, _
   ByVal value As Object) As Object

        ' Declared outside the Try so the Catch can put the text in its message.
        Dim val As String = Nothing

        Try
            ' A non-string value makes CType throw, which the Catch turns into ArgumentException;
            ' a Nothing value falls through to the final Return Nothing.
            val = CType(value, String)

            If Not (val Is Nothing) Then
                val = val.Trim()

                ' A whitespace-only string trims to empty and goes to the base converter; any
                ' exception it raises also leaves as ArgumentException.
                If val.Length > 0 Then

                    ' get the current culture information. 

                    If (culture Is Nothing) Then
                        culture = CultureInfo.CurrentCulture
                    End If

                    ' break the incoming string into the component parts. 
                    ' expected string will be: 
                    'BorderThickness,#BorderColor,bordargradiant,Borderdash_Style,BorderStyle,#startColor,#endColor,Gradiant_Style)

                    Dim arrstring() As String = val.Split(","c)

                    ' Now, with all of the components, parse and create the 
                    ' actual instance object of type BorderProperties. 
                    Dim borderWidth As Short = CShort(arrstring(0))
                    ' For "2,#FF0000,False,0,4,#000000,#FFFFFF,1" the parts give width 2, a red
                    ' border, gradient off, DashStyle 0 (Solid), Border3DStyle value 4, black
                    ' start, white end and LinearGradientMode 1 (Vertical). Fewer than eight parts
                    ' throw an index error, reported as ArgumentException; parts past the eighth
                    ' are ignored.
                    Dim borderColor As Color = ColorTranslator.FromHtml(arrstring(1))
                    Dim borderGradiant As Boolean = CBool(arrstring(2))
                    ' The integer is converted to the enum without a range check, so a number that
                    ' matches no member is kept as is.
                    Dim borderDashStyle As DashStyle = CInt(arrstring(3))
                    Dim borderStyle As Border3DStyle = CInt(arrstring(4))
                    ' Index 5 is the start colour and index 6 the end colour.
                    Dim startColor As Color = ColorTranslator.FromHtml(arrstring(5))
                    Dim endColor As Color = ColorTranslator.FromHtml(arrstring(6))
                    Dim gradiantStyle As LinearGradientMode = CInt(arrstring(7))


                    ' Built through the constructor, so no PropertyChanged is raised for the new
                    ' instance.
                    Return New BorderProperties(borderWidth, borderColor, borderGradiant, borderDashStyle, borderStyle, startColor, endColor, gradiantStyle)
                Else

                    Return MyBase.ConvertFrom(context, culture, value)

                End If
            End If
        Catch e As Exception
            ' The caught exception is not attached as an inner exception; only the offending text
            ' is reported.
            Throw New ArgumentException _
        ("Invalid string for conversion - " & val)
        End Try

        ' Reached only when value was Nothing.
        Return Nothing

    End Function

    Overloads Overrides Function ConvertTo( _
     ByVal context As ITypeDescriptorContext, _
    ByVal culture As System.Globalization.CultureInfo, _
   ByVal value As Object, _
  ByVal destinationType As System.Type) As Object

        Try

            ' A value that is not a BorderProperties makes CType throw; the Catch below handles
            ' it.
            Dim Objval As BorderProperties = CType(value, BorderProperties)

            If destinationType Is GetType(InstanceDescriptor) Then
                ' Param(7) holds eight types, indexes 0 to 7, which must match the constructor's
                ' parameter types exactly and in order.
                Dim Param(7) As Type

                Param(0) = GetType(Short)
                Param(1) = GetType(Color)
                Param(2) = GetType(Boolean)
                Param(3) = GetType(DashStyle)
                Param(4) = GetType(Border3DStyle)
                Param(5) = GetType(Color)
                Param(6) = GetType(Color)
                Param(7) = GetType(LinearGradientMode)

                Dim info As System.Reflection.ConstructorInfo = _
                GetType(BorderProperties).GetConstructor(Param)
                Dim [Const](7) As Object
                ' The values follow the same order as Param, so the generated constructor call
                ' recreates this instance.
                [Const](0) = Objval.BorderWidth
                [Const](1) = Objval.BorderColor
                [Const](2) = Objval.BorderGradiant
                [Const](3) = Objval.BorderDashStyle
                [Const](4) = Objval.BorderStyle
                [Const](5) = Objval.StartColor
                [Const](6) = Objval.EndColor
                [Const](7) = Objval.GradiantStyle
                Return New InstanceDescriptor(info, [Const])

            ElseIf destinationType Is GetType(String) Then

                If (culture Is Nothing) Then
                    culture = CultureInfo.CurrentCulture
                End If

                ' The fields are joined in the order ConvertFrom reads them back by index.
                ' ColorTranslator.ToHtml writes known colors by name and others as #RRGGBB without
                ' alpha, and FromHtml accepts both, so a translucent color comes back opaque.
                Return Join(New String() {CStr(Objval.BorderWidth), ColorTranslator.ToHtml(Objval.BorderColor), CStr(Objval.BorderGradiant), CStr(Objval.BorderDashStyle), CStr(Objval.BorderStyle), ColorTranslator.ToHtml(Objval.StartColor), ColorTranslator.ToHtml(Objval.EndColor), CStr(Objval.GradiantStyle)}, ",")

            End If

            Return MyBase.ConvertTo(context, culture, value, _
            destinationType)

        Catch ex As Exception
            ' The exception text is shown in a message box first; the ArgumentException thrown
            ' afterwards has no message of its own.
            MsgBox(ex.ToString)
            Throw New ArgumentException()

        End Try

    End Function
End Class
