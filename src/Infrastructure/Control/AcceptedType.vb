Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' The kind of input a control accepts (see <see cref="WICExtender.SetValueType">WICExtender.SetValueType</see>).
    ''' </summary>
    Public Enum AcceptedType
        ''' <summary>Any text.</summary>
        GenericString
        ''' <summary>A number: digits and one decimal point.</summary>
        Int32c
        ''' <summary>Any character.</summary>
        AllCharacters
    End Enum

End Namespace
