Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.FMViewModule.Constants

<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Public Class FoodRuleView
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Navigator_Form
    Implements IFoodRuleView

    ''' <summary>
    ''' Constructs a <see cref="FoodRuleView">FoodRuleView</see> object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'This call is used to turn the window's intrinsic close behavior on and off
        Me.TopLevel = False

        'Causes the first part of subcategory to show default.
        cboSubcategory.DisplayStyleForCurrentCellOnly = True

        'Provides the add and delete functionality to the AddRowButton property of the grid.
        grdFoods.AddRowButton = btnAddRow
        grdFoods.RemoveRowButton = btnRemoveRow

    End Sub

    ''' <summary>
    ''' The <see cref="FoodRuleViewPresenter">FoodRuleViewPresenter</see> for this view.
    ''' </summary>
    ''' <remarks></remarks>
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As FoodRuleViewPresenter
        Set(ByVal value As FoodRuleViewPresenter)
            ' The presenter gets a reference back to this view when it is injected.
            _presenter = value
            _presenter.View = Me
        End Set
    End Property
    Private _presenter As FoodRuleViewPresenter = Nothing

    Friend ReadOnly Property CurrentFoodRule() As cFoodRule Implements IFoodRuleView.CurrentFoodRule
        Get
            Dim foodRule As cFoodRule = Nothing
            If Not Me.bsFoodRule Is Nothing AndAlso Not Me.bsFoodRule.Current Is Nothing Then
                foodRule = DirectCast(Me.bsFoodRule.Current, cFoodRule)
            End If
            Return foodRule
        End Get
    End Property

    Friend ReadOnly Property CurrentFoodRuleProd() As cFoodRuleProd Implements IFoodRuleView.CurrentFoodRuleProd
        Get
            Dim foodRuleProduct As cFoodRuleProd = Nothing
            If Not Me.bsProduct Is Nothing AndAlso Not Me.bsProduct.Current Is Nothing Then
                foodRuleProduct = DirectCast(Me.bsProduct.Current, cFoodRuleProd)
            End If
            Return foodRuleProduct
        End Get
    End Property

    Private Enum GridColumn
        FoodItem
        NutritionalEquiv
    End Enum

    Private _bDataBound As Boolean = False
    Private _bReadOnly As Boolean = True
    Private _recPosition As Integer
    Private _moveEvent As Boolean = False
#Region " Window Overrides "

    ''' <summary>
    ''' Handles setup for the corresponding event.
    ''' </summary>
    ''' <param name="e">An <see cref="EventArgs">EventArgs</see> object that contains the event data.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The view starts read-only before the presenter loads data.
        Me.FormatInitialView()
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
        Me.grdFoods.SetGridStyle()
    End Sub

    ''' <summary>
    ''' Sets up permissions when form is shown.
    ''' </summary>
    ''' <param name="e">An <see cref="EventArgs">EventArgs</see> object that contains the event data.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' Without an access result, add, edit and delete are all denied.
        Dim result As IUnitAccess = _presenter.SetSecurity(Me.ViewName)

        If Not result Is Nothing Then
            _canAdd = result.CanAdd
            _canEdit = result.CanEdit
            _canDelete = result.CanDelete
        Else
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If

        If Not _canEdit Then
            Me.grdFoods.ReadOnly = True
        End If

        ' The starting position is captured so the first CurrentItemChanged is not taken as a
        ' move.
        _recPosition = bsFoodRule.Position
        MyBase.OnShown(e)
    End Sub

