Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' The product's combo box.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        Private _readOnly As Boolean

        Public Property AllowNull() As Boolean

        Public Property MyActiveList() As Object

        Public Property MyList() As Object

        Public Property Type() As AcceptedType

        ''' <summary>
        ''' A read-only combo is disabled.
        ''' </summary>
        Public Property [ReadOnly]() As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                ' Setting ReadOnly True also sets Enabled False, so the combo is greyed out.
                ' Setting Enabled directly afterwards does not change _readOnly.
                _readOnly = value
                Me.Enabled = Not value
            End Set
        End Property

    End Class

End Namespace
