' Does the Windows Forms designer's part for BorderProperties: parses a border text with its
' converter, edits sub-properties as the property grid does and shows the generated code.
Module Program
    ''' <summary>
    ''' Returns 2 when no border text is given, 1 when the text or an edit is rejected, and 0 after
    ''' printing the sub-properties, the text and the generated constructor call.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.WriteLine("usage: Example ""1,Red,False,0,4,#0A0B0C,White,0"" [Name=Value ...]")
            Return 2
        End If

        Dim converter As TypeConverter = TypeDescriptor.GetConverter(GetType(BorderProperties))
        Dim border As BorderProperties
        Try
            ' Malformed text throws ArgumentException, which the tests confirm, so it is reported
            ' here and the program exits with 1.
            border = CType(converter.ConvertFromString(args(0)), BorderProperties)
        Catch e As ArgumentException
            Console.WriteLine(e.Message)
            Return 1
        End Try
        ' The tests show that each sub-property set raises this event once, even when the value
        ' does not change.
        AddHandler border.PropertyChanged, Sub() Console.WriteLine("PropertyChanged raised")

        Dim properties As PropertyDescriptorCollection = converter.GetProperties(border)
        For Each edit As String In args.Skip(1)
            ' The limit of 2 keeps any later '=' in the value, so "A=B=C" gives the name "A" and
            ' the value "B=C".
            Dim parts() As String = edit.Split(New Char() {"="c}, 2)
            Dim descriptor As PropertyDescriptor = properties(parts(0))
            ' The lookup gives Nothing for an unknown name, and parts has one element when the
            ' edit has no '='.
            If descriptor Is Nothing OrElse parts.Length < 2 Then
                Console.WriteLine("not an edit of a sub-property: " & edit)
                Return 1
            End If
            Console.WriteLine("edit " & edit)
            ' The value text is parsed by that sub-property's own converter, so "BorderColor=Blue"
            ' goes through the Color converter.
            descriptor.SetValue(border, descriptor.Converter.ConvertFromString(parts(1)))
        Next

        For Each descriptor As PropertyDescriptor In properties
            Console.WriteLine(descriptor.Name & " = " & descriptor.Converter.ConvertToString(descriptor.GetValue(border)))
        Next
        Console.WriteLine("text: " & converter.ConvertToString(border))

        ' The Arguments of the InstanceDescriptor are the constructor arguments the designer
        ' writes into code, and invoking it checks that they rebuild the same text.
        Dim code As InstanceDescriptor = CType(converter.ConvertTo(border, GetType(InstanceDescriptor)), InstanceDescriptor)
        Console.WriteLine("code: New BorderProperties(" & String.Join(", ", code.Arguments.Cast(Of Object)()) & ")")
        Console.WriteLine("rebuilt: " & converter.ConvertToString(code.Invoke()))
        Return 0
    End Function
End Module
