Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' Two list boxes side by side, the available items on the left and the selected items on the
    ''' right, with Add and Remove buttons between them. Add moves the selected available items to
    ''' <see cref="ToDataSource">ToDataSource</see>; Remove takes the selected items out of it.
    ''' </summary>
    Public Class SelectionList
        Inherits UserControl

        ''' <summary>
        ''' Pixel sizes used by OnLayout. Changing any of them moves all four child controls.
        ''' </summary>
        Private Const ButtonWidth As Integer = 90
        Private Const ButtonHeight As Integer = 25
        Private Const Gap As Integer = 6

        ''' <summary>
        ''' Public so that callers and the ItemsAdding and ItemsRemoving handlers can read
        ''' SelectedItems and set DisplayMember and ValueMember directly.
        ''' </summary>
        Public fromSelectionListListBox As ListBox
        Public toSelectionListListBox As ListBox
        Public WithEvents btnAdd As Button
        Public WithEvents btnRemove As Button

        ''' <summary>
        ''' Backing field for Readonly. The setter also enables or disables both buttons.
        ''' </summary>
        Private _readonly As Boolean

        ''' <summary>
        ''' Raised before Add changes the lists; the handler reads fromSelectionListListBox.SelectedItems.
        ''' </summary>
        Public Event ItemsAdding As EventHandler(Of ListChangingEventArgs)

        ''' <summary>
        ''' Raised before Remove changes the lists; the handler reads toSelectionListListBox.SelectedItems.
        ''' </summary>
        Public Event ItemsRemoving As EventHandler(Of ListChangingEventArgs)

        ''' <summary>
        ''' Creates the four child controls but gives them no positions; OnLayout places them
        ''' whenever layout runs, including on every resize.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.SuspendLayout()

            fromSelectionListListBox = New ListBox()
            fromSelectionListListBox.Name = "fromSelectionListListBox"
            fromSelectionListListBox.IntegralHeight = False

            toSelectionListListBox = New ListBox()
            toSelectionListListBox.Name = "toSelectionListListBox"
            toSelectionListListBox.IntegralHeight = False

            btnAdd = New Button()
            btnAdd.Name = "btnAdd"
            btnAdd.Text = "&Add"
            btnAdd.UseVisualStyleBackColor = True

            btnRemove = New Button()
            btnRemove.Name = "btnRemove"
            btnRemove.Text = "&Remove"
            btnRemove.UseVisualStyleBackColor = True

            Me.Controls.AddRange(New System.Windows.Forms.Control() {fromSelectionListListBox, btnAdd, btnRemove, toSelectionListListBox})
            Me.Size = New Size(500, 300)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Puts the lists left and right, each half of the room beside the buttons.
        ''' </summary>
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            ' At the default 500x300: listWidth is (500-90-24)\2 = 193 and listHeight is 288. The
            ' buttons start at x = 205, Add at y = 122 and Remove at y = 153. The right list
            ' starts at x = 301 and ends at 494, leaving a 6 px margin.
            MyBase.OnLayout(e)
            Dim area As Rectangle = Me.ClientRectangle
            ' Math.Max keeps the width at 0 instead of negative when the control is narrower than
            ' 114 px, the button plus four gaps.
            Dim listWidth As Integer = Math.Max(0, (area.Width - ButtonWidth - 4 * Gap) \ 2)
            Dim listHeight As Integer = Math.Max(0, area.Height - 2 * Gap)
            Dim buttonLeft As Integer = 2 * Gap + listWidth
            ' Centres the pair of buttons: Add ends half a gap above the middle (147 at height
            ' 300) and Remove starts half a gap below it (153). On short controls, Math.Max stops
            ' Add from rising above the top gap.
            Dim buttonTop As Integer = Math.Max(Gap, area.Height \ 2 - ButtonHeight - Gap \ 2)

            fromSelectionListListBox.SetBounds(Gap, Gap, listWidth, listHeight)
            btnAdd.SetBounds(buttonLeft, buttonTop, ButtonWidth, ButtonHeight)
            btnRemove.SetBounds(buttonLeft, buttonTop + ButtonHeight + Gap, ButtonWidth, ButtonHeight)
            toSelectionListListBox.SetBounds(buttonLeft + ButtonWidth + Gap, Gap, listWidth, listHeight)
        End Sub

#Region " Properties "

        Public Property CheckBoxed() As Boolean

        Public Property CheckBoxValueMember() As String

        ''' <summary>
        ''' The available items: the data source of fromSelectionListListBox.
        ''' </summary>
        Public Property FromDataSource() As Object
            Get
                Return fromSelectionListListBox.DataSource
            End Get
            Set(ByVal value As Object)
                fromSelectionListListBox.DataSource = value
            End Set
        End Property

        Public Property FromDisplayMember() As String

        Public Property FromValueMember() As String

        ''' <summary>
        ''' The selected items: the data source of toSelectionListListBox. The caller sets the list
        ''' box's DisplayMember and ValueMember.
        ''' </summary>
        Public Property ToDataSource() As Object
            Get
                Return toSelectionListListBox.DataSource
            End Get
            Set(ByVal value As Object)
                toSelectionListListBox.DataSource = value
            End Set
        End Property

        Public Property ToDisplayMember() As String

        Public Property toValueMember() As String

        ''' <summary>
        ''' When False, added items leave the available list.
        ''' </summary>
        Public Property ShowAdded() As Boolean

        ''' <summary>
        ''' A read-only list disables Add and Remove.
        ''' </summary>
        Public Property [Readonly]() As Boolean
            Get
                Return _readonly
            End Get
            Set(ByVal value As Boolean)
                ' Only the buttons are disabled. Both list boxes stay enabled, so items can still
                ' be selected.
                _readonly = value
                btnAdd.Enabled = Not value
                btnRemove.Enabled = Not value
            End Set
        End Property

        Public Property Text4AddButton() As String
            Get
                Return btnAdd.Text
            End Get
            Set(ByVal value As String)
                btnAdd.Text = value
            End Set
        End Property

        Public Property Text4RemoveButton() As String
            Get
                Return btnRemove.Text
            End Get
            Set(ByVal value As String)
                btnRemove.Text = value
            End Set
        End Property

        Public Property Image4AddButton() As Image
            Get
                Return btnAdd.Image
            End Get
            Set(ByVal value As Image)
                btnAdd.Image = value
            End Set
        End Property

        Public Property Image4RemoveButton() As Image
            Get
                Return btnRemove.Image
            End Get
            Set(ByVal value As Image)
                btnRemove.Image = value
            End Set
        End Property

        Public Property ImageAlign4AddButton() As ContentAlignment
            Get
                Return btnAdd.ImageAlign
            End Get
            Set(ByVal value As ContentAlignment)
                btnAdd.ImageAlign = value
            End Set
        End Property

        Public Property ImageAlign4RemoveButton() As ContentAlignment
            Get
                Return btnRemove.ImageAlign
            End Get
            Set(ByVal value As ContentAlignment)
                btnRemove.ImageAlign = value
            End Set
        End Property

        Public Property ImageList4AddButton() As ImageList
            Get
                Return btnAdd.ImageList
            End Get
            Set(ByVal value As ImageList)
                btnAdd.ImageList = value
            End Set
        End Property

        Public Property ImageList4RemoveButton() As ImageList
            Get
                Return btnRemove.ImageList
            End Get
            Set(ByVal value As ImageList)
                btnRemove.ImageList = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Copies the selection, raises ItemsAdding, then adds the items. With nothing selected,
        ''' the array has length 0, so the event is still raised but the loop does nothing.
        ''' </summary>
        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
            ' The selection is copied before any list changes.
            Dim selected(fromSelectionListListBox.SelectedItems.Count - 1) As Object
            ' Without the copy, removing items from the available list during the loop would
            ' change the SelectedItems collection being walked.
            fromSelectionListListBox.SelectedItems.CopyTo(selected, 0)

            Dim args As New ListChangingEventArgs()
            RaiseEvent ItemsAdding(Me, args)
            ' A handler that sets Cancel stops the Add before either list is touched.
            If args.Cancel Then Return

            ' Only an IList can be changed, so a ToDataSource that is not an IList makes Add do
            ' nothing. A non-IList FromDataSource only means the items stay in the available list.
            Dim toList As IList = TryCast(Me.ToDataSource, IList)
            If toList Is Nothing Then Return
            Dim fromList As IList = TryCast(Me.FromDataSource, IList)

            For Each item As Object In selected
                ' The Contains check keeps duplicates out of the selected list. An item that is
                ' already there is not added again, but it can still leave the available list.
                If Not toList.Contains(item) Then
                    toList.Add(item)
                End If
                ' ShowAdded defaults to False, so by default an added item moves out of the
                ' available list instead of being copied.
                If Not Me.ShowAdded AndAlso Not fromList Is Nothing AndAlso fromList.Contains(item) Then
                    fromList.Remove(item)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Remove only takes items out of the selected list and does not put them back into the
        ''' available list. With ShowAdded False, a removed item then appears in neither list until
        ''' the caller restores it.
        ''' </summary>
        Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
            ' The selection is copied before any list changes.
            Dim selected(toSelectionListListBox.SelectedItems.Count - 1) As Object
            toSelectionListListBox.SelectedItems.CopyTo(selected, 0)

            Dim args As New ListChangingEventArgs()
            RaiseEvent ItemsRemoving(Me, args)
            If args.Cancel Then Return

            Dim toList As IList = TryCast(Me.ToDataSource, IList)
            If toList Is Nothing Then Return

            For Each item As Object In selected
                toList.Remove(item)
            Next
        End Sub

    End Class

End Namespace
