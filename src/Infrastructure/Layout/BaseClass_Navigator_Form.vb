Namespace Global.TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' Base of the views that page through records with a <see cref="NavigatorControl">NavigatorControl</see>
    ''' docked under the header. The navigator calls the Friend Navigator* methods below, which run
    ''' the Protected hooks that derived views override.
    ''' </summary>
    Public Class BaseClass_Navigator_Form
        Inherits BaseClass_Form

        ''' <summary>
        ''' The record navigator bar under the header.
        ''' </summary>
        Protected Friend WithEvents baseNavigatorUserControl As NavigatorControl

        ''' <summary>
        ''' True while an add or edit is in progress and the current record must be validated.
        ''' </summary>
        Protected _enableValidate As Boolean

        Public Sub New()
            MyBase.New()

            Me.SuspendLayout()
            baseNavigatorUserControl = New NavigatorControl()
            baseNavigatorUserControl.Name = "baseNavigatorUserControl"
            baseNavigatorUserControl.Dock = DockStyle.Top
            baseNavigatorUserControl.OwnerForm = Me
            Me.Controls.Add(baseNavigatorUserControl)
            ' Index 0 docks last, so the bar sits under the header.
            Me.Controls.SetChildIndex(baseNavigatorUserControl, 0)
            Me.ResumeLayout(False)
        End Sub

        Protected ReadOnly Property NavigatorControl() As NavigatorControl
            Get
                Return baseNavigatorUserControl
            End Get
        End Property

        ''' <summary>
        ''' Applies the rights the derived view put in _canAdd, _canEdit and _canDelete to the
        ''' navigator. Under Mono OnShown may come before OnLoad, so nothing here depends on data.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
            baseNavigatorUserControl.NavigatorAddIsEnabled = _canAdd
            baseNavigatorUserControl.NavigatorEditIsEnabled = _canEdit
            baseNavigatorUserControl.NavigatorDeleteIsEnabled = _canDelete
            MyBase.OnShown(e)
        End Sub

#Region " Hooks for derived views "

        ''' <summary>
        ''' Deletes the current record after confirming. Returns True when it was removed; the base
        ''' deletes nothing and returns False.
        ''' </summary>
        Protected Overridable Function DeleteItem() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Runs after the navigator switched the view to editing. The base does nothing.
        ''' </summary>
        Protected Overridable Sub OnEditItemClick()
        End Sub

        ''' <summary>
        ''' Runs before the navigator moves to the next record. The base does nothing.
        ''' </summary>
        Protected Overridable Sub OnMoveNextItemClick()
        End Sub

        ''' <summary>
        ''' Runs before the navigator moves to the previous record. The base does nothing.
        ''' </summary>
        Protected Overridable Sub OnMovePreviousItemClick()
        End Sub

        ''' <summary>
        ''' Called by the derived view when the user picked another record in the combo: puts the
        ''' view back to read-only.
        ''' </summary>
        Protected Overridable Sub OnCboNavigatorSelectedIndexChanged()
            _enableValidate = False
            MakeReadOnly(True)
        End Sub

#End Region

#Region " Called by the navigator "

        Friend Sub NavigatorSetEnableValidate(ByVal value As Boolean)
            _enableValidate = value
        End Sub

        Friend Sub NavigatorMakeReadOnly(ByVal value As Boolean)
            MakeReadOnly(value)
        End Sub

        Friend Function NavigatorDeleteItem() As Boolean
            Return DeleteItem()
        End Function

        Friend Sub NavigatorEditItemClick()
            OnEditItemClick()
        End Sub

        Friend Sub NavigatorMoveNextItemClick()
            OnMoveNextItemClick()
        End Sub

        Friend Sub NavigatorMovePreviousItemClick()
            OnMovePreviousItemClick()
        End Sub

#End Region

    End Class

End Namespace