#End Region

    ''' <summary>
    ''' Take the data in the <see cref="FoodRuleViewPresenter">FoodRuleViewPresenter</see>
    ''' and bind it to the form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BindData() Implements IFoodRuleView.BindData

        ' Clearing _bDataBound mutes CurrentItemChanged and EditingControlShowing while the
        ' sources are rebound.
        _bDataBound = False
        bsFoodRule.DataSource = _presenter.SortedFoodRules
        bsProduct.DataSource = bsFoodRule
        ' Mono drops the designer's DataMember, which it checks against the Type data source.
        bsProduct.DataMember = "cFoodRuleProdList"

        Me.baseNavigatorUserControl.DisplayMember = "Name"
        Me.baseNavigatorUserControl.ValueMember = "ID"
        Me.baseNavigatorUserControl.BindingSource = bsFoodRule

        If bsFoodRule.Count > 0 Then
            If _presenter.FoodRuleGuid <> System.Guid.Empty Then
                For i As Integer = 0 To bsFoodRule.Count - 1
                    ' The rule remembered by GUID is reselected after a rebind. If it is absent,
                    ' the position stays where the binding source put it.
                    If DirectCast(bsFoodRule.Item(i), cFoodRule).ID = _presenter.FoodRuleGuid Then
                        bsFoodRule.Position = i
                        ' Syncing _recPosition keeps CurrentItemChanged from treating this as a
                        ' user move.
                        _recPosition = bsFoodRule.Position
                        Exit For
                    End If
                Next
            End If
        End If

        With cboSubcategory
            .ValueMember = "ID"
            .DisplayMember = "DisplayName"
            ' Cells show no drop-down button until they become current, where
            ' EditingControlShowing turns it on.
            .DisplayStyle = Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing
            .DataSource = _presenter.SortedSubCategories
        End With

        Me.grdFoods.DataSource = Me.bsProduct

        _bDataBound = True

    End Sub

    'Handles resource disposal in the case of the view being closed.
    Private Sub PrepareToClose() Implements IFoodRuleView.PrepareToClose

        'Removes events set up on the bing sources so that the objects can be GC'd and the events
        '  do not fire (caused garbage in the grid) when the screen is destroyed.
        'Removes all rows from the grid for items that are being deleted.
        'These two bindings actions can cause rows to be deleted and the UI to look badly
        '  done while the view is being destroyed.
        If Not Me.bsProduct Is Nothing Then
            ' Assigning Nothing to a WithEvents field also unhooks its Handles methods. The
            ' handlers' null checks then skip their work while the view is torn down.
            Me.bsProduct.RaiseListChangedEvents = False
            Me.bsProduct = Nothing
        End If
        If Not Me.bsFoodRule Is Nothing Then
            Me.bsFoodRule.RaiseListChangedEvents = False
            Me.bsFoodRule = Nothing
        End If
    End Sub

    Protected Overrides Sub MakeReadOnly(ByVal value As Boolean) Implements IFoodRuleView.MakeReadOnly

        Me.txtRuleName.ReadOnly = value
        Me.txtRuleName.TabStop = Not value
        Me.extBase.SetRequired(Me.lblRuleName, Not value)

        Me.txtMaxFullMonthlyAllowance.ReadOnly = value
        Me.txtMaxFullMonthlyAllowance.TabStop = Not value
        Me.extBase.SetRequired(Me.lblMaxFullMonthlyAllowance, Not value)

        Me.txtMaxOneThirdMonthlyAllowance.ReadOnly = value
        Me.txtMaxOneThirdMonthlyAllowance.TabStop = Not value

        Me.txtMaxTwoThirdsMonthlyAllowance.ReadOnly = value
        Me.txtMaxTwoThirdsMonthlyAllowance.TabStop = Not value

        Me.dtmEffectiveDate.ReadOnly = value
        Me.dtmEffectiveDate.TabStop = Not value
        Me.extBase.SetRequired(Me.lblEffectiveDate, Not value)

        Me.dtmEndDate.ReadOnly = value
        Me.dtmEndDate.TabStop = Not value
        Me.extBase.SetRequired(Me.lblEndDate, Not value)

        grdFoods.ReadOnly = value
        grdFoods.TabStop = Not value
        ' The filter stays usable only while read-only, because changing it rebinds the whole list
        ' through BindData.
        grpInclude.Enabled = value
        grpInclude.TabStop = value
        btnAddRow.Enabled = Not value
        btnRemoveRow.Enabled = Not value
        btnCalculateSize.Enabled = Not value

        ' Remove Row is enabled only when the current rule has products.
        If value = False Then
            If Not CurrentFoodRule Is Nothing AndAlso CurrentFoodRule.cFoodRuleProdList.Count > 0 Then
                btnRemoveRow.Enabled = True
            Else
                btnRemoveRow.Enabled = False
            End If

            ' Copy needs add permission, an active edit, and no outstanding errors.
            btnCopy.Enabled = _canAdd AndAlso Me.NavigatorControl.CurrentlyEditing AndAlso Not _presenter.DoErrorsExist()
        Else

            ' -1 means no grid row is in edit, which btnAddRow_Click tests for.
            Me.grdFoods.RowEditing = -1
            btnCopy.Enabled = False
        End If

        _bReadOnly = value

    End Sub

    Public Sub SetFocus() Implements IFoodRuleView.SetFocus
        txtFocus.Focus()
    End Sub

    Private Sub PrepareToSave() Implements IFoodRuleView.PrepareToSave

        'Windows Forms bug in a different part of the grid creates a data error
        '  leading to a hunk of code that is not accessible to be run in the end of the grid
        '  commit process.
        'Problem code is in the DataGridView.Rows.InsertInternal Method.  The error
        '  keeps private variables from being properly updated.
        Me.grdFoods.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Method handling the AddingNew event of the bsControl  BindingSource object.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">An <see cref="System.ComponentModel.AddingNewEventArgs">AddingNewEventArgs</see> object that contains the event data.</param>
    ''' <remarks></remarks>
    Private Sub bsFoodRule_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsFoodRule.AddingNew

        ' The new rule is added to the presenter's list; the binding source holds it only after
        ' this event, so its GUID is taken from the rule itself below.
        e.NewObject = _presenter.CreateFoodRule

        Dim foodRule As cFoodRule = DirectCast(e.NewObject, cFoodRule)
        _presenter.Data.cFoodRuleList.Add(foodRule)
        bsFoodRule.MoveLast()

        Me.NavigatorControl.EnableNavigation = _presenter.ValidateFoodRule(foodRule, Nothing, True)

        'Needs to track GUID as the record may be placed somewhee in the list beyond the visible region so UI can't be found
        'Guid is stored because it is the one item that will stay the same throughout the persistance process.
        _presenter.FoodRuleGuid = foodRule.ID

        'Places focus in the rule name text
        txtRuleName.Focus()

    End Sub

    Private Sub bsFoodRule_CurrentItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bsFoodRule.CurrentItemChanged

        If _bDataBound Then
            If Not Me.NavigatorControl.CurrentlyAdding AndAlso _
               Not Me.NavigatorControl.CurrentlyEditing Then
                ' Outside add or edit, the uniqueness flag is reset so a result from another
                ' record does not carry over.
                _presenter.IsFoodRuleNameUnique = True
            End If

            If _enableValidate AndAlso Not _bReadOnly AndAlso Not CurrentFoodRule Is Nothing Then
                Dim isValidWithoutCheckDuplicateState As Boolean
                ' While the grid row is invalid, the current product is validated along with the
                ' rule.
                If Me.grdFoods.RowValid Then
                    isValidWithoutCheckDuplicateState = _presenter.ValidateFoodRule(CurrentFoodRule, Nothing, True)
                Else
                    isValidWithoutCheckDuplicateState = _presenter.ValidateFoodRule(CurrentFoodRule, CurrentFoodRuleProd, True)
                End If

                'The presenter does not actually save the record, it holds it for when the commit process happens.
                'The presenter method below lets you validate it without actually touching it, so you can let the
                '  user go search for the records that need to be deleted
                NavigatorControl.EnableNavigation = isValidWithoutCheckDuplicateState
            End If

            ' A position change that did not come from next/previous and not while adding resets
            ' the navigator and detail data. _moveEvent covers one move only and is then cleared.
            If _recPosition <> bsFoodRule.Position Then
                If Not _moveEvent AndAlso Not Me.NavigatorControl.CurrentlyAdding Then
                    Me.NavigatorControl.ResetCurrent() 'Reset the navigator
                    Me.OnCboNavigatorSelectedIndexChanged() 'Reset the grid and detail data
                End If
                SetFocus()
                _moveEvent = False
            End If
            _recPosition = bsFoodRule.Position
        End If
    End Sub

    Private Sub OnListChangedFood(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bsProduct.ListChanged

        If e.ListChangedType = ComponentModel.ListChangedType.ItemChanged Then
            Me.grdFoods.RowValid = _presenter.ValidateFoodRule(CurrentFoodRule, CurrentFoodRuleProd, True)

            'Need another verification on can save flag
            '  If a grid row is clean, it is "valid" but the current detail record may not be.
            Dim isValidIfEdit As Boolean = _presenter.ValidateFoodRule(CurrentFoodRule, Nothing, False)
            ' Navigation is allowed only when both the rule and the current grid row validate.
            Me.NavigatorControl.EnableNavigation = isValidIfEdit AndAlso Me.grdFoods.RowValid
        End If

    End Sub

    ''' <summary>
    ''' This is fired when the data source of the grid is set.
    ''' </summary>
    ''' <param name="sender">Ignored.</param>
    ''' <param name="e">Ignored.</param>
    ''' <remarks></remarks>
    Private Sub grdFoods_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFoods.DataSourceChanged
        If Not Me.bsProduct Is Nothing Then
            If Me.bsProduct.Count = 0 Then
                btnRemoveRow.Enabled = False
            Else
                btnRemoveRow.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is fired when a row is removed.
    ''' </summary>
    ''' <param name="sender">Ignored.</param>
    ''' <param name="e">Ignored.</param>
    ''' <remarks></remarks>
    Private Sub grdFoods_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles grdFoods.RowsRemoved
        If Not Me.bsProduct Is Nothing Then
            If Me.bsProduct.Count <= 0 Then
                'This procedure is not affected by the flag because the delete state has allready been set,
                '  so the new button state is consistent with the database value.
                btnRemoveRow.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' This sets up advanced control properties for the user entry parts of the grid.
    ''' </summary>
    ''' <param name="sender">Ignored.</param>
    ''' <param name="e">Ignored.</param>
    ''' <remarks></remarks>
    Private Sub OnEditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFoods.EditingControlShowing

        If _bDataBound Then
            Dim isValidWithoutCheckDuplicateState As Boolean
            isValidWithoutCheckDuplicateState = _presenter.ValidateFoodRule(CurrentFoodRule, CurrentFoodRuleProd, True)
            'Clean/Dirty logic must be handled in the grid to keep from creating the next sub record when no 
            '  changes made in the current subrecord.
            Me.grdFoods.RowValid = isValidWithoutCheckDuplicateState
            Me.NavigatorControl.EnableNavigation = isValidWithoutCheckDuplicateState

        End If

        If TypeOf Me.grdFoods.EditingControl Is TextBox Then
            ' GridColumn values must follow the designer's column order: subcategory first,
            ' coefficient second.
            If Me.grdFoods.CurrentCell.ColumnIndex = GridColumn.NutritionalEquiv Then
                ' Coefficients take Int32c input with an integer part of at most 4 digits.
                Me.extBase.SetValueType(DirectCast(Me.grdFoods.EditingControl, TextBox), AcceptedType.Int32c)
                Me.extBase.SetIntegerLength(DirectCast(Me.grdFoods.EditingControl, TextBox), 4)
            Else
                Me.extBase.SetValueType(DirectCast(Me.grdFoods.EditingControl, TextBox), AcceptedType.GenericString)
            End If
        End If

        If TypeOf Me.grdFoods.EditingControl Is ComboBox Then
            Dim aComboBox As ComboBox = DirectCast(Me.grdFoods.EditingControl, ComboBox)
            If Me.grdFoods.CurrentCell.ColumnIndex = GridColumn.FoodItem Then
                Dim subCategory As cProductCategory = DirectCast(aComboBox.SelectedItem, cProductCategory)
                ' The editor lists only active subcategories, while the column's source holds all
                ' of them, so rows with an inactive subcategory still display.
                aComboBox.DataSource = _presenter.ActiveSortedSubCategories
                ' An inactive or missing current value is swapped for the first active entry, which
                ' is what gets committed if the edit is kept.
                If Not subCategory Is Nothing AndAlso subCategory.Status = "A" Then
                    aComboBox.SelectedItem = subCategory
                Else
                    aComboBox.SelectedIndex = 0
                End If
            End If
        End If

        If Me.grdFoods.CurrentCellAddress.X = Me.cboSubcategory.Index Then
            Dim subCategoryCell As DataGridViewComboBoxCell = DirectCast(Me.grdFoods(Me.grdFoods.CurrentCellAddress.X, Me.grdFoods.CurrentCellAddress.Y), DataGridViewComboBoxCell)
            If Not subCategoryCell Is Nothing Then
                subCategoryCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles adding a new food row to the grid.
    ''' </summary>
    ''' <param name="sender">Gets ignored.</param>
    ''' <param name="e">Gets ignored.</param>
    ''' <remarks></remarks>
    Private Sub btnAddRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddRow.Click

        Me.SetFocus()

        ' A new row is refused while the row being edited fails validation. With no row in edit,
        ' RowValid is forced true.
        If Me.grdFoods.RowEditing > -1 AndAlso Not Me.grdFoods.CurrentEditItem(Of cFoodRuleProd)() Is Nothing Then
            Me.grdFoods.RowValid = _presenter.ValidateFoodRule(CurrentFoodRule, Me.grdFoods.CurrentEditItem(Of cFoodRuleProd)(), True)
        Else
            Me.grdFoods.RowValid = True
        End If

        If Me.grdFoods.RowValid Then
            bsProduct.AddNew()
            ' Editing starts in the subcategory column of the new row.
            Me.grdFoods.CurrentCell = Me.grdFoods(0, Me.grdFoods.CurrentCell.RowIndex)
            Me.grdFoods.BeginEdit(True)
        End If
    End Sub

#Region "Grid Methods"

    Private Sub OnAddingNewFood(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bsProduct.AddingNew
        ' New products are tied to the current rule's ID, so a rule must be selected.
        e.NewObject = _presenter.CreateFoodRuleProd(Me.CurrentFoodRule.ID)
    End Sub

    ''' <summary>
    ''' This handles the button to remove a row from the grid.  The data page will
    ''' cascade the delete to the grid rows.
    ''' </summary>
    ''' <param name="sender">Gets ignored.</param>
    ''' <param name="e">Gets ignored.</param>
    ''' <remarks></remarks>
    Private Sub btnRemoveRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveRow.Click
        If _presenter.ConfirmDeletion("Product", False, False) Then
            If Not Me.CurrentFoodRuleProd Is Nothing Then

                Dim foodRuleProd As cFoodRuleProd = Me.CurrentFoodRuleProd

                ' The product is recorded as deleted before leaving the binding source. Unlike
                ' DeleteItem, new products are recorded too.
                CurrentFoodRule.cFoodRuleProdDeletedList.Add(foodRuleProd)

                bsProduct.Remove(foodRuleProd)

                'When a row is deleted, the next row automatically becomes the current row.  This creates a problem
                '  when the next row is an unfinished row (not a database row but a new row being edited).  This flag
                '  allows the bind item change event to know this is a temporary row change rather than a record change
                '  issued by the user.
                Me.grdFoods.RowValid = True

                Me.NavigatorControl.EnableNavigation = _presenter.ValidateFoodRule(CurrentFoodRule, Nothing, True)

                txtRuleName.Focus()

            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Handles calculating the size form the max constraint number.
    ''' </summary>
    ''' <param name="sender">Gets ignored.</param>
    ''' <param name="e">Gets ignored.</param>
    ''' <remarks>This rounds to 5 digits.</remarks>
    Private Sub btnCalculateSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalculateSize.Click
        If IsNumeric(Me.CurrentFoodRule.MaxConstraintNr) Then
            ' Both parts come straight from the max and are rounded to 5 places, matching the N5
            ' display. A max of 10 gives 6.66667 and 3.33333.
            Me.CurrentFoodRule.Partial2ConstraintNr = Math.Round((Me.CurrentFoodRule.MaxConstraintNr * 2 / 3), 5)
            Me.CurrentFoodRule.Partial1ConstraintNr = Math.Round((Me.CurrentFoodRule.MaxConstraintNr * 1 / 3), 5)
            ' The boxes bind to the Rounded* properties, not to the Partial* values set above, so
            ' they are reread here. DataBindings(0) is the Text binding, which is the only binding
            ' the designer adds to each box.
            Me.txtMaxOneThirdMonthlyAllowance.DataBindings(0).ReadValue()
            Me.txtMaxTwoThirdsMonthlyAllowance.DataBindings(0).ReadValue()
        End If
    End Sub


    ''' <summary>
    ''' This overrides the DeleteItem method in the arent control to handle actual deletion of the object.
    ''' </summary>
    ''' <returns><c>True</c> if the item is deleted or the user cancels the operation, <c>False</c> if the item is not selected for deletion.</returns>
    ''' <remarks>     
    ''' This method must be overridden in the child object and call this method in order to obtain the confirmation dialog.
    ''' </remarks>
    Protected Overrides Function DeleteItem() As Boolean
        Dim feedback As Boolean

        ' The currently-adding flag is passed so the prompt can tell whether an unsaved record is
        ' being discarded.
        feedback = _presenter.ConfirmDeletion("Food Rule", True, Me.NavigatorControl.CurrentlyAdding)
        If feedback Then

            Dim foodRule As cFoodRule = Me.CurrentFoodRule

            'Track deleted items to remove from database.  Don't track new ones because they aren't in the database.
            If Not foodRule.isNew Then
                _presenter.Data.cFoodRuleDeletedList.Add(foodRule)
            End If

            'Removes the item from the primary list of list (not cascading to other lists)
            _presenter.Data.cFoodRuleList.Remove(foodRule)

            'Causes the UI to update
            bsFoodRule.RemoveCurrent()
            'Remove messages for old control
            Me._presenter.ClearMessages()

        End If
        Me.txtFocus.Focus()
        Return feedback
    End Function

    Protected Overrides Sub OnEditItemClick()

        MyBase.OnEditItemClick()

        If bsFoodRule.Count > 0 Then
            Me.NavigatorControl.EnableNavigation = _presenter.ValidateFoodRule(CurrentFoodRule, Nothing, True)
            btnAddRow.Enabled = True
            btnRemoveRow.Enabled = bsProduct.Count > 0

            'Needs to track GUID as the record may be placed somewhee in the list beyond the visible region so UI can't be found
            'Guid is stored because it is the one item that will stay the same throughout the persistance process.
            Me._presenter.FoodRuleGuid = Me.CurrentFoodRule.ID

            'Places focus in the rule name text
            Me.txtRuleName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Provides handling for the MoveNextItemClick Event
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMoveNextItemClick()
        MyBase.OnMoveNextItemClick()

        ' The GUID lets BindData reselect this rule after a rebind. _moveEvent marks the coming
        ' position change as navigator-driven.
        Me._presenter.FoodRuleGuid = Me.CurrentFoodRule.ID
        _moveEvent = True

    End Sub

    ''' <summary>
    ''' Provides handling for the MovePreviousItemClick event
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMovePreviousItemClick()
        MyBase.OnMovePreviousItemClick()

        Me._presenter.FoodRuleGuid = Me.CurrentFoodRule.ID
        _moveEvent = True

    End Sub

    Private Sub grdFoods_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles grdFoods.DataBindingComplete
        ' Rebinding would otherwise leave a cell selected.
        Me.grdFoods.ClearSelection()
    End Sub

#Region " Formatting Methods "

    ''' <summary>
    ''' Provides custom-initialization formatting to the user interface
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormatInitialView()

        baseNavigatorUserControl.NavigatorDeleteIsUsed = True

        Me.baseNavigatorUserControl.TabStop = False

        Dim aSize As Size = Me.baseNavigatorUserControl.lblNavigatorLeft.Size
        aSize.Width = 80
        Me.baseNavigatorUserControl.lblNavigatorLeft.Size = aSize

        Dim aComboBoxSize As Size = Me.baseNavigatorUserControl.cboNavigator.Size
        aComboBoxSize.Width = 390
        Me.baseNavigatorUserControl.cboNavigator.Size = aComboBoxSize

        Dim columnHeaderStyle As New DataGridViewCellStyle()
        columnHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        columnHeaderStyle.BackColor = Color.MidnightBlue
        columnHeaderStyle.Font = New Font("Tahoma", 8, FontStyle.Bold,
                                                 GraphicsUnit.Point, CType(0, Byte))
        columnHeaderStyle.ForeColor = Color.WhiteSmoke
        columnHeaderStyle.WrapMode = DataGridViewTriState.[False]
        Me.grdFoods.ColumnHeadersDefaultCellStyle = columnHeaderStyle

        MakeReadOnly(True)

    End Sub


    ''' <summary>
    ''' CheckedChanged fires for both the button being cleared and the one being set, so one switch
    ''' reloads the list twice. The guard covers the designer setting Checked before the presenter
    ''' is assigned.
    ''' </summary>
    Private Sub grpInclude_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdoIncludeActiveOnly.CheckedChanged, rdoIncludeAll.CheckedChanged, rdoIncludeInactiveOnly.CheckedChanged
        If Not _presenter Is Nothing Then
            Select Case True
                Case rdoIncludeActiveOnly.Checked
                    _presenter.SetFoodRuleList(WICConstants.FoodRuleListType.ActiveOnly)
                Case rdoIncludeInactiveOnly.Checked
                    _presenter.SetFoodRuleList(WICConstants.FoodRuleListType.InactiveOnly)
                Case Else
                    _presenter.SetFoodRuleList(WICConstants.FoodRuleListType.AllRules)
            End Select
            BindData()
        End If

    End Sub

    Private Sub txtRuleName_Leave(sender As Object, e As EventArgs) Handles txtRuleName.Leave
        ' Leave fires before Validating. With OnValidation updates, Name still holds the earlier
        ' value, so this detects an edited name.
        If Not String.IsNullOrWhiteSpace(Me.txtRuleName.Text) AndAlso _
           Me.CurrentFoodRule.Name <> Me.txtRuleName.Text Then
            _presenter.CheckFoodRuleNameUnique(Me.txtRuleName.Text)
        End If
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click

        Dim stfpID As Guid = DirectCast(New TALMEBEX.LoginController.Services.LoginService(), TALMEBEX.LoginController.Interface.Services.ILoginService).GetStfpID()

        ' CloneMe may return Nothing, in which case nothing is copied.
        Dim clonedFoodRule As cFoodRule = CurrentFoodRule.CloneMe(stfpID, _presenter.DefaultUPCPLUEndDate)

        If Not clonedFoodRule Is Nothing Then

            ' Copy keeps only products whose date window covers today; one that starts after today
            ' or ended before today is dropped. A product whose Prod_ID has no match in
            ' AllProducts drops out of the join, so it stays on the copy.
            Dim expiredProducts = From frProd In clonedFoodRule.cFoodRuleProdList
                                  Join b In _presenter.AllProducts On frProd.Prod_ID Equals b.ID
                                  Where Date.Today.Date < b.EffectiveDt OrElse Date.Today.Date > b.EndDt

            Dim expiredFoodRuleProds As List(Of cFoodRuleProd) = (From x In expiredProducts Select x.frProd).ToList

            If expiredFoodRuleProds.Count > 0 Then
                ' Names are read before the rows are removed from the clone, so the warning can
                ' list every dropped product.
                Dim expiredProductNames As List(Of String) = (From frProd In expiredFoodRuleProds
                                                              Join b In _presenter.AllProducts On frProd.Prod_ID Equals b.ID
                                                              Select b.Name).ToList

                Dim expiredProductList As New ClientList(Of cFoodRuleProd)(expiredFoodRuleProds) 'Do this so Contains logic works
                clonedFoodRule.cFoodRuleProdList.RemoveAll(Function(x) expiredProductList.Contains(x))
                _presenter.WarnExpiredFoods(expiredProductNames)
            End If

            ' The copy goes into the binding source and into Data.cFoodRuleList separately.
            ' AddingNew likewise adds new rules to Data.cFoodRuleList.
            bsFoodRule.Add(clonedFoodRule)
            _presenter.Data.cFoodRuleList.Add(clonedFoodRule)
            bsFoodRule.MoveLast()
            Me.NavigatorControl.CurrentlyAdding = True
            ' This runs after MoveLast, so the text box now shows the copied rule's name and that
            ' name is the one checked.
            _presenter.CheckFoodRuleNameUnique(Me.txtRuleName.Text)
            Me.NavigatorControl.EnableNavigation = _presenter.ValidateFoodRule(clonedFoodRule, Nothing, True)
            _presenter.FoodRuleGuid = clonedFoodRule.ID
            txtRuleName.Focus()
            ' _enableValidate is set before MakeReadOnly(False), so the next CurrentItemChanged
            ' also validates this rule.
            _enableValidate = True
            MakeReadOnly(False)

        End If

    End Sub

#End Region


End Class
