Namespace Global.TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' The record navigator bar of a <see cref="BaseClass_Navigator_Form">BaseClass_Navigator_Form</see>:
    ''' a label, a combo listing the records of <see cref="BindingSource">BindingSource</see>, and the
    ''' Previous, Next, Add, Edit and Delete buttons. Its button states are recomputed on every change
    ''' of its flags, its binding source, the position or the list.
    ''' </summary>
    Public Class NavigatorControl
        Inherits UserControl

        Public lblNavigatorLeft As Label
        Public cboNavigator As ComboBox
        Public WithEvents btnPrevious As Button
        Public WithEvents btnNext As Button
        Public WithEvents btnAdd As Button
        Public WithEvents btnEdit As Button
        Public WithEvents btnDelete As Button

        Private _flow As FlowLayoutPanel
        Private WithEvents _bindingSource As BindingSource

        Private _displayMember As String = String.Empty
        Private _valueMember As String = String.Empty
        Private _addIsUsed As Boolean = True
        Private _editIsUsed As Boolean = True
        Private _deleteIsUsed As Boolean = True
        Private _addIsEnabled As Boolean
        Private _editIsEnabled As Boolean
        Private _deleteIsEnabled As Boolean
        Private _currentlyAdding As Boolean
        Private _currentlyEditing As Boolean
        Private _enableNavigation As Boolean = True

        Public Sub New()
            MyBase.New()

            Me.SuspendLayout()

            lblNavigatorLeft = New Label()
            lblNavigatorLeft.Name = "lblNavigatorLeft"
            lblNavigatorLeft.AutoSize = False
            lblNavigatorLeft.Size = New Size(80, 21)
            lblNavigatorLeft.TextAlign = ContentAlignment.MiddleRight
            lblNavigatorLeft.UseMnemonic = False
            lblNavigatorLeft.Margin = New Padding(2, 4, 2, 3)

            cboNavigator = New ComboBox()
            cboNavigator.Name = "cboNavigator"
            cboNavigator.DropDownStyle = ComboBoxStyle.DropDownList
            cboNavigator.Size = New Size(250, 21)
            cboNavigator.Margin = New Padding(2, 4, 2, 3)

            btnPrevious = NewButton("btnPrevious", "&Previous")
            btnNext = NewButton("btnNext", "&Next")
            btnAdd = NewButton("btnAdd", "A&dd")
            btnEdit = NewButton("btnEdit", "&Edit")
            btnDelete = NewButton("btnDelete", "Dele&te")

            _flow = New FlowLayoutPanel()
            _flow.Dock = DockStyle.Fill
            _flow.WrapContents = False
            _flow.Controls.AddRange(New System.Windows.Forms.Control() {lblNavigatorLeft, cboNavigator, btnPrevious, btnNext, btnAdd, btnEdit, btnDelete})

            Me.Controls.Add(_flow)
            Me.Size = New Size(800, 30)
            Me.ResumeLayout(False)

            RefreshButtons()
        End Sub

        Private Shared Function NewButton(ByVal name As String, ByVal text As String) As Button
            Dim aButton As New Button()
            aButton.Name = name
            aButton.Text = text
            ' Narrow enough that the label, a 390-wide combo and all five buttons fit in 800 pixels.
            aButton.Size = New Size(56, 23)
            aButton.Margin = New Padding(2, 3, 2, 3)
            aButton.UseVisualStyleBackColor = True
            Return aButton
        End Function

