' The converter is taken as the designer takes it, through TypeDescriptor.GetConverter.
Public Class BorderPropertiesConverterTests
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every fact looks up its own
    ''' converter.
    ''' </summary>
    Private ReadOnly converter As TypeConverter = TypeDescriptor.GetConverter(GetType(BorderProperties))

    Private Shared Function Sample() As BorderProperties
        ' The enum members here are written as their numbers in the text, so Dot is 2, Sunken is
        ' 10 and BackwardDiagonal is 3 in the expected string.
        Return New BorderProperties(3, Color.Red, True, DashStyle.Dot, Border3DStyle.Sunken, Color.FromArgb(10, 11, 12), Color.White, LinearGradientMode.BackwardDiagonal)
    End Function

    <Fact>
    Public Sub TextSetsEachFieldInItsProperty()
        ' The fields are width, border color, gradient flag, dash style, 3D style, start color,
        ' end color and gradient mode, with enums given as numbers: 1 is Dash, 4 is RaisedInner
        ' and 2 is ForwardDiagonal.
        Dim border As BorderProperties = CType(converter.ConvertFromString("2,Red,True,1,4,#0A0B0C,White,2"), BorderProperties)

        Assert.Equal(2S, border.BorderWidth)
        Assert.Equal(Color.Red, border.BorderColor)
        Assert.True(border.BorderGradiant)
        Assert.Equal(DashStyle.Dash, border.BorderDashStyle)
        Assert.Equal(Border3DStyle.RaisedInner, border.BorderStyle)
        ' The colors are compared through ToArgb, because Color equality also compares name state,
        ' which a parsed hex color and a FromArgb color need not share.
        Assert.Equal(Color.FromArgb(10, 11, 12).ToArgb(), border.StartColor.ToArgb())
        Assert.Equal(Color.White, border.EndColor)
        Assert.Equal(LinearGradientMode.ForwardDiagonal, border.GradiantStyle)
    End Sub

    <Fact>
    Public Sub TextOfABorderParsesBackToTheSameText()
        Dim text As String = converter.ConvertToString(Sample())

        ' Named colors print by name, the unnamed start color prints as #RRGGBB and the enums
        ' print as numbers, and parsing this text and printing it again must give the same string.
        Assert.Equal("3,Red,True,2,10,#0A0B0C,White,3", text)
        Assert.Equal(text, converter.ConvertToString(converter.ConvertFromString(text)))
    End Sub

    <Fact>
    Public Sub InstanceDescriptorRebuildsTheSameBorder()
        Dim original As BorderProperties = Sample()
        Dim code As InstanceDescriptor = CType(converter.ConvertTo(original, GetType(InstanceDescriptor)), InstanceDescriptor)
        Dim rebuilt As BorderProperties = CType(code.Invoke(), BorderProperties)

        Assert.Equal(original.BorderWidth, rebuilt.BorderWidth)
        Assert.Equal(original.BorderColor, rebuilt.BorderColor)
        Assert.Equal(original.BorderGradiant, rebuilt.BorderGradiant)
        Assert.Equal(original.BorderDashStyle, rebuilt.BorderDashStyle)
        Assert.Equal(original.BorderStyle, rebuilt.BorderStyle)
        ' Here full Color equality is asserted, so the rebuilt colors must match in name state and
        ' not only in their ARGB values.
        Assert.Equal(original.StartColor, rebuilt.StartColor)
        Assert.Equal(original.EndColor, rebuilt.EndColor)
        Assert.Equal(original.GradiantStyle, rebuilt.GradiantStyle)
    End Sub

    <Fact>
    Public Sub PropertyGridSeesEightSubPropertiesAndBothConversions()
        Dim names = converter.GetProperties(Sample()).Cast(Of PropertyDescriptor)().Select(Function(p) p.Name).OrderBy(Function(n) n)

        Assert.True(converter.GetPropertiesSupported())
        ' The names are sorted first, so only the set of eight sub-properties is checked and not
        ' their order.
        Assert.Equal({"BorderColor", "BorderDashStyle", "BorderGradiant", "BorderStyle", "BorderWidth", "EndColor", "GradiantStyle", "StartColor"}, names)
        Assert.True(converter.CanConvertFrom(GetType(String)))
        Assert.True(converter.CanConvertTo(GetType(String)))
        Assert.True(converter.CanConvertTo(GetType(InstanceDescriptor)))
    End Sub

    <Fact>
    Public Sub EachSetRaisesPropertyChangedOnceEvenWhenUnchanged()
        Dim border As BorderProperties = Sample()
        Dim raised As Integer = 0
        AddHandler border.PropertyChanged, Sub() raised += 1

        For Each descriptor As PropertyDescriptor In converter.GetProperties(border)
            ' Writing back the value just read changes nothing, yet the count of 8 requires one
            ' event for each sub-property set.
            descriptor.SetValue(border, descriptor.GetValue(border))
        Next

        Assert.Equal(8, raised)
    End Sub

    <Fact>
    Public Sub BadTextThrowsArgumentExceptionAndNothingGivesNothing()
        Dim malformed = Assert.Throws(Of ArgumentException)(Function() converter.ConvertFromString("  1,Red  "))
        ' The message shows the input trimmed of its outer spaces, and two fields instead of eight
        ' are rejected.
        Assert.Equal("Invalid string for conversion - 1,Red", malformed.Message)
        ' Whitespace-only text throws, while a Nothing input gives Nothing.
        Assert.Throws(Of ArgumentException)(Function() converter.ConvertFromString("   "))
        Assert.Null(converter.ConvertFrom(Nothing))
    End Sub
End Class
