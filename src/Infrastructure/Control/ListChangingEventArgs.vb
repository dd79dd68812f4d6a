Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' Raised by <see cref="SelectionList">SelectionList</see> before it moves items; set Cancel to
    ''' keep the lists unchanged.
    ''' </summary>
    Public Class ListChangingEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class

End Namespace
