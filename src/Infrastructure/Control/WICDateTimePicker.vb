Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' The product's date picker. Views bind a date to <see cref="DateOnly">DateOnly</see>.
    ''' </summary>
    Public Class WICDateTimePicker
        Inherits DateTimePicker

        Public Enum BindTypes
            DateOnly
        End Enum

        Public Enum DateTypes
            Regular
        End Enum

        Private _readOnly As Boolean

        ''' <summary>
        ''' Raised when the picked date changes, so a Binding on DateOnly pushes it to the data source.
        ''' </summary>
        Public Event DateOnlyChanged As EventHandler

        Public Sub New()
            MyBase.New()
            Me.Format = DateTimePickerFormat.Custom
        End Sub

        Public Property BindType() As BindTypes

        Public Property CanBeNull() As Boolean

        Public Property DateAsSaved() As DateTimeOffset

        Public Property NullableDateAsSaved() As DateTimeOffset?

        Public Property DateType() As DateTypes

        Public Property IncompleteDate() As Boolean

        Public Property Offset() As DateTimeOffset

        Public Property SuppressValidation() As Boolean

        Public Property UseTime() As Boolean

        Public Property UseUTC() As Boolean

        Public Property UsingShortDate() As Boolean

        ''' <summary>
        ''' A read-only picker is disabled.
        ''' </summary>
        Public Property [ReadOnly]() As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                Me.Enabled = Not value
            End Set
        End Property

        ''' <summary>
        ''' The bindable date: the date part of Value. A date outside MinDate..MaxDate is clamped.
        ''' </summary>
        Public Property DateOnly() As Date
            Get
                Return Me.Value.Date
            End Get
            Set(ByVal value As Date)
                Dim aDate As Date = value.Date
                If aDate < Me.MinDate Then
                    aDate = Me.MinDate
                ElseIf aDate > Me.MaxDate Then
                    aDate = Me.MaxDate
                End If
                Me.Value = aDate
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(ByVal eventargs As System.EventArgs)
            MyBase.OnValueChanged(eventargs)
            RaiseEvent DateOnlyChanged(Me, System.EventArgs.Empty)
        End Sub

    End Class

End Namespace