#Region " Properties "

        ''' <summary>
        ''' The form whose hooks the buttons call; set by the form that holds the navigator.
        ''' </summary>
        Friend Property OwnerForm() As BaseClass_Navigator_Form

        Public Property NavigatorLabelText() As String
            Get
                Return lblNavigatorLeft.Text
            End Get
            Set(ByVal value As String)
                lblNavigatorLeft.Text = value
            End Set
        End Property

        ''' <summary>
        ''' The property of the records shown in the combo.
        ''' </summary>
        Public Property DisplayMember() As String
            Get
                Return _displayMember
            End Get
            Set(ByVal value As String)
                _displayMember = value
                cboNavigator.DisplayMember = value
            End Set
        End Property

        Public Property ValueMember() As String
            Get
                Return _valueMember
            End Get
            Set(ByVal value As String)
                _valueMember = value
                cboNavigator.ValueMember = value
            End Set
        End Property

        ''' <summary>
        ''' The records to navigate. Setting it binds the combo to it (so the combo follows and moves
        ''' the position) and resets the navigator.
        ''' </summary>
        Public Property BindingSource() As BindingSource
            Get
                Return _bindingSource
            End Get
            Set(ByVal value As BindingSource)
                _bindingSource = value
                If Not Object.ReferenceEquals(cboNavigator.DataSource, value) Then
                    cboNavigator.DataSource = Nothing
                    cboNavigator.DisplayMember = _displayMember
                    cboNavigator.ValueMember = _valueMember
                    cboNavigator.DataSource = value
                End If
                ResetCurrent()
            End Set
        End Property

        Public Property NavigatorAddIsUsed() As Boolean
            Get
                Return _addIsUsed
            End Get
            Set(ByVal value As Boolean)
                _addIsUsed = value
                RefreshButtons()
            End Set
        End Property

        Public Property NavigatorEditIsUsed() As Boolean
            Get
                Return _editIsUsed
            End Get
            Set(ByVal value As Boolean)
                _editIsUsed = value
                RefreshButtons()
            End Set
        End Property

        Public Property NavigatorDeleteIsUsed() As Boolean
            Get
                Return _deleteIsUsed
            End Get
            Set(ByVal value As Boolean)
                _deleteIsUsed = value
                RefreshButtons()
            End Set
        End Property

        ''' <summary>
        ''' The right to add records.
        ''' </summary>
        Public Property NavigatorAddIsEnabled() As Boolean
            Get
                Return _addIsEnabled
            End Get
            Set(ByVal value As Boolean)
                _addIsEnabled = value
                RefreshButtons()
            End Set
        End Property

        Public Property NavigatorEditIsEnabled() As Boolean
            Get
                Return _editIsEnabled
            End Get
            Set(ByVal value As Boolean)
                _editIsEnabled = value
                RefreshButtons()
            End Set
        End Property

        Public Property NavigatorDeleteIsEnabled() As Boolean
            Get
                Return _deleteIsEnabled
            End Get
            Set(ByVal value As Boolean)
                _deleteIsEnabled = value
                RefreshButtons()
            End Set
        End Property

        Public Property CurrentlyAdding() As Boolean
            Get
                Return _currentlyAdding
            End Get
            Set(ByVal value As Boolean)
                _currentlyAdding = value
                RefreshButtons()
            End Set
        End Property

        Public Property CurrentlyEditing() As Boolean
            Get
                Return _currentlyEditing
            End Get
            Set(ByVal value As Boolean)
                _currentlyEditing = value
                RefreshButtons()
            End Set
        End Property

        ''' <summary>
        ''' False while the current record does not validate: Previous, Next, the combo and Add are
        ''' then disabled.
        ''' </summary>
        Public Property EnableNavigation() As Boolean
            Get
                Return _enableNavigation
            End Get
            Set(ByVal value As Boolean)
                _enableNavigation = value
                RefreshButtons()
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Ends any add or edit and turns navigation back on.
        ''' </summary>
        Public Sub ResetCurrent()
            _currentlyAdding = False
            _currentlyEditing = False
            _enableNavigation = True
            RefreshButtons()
        End Sub

        Private Sub RefreshButtons()
            Dim count As Integer = 0
            Dim position As Integer = -1
            If Not _bindingSource Is Nothing Then
                count = _bindingSource.Count
                position = _bindingSource.Position
            End If

            btnPrevious.Enabled = _enableNavigation AndAlso position > 0
            btnNext.Enabled = _enableNavigation AndAlso position >= 0 AndAlso position < count - 1
            cboNavigator.Enabled = _enableNavigation

            btnAdd.Visible = _addIsUsed
            btnAdd.Enabled = _addIsEnabled AndAlso _enableNavigation

            btnEdit.Visible = _editIsUsed
            btnEdit.Enabled = _editIsEnabled AndAlso count > 0 AndAlso Not _currentlyAdding AndAlso Not _currentlyEditing

            ' Delete stays available while navigation is off, so an invalid new record can be discarded.
            btnDelete.Visible = _deleteIsUsed
            btnDelete.Enabled = _deleteIsEnabled AndAlso count > 0
        End Sub

        Private Sub _bindingSource_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _bindingSource.PositionChanged
            RefreshButtons()
        End Sub

        Private Sub _bindingSource_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles _bindingSource.ListChanged
            ' Mono's combo can lose its selection when it rebuilds its items after a removal.
            Dim position As Integer = _bindingSource.Position
            If Object.ReferenceEquals(cboNavigator.DataSource, _bindingSource) AndAlso _
               position >= 0 AndAlso position < cboNavigator.Items.Count AndAlso cboNavigator.SelectedIndex <> position Then
                cboNavigator.SelectedIndex = position
            End If
            ' .NET reports a change of the current record as CurrentItemChanged; Mono's binding
            ' source does so only inside an IEditableObject edit, so it is raised here under Mono.
            If e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged AndAlso e.NewIndex = position AndAlso _
               Not Type.GetType("Mono.Runtime") Is Nothing Then
                OnCurrentItemChangedMethod.Invoke(_bindingSource, New Object() {System.EventArgs.Empty})
            End If
            RefreshButtons()
        End Sub

        Private Shared ReadOnly OnCurrentItemChangedMethod As System.Reflection.MethodInfo = _
            GetType(BindingSource).GetMethod("OnCurrentItemChanged", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        Private Shared ReadOnly OnCurrentChangedMethod As System.Reflection.MethodInfo = _
            GetType(CurrencyManager).GetMethod("OnCurrentChanged", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        ''' <summary>
        ''' Moves focus to the form's focus sink while the position is still on the current record,
        ''' so a bound control being edited validates into that record. Under Mono the bound controls
        ''' show the new record only after the view's CurrentItemChanged handlers ran, and a focus
        ''' change made there would write the old text into the new record.
        ''' </summary>
        Private Shared Sub ValidateCurrent(ByVal form As BaseClass_Navigator_Form)
            If form.txtFocus.CanFocus Then
                form.txtFocus.Focus()
            End If
        End Sub

#Region " Buttons "

        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
            If _bindingSource Is Nothing Then
                Return
            End If
            Dim form As BaseClass_Navigator_Form = Me.OwnerForm
            ValidateCurrent(form)

            ' Set before AddNew so the view's position handlers see the add in progress.
            Me.CurrentlyAdding = True
            form.NavigatorSetEnableValidate(True)

            ' The view's AddingNew handler supplies the new object (and may focus a bound box).
            Dim item As Object = _bindingSource.AddNew()
            ValidateCurrent(form)

            ' Mono's AddNew leaves the position where it was (.NET's moves it), so move it here.
            Dim index As Integer = _bindingSource.IndexOf(item)
            If index >= 0 Then
                _bindingSource.Position = index
            End If
            ' Mono's currency manager reports no current change when the first record arrives in
            ' an empty list, so a child binding source would keep its empty placeholder list.
            If _bindingSource.Count = 1 AndAlso Not Type.GetType("Mono.Runtime") Is Nothing Then
                OnCurrentChangedMethod.Invoke(_bindingSource.CurrencyManager, New Object() {System.EventArgs.Empty})
            End If

            form.NavigatorMakeReadOnly(False)
            RefreshButtons()
        End Sub

        Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
            Dim form As BaseClass_Navigator_Form = Me.OwnerForm

            Me.CurrentlyEditing = True
            form.NavigatorSetEnableValidate(True)
            form.NavigatorMakeReadOnly(False)
            form.NavigatorEditItemClick()
            RefreshButtons()
        End Sub

        Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
            Dim form As BaseClass_Navigator_Form = Me.OwnerForm

            ValidateCurrent(form)

            ' The view confirms and removes the record itself.
            If form.NavigatorDeleteItem() Then
                ResetCurrent()
                form.NavigatorMakeReadOnly(True)
                form.NavigatorSetEnableValidate(False)
            End If
            RefreshButtons()
        End Sub

        Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
            Dim form As BaseClass_Navigator_Form = Me.OwnerForm

            ValidateCurrent(form)

            ' The hook runs first so the view can mark the coming position change as a navigator move.
            form.NavigatorMovePreviousItemClick()
            If Not _bindingSource Is Nothing Then
                _bindingSource.MovePrevious()
            End If
            RefreshButtons()
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
            Dim form As BaseClass_Navigator_Form = Me.OwnerForm

            ValidateCurrent(form)
            form.NavigatorMoveNextItemClick()
            If Not _bindingSource Is Nothing Then
                _bindingSource.MoveNext()
            End If
            RefreshButtons()
        End Sub

#End Region

    End Class

End Namespace
