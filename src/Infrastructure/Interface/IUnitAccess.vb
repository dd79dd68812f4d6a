Namespace Global.TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' The rights a staff member holds on one view.
    ''' </summary>
    Public Interface IUnitAccess
        ReadOnly Property CanAdd() As Boolean
        ReadOnly Property CanEdit() As Boolean
        ReadOnly Property CanDelete() As Boolean
    End Interface

End Namespace
