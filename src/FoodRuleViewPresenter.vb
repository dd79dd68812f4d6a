' Presenter for the food rule editing screen, working on one cFoodRulesDatasetEntity that is
' shared through WorkItem state under "FoodRulesDatasetEntity". OnViewReady loads that entity
' (from state or the food management proxy), fills product display names, binds the view and
' registers a save task. Validation collects error messages into _errorsRule and _strErrorMsgRule,
' and publishes them through the ShowMessages topic; Save and CheckAndSave refuse to continue
' while those buffers hold text. Saving registers entity translators, sends the translated dataset
' to the proxy, translates the returned data back, and then rebuilds the filtered rule list and
' names. Close events go through CheckAndSave, which may prompt the user, before the view and
' presenter are disposed.
Imports TALMEBEX.FoodManagementProxyService
Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.FoodRules.Interface.Services
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI.Services
Imports TALMEBEX.LoginController.Interface.Services
Imports TALMEBEX.Services.FoodManagement.BusinessObjects
Imports System.Text
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.CacheConfigController.Interface.Services
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.FoodRuleController.Interface.Services
Imports TALMEBEX.FMViewModule.Constants
Imports TALMEBEX.SystemParameterController.Interface.Services
Imports TALMEBEX.SecurityController.Interface.Services
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities

Public Class FoodRuleViewPresenter
    Inherits TALMEBEX.Infrastructure.Interface.Presenter(Of IFoodRuleView)

#Region "Data"
    ''' <summary>
    ''' The working dataset; replaced by the translated service response after each save and shared
    ''' with other parts of the work item through WorkItem state.
    ''' </summary>
    Private _entity As cFoodRulesDatasetEntity
    Private _service As IFoodManagementProxyService
    Private _cache As ICacheConfigService
    Private _translator As IEntityTranslatorService
    ''' <summary>
    ''' Text form of the rule validation messages, kept alongside _errorsRule; Save and CheckAndSave
    ''' block while this or _strErrorMsgFood is not empty.
    ''' </summary>
    Private _strErrorMsgRule As New System.Text.StringBuilder
    Private _strErrorMsgFood As New System.Text.StringBuilder
    Private _errorsRule As New ClientList(Of cErrorMessage)
    Private _errorsFood As New ClientList(Of cErrorMessage)
    ''' <summary>
    ''' Maps product category ID to display name, and is filled only when empty (see
    ''' PopulateFoodItemNames).
    ''' </summary>
    Private _foodItemHashtable As New Hashtable
    ''' <summary>
    ''' ID of the food rule to show, read from state on load and recorded again at save time.
    ''' </summary>
    Private _currentFoodRuleGuid As Guid
    Private _foodRulesService As IFoodRuleService
    Private _systemParmService As ISystemParameterService
    ''' <summary>
    ''' Holds whichever product list was fetched last, either by AllProducts or by GetAllProducts
    ''' with a date.
    ''' </summary>
    Private _allProducts As ClientList(Of cProductReadOnly)
    Private _sortedSubCategories As ClientList(Of cProductCategory)
    Private _activeSortedSubCategories As ClientList(Of cProductCategory)
    ''' <summary>
    ''' Set by the "Food Rules Node Selected" event and cleared at the end of every CheckAndSave, so
    ''' it only covers one close attempt.
    ''' </summary>
    Private _rulesModuleSelected As Boolean
    ''' <summary>
    ''' Set by CheckFoodRuleNameUnique; when False, ValidateFoodRule adds error 9006.
    ''' </summary>
    Private _isFoodRuleNameUnique As Boolean = True
    ''' <summary>
    ''' Nothing until the first SetFoodRuleList call; SortedFoodRules builds it lazily.
    ''' </summary>
    Private _sortedFoodRules As ClientList(Of cFoodRule) = Nothing
    ''' <summary>
    ''' Last filter applied, remembered so Save can rebuild the list with the same filter.
    ''' </summary>
    Private _currFoodRuleListType As WICConstants.FoodRuleListType
#End Region

#Region "Events"
    ''' <summary>
    ''' Sends the current error list to the message display; an empty list clears it.
    ''' </summary>
    <EventPublication("ShowMessages")> _
    Public Event SendMessages As EventHandler(Of TALMEBEX.Infrastructure.Interface.EventArgs(Of ClientList(Of cErrorMessage)))

    <EventPublication("Select Treenode By Name")> _
    Public Event SelectTreeNodeByName As EventHandler(Of EventArgs(Of String))
#End Region

#Region "Constructor"
    Public Sub New(<ServiceDependency()> ByVal service As IFoodManagementProxyService, _
                   <ServiceDependency()> ByVal cache As ICacheConfigService, _
                   <ServiceDependency()> ByVal translator As IEntityTranslatorService)
        _translator = translator
        _service = service
        _cache = cache
    End Sub
#End Region

#Region "Properties"

    <ServiceDependency()> _
    Public WriteOnly Property FoodRuleService() As IFoodRuleService
        Set(ByVal value As IFoodRuleService)
            _foodRulesService = value
        End Set
    End Property

    <ServiceDependency()> _
    Public WriteOnly Property SystemParmService() As ISystemParameterService
        Set(ByVal value As ISystemParameterService)
            _systemParmService = value
        End Set
    End Property

    ''' <summary>
    ''' mask datasets in the workspace data
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Data() As cFoodRulesDatasetEntity
        Get
            Return _entity
        End Get
    End Property

    ''' <summary>
    ''' datasets in the workspace data for Food Item search
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FoodRules() As ClientList(Of cFoodRule)
        Get
            Return Data.cFoodRuleList
        End Get
    End Property

    ''' <summary>
    ''' Food Rules Datasets based on the filter selected
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SortedFoodRules() As ClientList(Of cFoodRule)
        Get
            ' First access defaults to current rules, meaning those whose end date is today or
            ' later.
            If _sortedFoodRules Is Nothing Then
                SetFoodRuleList(WICConstants.FoodRuleListType.CurrentFoodRules)
            End If
            Return _sortedFoodRules
        End Get
    End Property

    Public Property EffectiveDate() As Nullable(Of Date)

    ''' <summary>
    ''' Return products that are available at the statewide scope.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property AllProducts() As ClientList(Of cProductReadOnly)
        Get
            If _allProducts Is Nothing Then
                ' Cached after the first call; note that GetAllProducts overwrites the same field
                ' with a date-specific list.
                _allProducts = _foodRulesService.GetProducts(False, True)
            End If
            Return _allProducts
        End Get
    End Property

    ''' <summary>
    ''' Is Food Rule Name Unique
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property IsFoodRuleNameUnique() As Boolean
        Get
            Return _isFoodRuleNameUnique
        End Get
        Set(ByVal value As Boolean)
            _isFoodRuleNameUnique = value
        End Set
    End Property

    ''' <summary>
    ''' Food Tree Items
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SubCategories() As ClientList(Of cProductCategory)
        Get
            Return Data.cProductCategoryList
        End Get
    End Property

    Public ReadOnly Property SortedSubCategories() As ClientList(Of cProductCategory)
        Get
            ' This is the same list object as Data.cProductCategoryList, so the Status values set
            ' below change the shared categories.
            Dim sortedList As ClientList(Of cProductCategory) = SubCategories
            sortedList.SortList("DisplayName", System.ComponentModel.ListSortDirection.Ascending)
            Dim NewList As New ClientList(Of cProductCategory)
            Dim productCat As New cProductCategory

            'Set each subcategory edit box to the active status upon the effective date
            If Not View.CurrentFoodRule Is Nothing Then
                ' Statuses are judged against the selected rule's effective date, so the same
                ' category can show different statuses for different rules.
                EffectiveDate = View.CurrentFoodRule.EffectiveDtDate
            Else
                ' With no rule selected (an empty list), the statuses are those of today.
                EffectiveDate = Date.Today
            End If

            For Each PCat As cProductCategory In sortedList
                Dim product As cProductReadOnly = Nothing
                Dim products As New Hashtable
                products.Add("ID", PCat.ID)
                ' Calls the food rules service for each category in the loop, then looks for the
                ' product whose ID equals the category ID.
                Me.GetAllProducts(EffectiveDate.Value).FindFirstInTheList(products, product)

                'Verify the status of the category as well
                If Not (product Is Nothing) Then
                    PCat.Status = product.StatusUponEffectiveDate(EffectiveDate.Value)
                Else
                    ' A category with no matching product on that date is marked "D".
                    PCat.Status = "D"

                End If
            Next

            ' A blank entry with status "A" is put first, giving the edit box an empty choice;
            ' because it is active it also appears in ActiveSortedSubCategories.
            productCat.Name = ""
            productCat.Status = "A"

            NewList.Add(productCat)
            NewList.AddRange(sortedList)
            _sortedSubCategories = NewList
            Return _sortedSubCategories
        End Get
    End Property

    Public ReadOnly Property ActiveSortedSubCategories() As ClientList(Of cProductCategory)
        Get
            ' Rebuilds the full list (with its service calls and status updates) on every access,
            ' then keeps only entries whose Status is "A".
            Dim sortedList As ClientList(Of cProductCategory) = SortedSubCategories
            Dim newList As New ClientList(Of cProductCategory)
            Dim focusCriteria As New Hashtable
            focusCriteria.Add("Status", "A")
            sortedList.FindIntheList(focusCriteria, newList)
            _activeSortedSubCategories = newList
            Return _activeSortedSubCategories
        End Get
    End Property

    ''' <summary>
    ''' Get Food Items Array by particular food rule
    ''' </summary>
    ''' <param name="foodRule"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property Foods(ByVal foodRule As cFoodRule) As ClientList(Of cFoodRuleProd)
        Get
            Return foodRule.cFoodRuleProdList
        End Get
    End Property

    Public Property FoodRuleGuid() As Guid
        Get
            Return _currentFoodRuleGuid
        End Get
        Set(ByVal Value As Guid)
            _currentFoodRuleGuid = Value
        End Set
    End Property

    Friend ReadOnly Property DefaultUPCPLUEndDate() As DateTimeOffset
        Get
            Dim result As DateTimeOffset
            Dim parsedDate As DateTimeOffset
            Dim systemParam As TALMEBEX.SystemParameterController.Interface.BusinessEntities.cSystemParameter = _systemParmService.GetSystemParameter("Food.DefaultUPCPLUEndDate")
            ' Falls back to the default DateTimeOffset value when the "Food.DefaultUPCPLUEndDate"
            ' parameter is missing, empty or not parsable as a date.
            If Not systemParam Is Nothing AndAlso Not String.IsNullOrEmpty(systemParam.CharacterValue) AndAlso DateTimeOffset.TryParse(systemParam.CharacterValue, parsedDate) Then
                result = parsedDate
            End If
            Return result
        End Get
    End Property

#End Region

#Region "Public Methods"
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        ' GetStateVariables must run before PopulateFoodItemNames and BindData because both read
        ' _entity.
        AddSaveTask("Save", "&Save")

        GetStateVariables()

        PopulateFoodItemNames()
        View.BindData()

        ShowSystemMessage()
    End Sub

    ''' <summary>
    ''' Validate Food Rule business rules
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>XP button is enabled/disabled based on the return Boolean</remarks>
    Public Function ValidateFoodRule(ByRef foodRule As cFoodRule, ByRef foodRuleProd As cFoodRuleProd, ByVal resetErrString As Boolean) As Boolean
        Dim vr As ValidationResults
        Dim item As WICValidationResult
        Dim eMsg As cErrorMessage

        If (resetErrString) Then
            _strErrorMsgRule.Length = 0
            _errorsRule.Clear()
        End If

        Dim errorServices As IErrorMessageService
        errorServices = Me.WorkItem.Services.Get(Of IErrorMessageService)(True)

        ' Runs the Enterprise Library validation attributes declared on cFoodRule.
        vr = Validation.Validate(Of cFoodRule)(foodRule)

        If Not IsFoodRuleNameUnique Then
            Dim list As New List(Of String)
            list.Add("The Food Rule name")
            vr.AddResult(New WICValidationResult(list, "9006", Me, "Name", Nothing, Nothing))
        End If

        For Each item In vr
            eMsg = errorServices.GetErrorMessage(Convert.ToInt32(item.Message))
            eMsg.PublicErrorDc = String.Format(eMsg.PublicErrorDc, item.Parameters)
            ' Rule messages are added only once per distinct text, so validating the same rule
            ' repeatedly does not stack duplicates.
            If Not (From errMsg In _errorsRule
                      Where errMsg.PublicErrorDc = eMsg.PublicErrorDc
                      Select errMsg).Any Then
                _strErrorMsgRule.AppendLine(eMsg.PublicErrorDc)
                _errorsRule.Add(eMsg)
            End If
        Next

        ' Messages for the product line are appended without the duplicate check used for rule
        ' messages.
        If Not foodRuleProd Is Nothing Then
            vr = New ValidationResults
            vr.AddAllResults(Validation.Validate(Of cFoodRuleProd)(foodRuleProd))
            For Each item In vr
                eMsg = errorServices.GetErrorMessage(Convert.ToInt32(item.Message))
                eMsg.PublicErrorDc = String.Format(eMsg.PublicErrorDc, item.Parameters)
                _strErrorMsgRule.AppendLine(eMsg.PublicErrorDc)
                _errorsRule.Add(eMsg)
            Next
        End If

        ' The full accumulated list is published even when it is empty, which clears the display.
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(_errorsRule))

        Return (_errorsRule.Count = 0)
    End Function

    ''' <summary>
    ''' Saving needs both error buffers to be empty; otherwise it shows their combined text and
    ''' returns False so the save does not complete. When nothing has changed, it skips the service
    ''' call and only rebinds the view.
    ''' </summary>
    Protected Overrides Function Save() As Boolean

        View.SetFocus()

        Dim [continue] As Boolean = True

        'begin Validation
        If _strErrorMsgRule.Length <= 0 AndAlso _strErrorMsgFood.Length <= 0 Then
            If Not View.CurrentFoodRule Is Nothing Then
                ' Records the selected rule ID before the entity is replaced, so the caller can
                ' reselect it later.
                _currentFoodRuleGuid = View.CurrentFoodRule.ID
            End If

            DisplayStatus("Saving Food Rules Data...")

            If _entity.CheckIfSaveNeeded = True Then
                ' Unchanged rows are dropped so only modified data is translated and sent.
                _entity.RemoveUnchanged()

                View.PrepareToSave()

                ' Translators are registered only for the duration of the round trip, and the
                ' Finally block removes them even if the service call or translation throws.
                Dim translators As List(Of IEntityTranslator) = RegisterTranslators()
                Try
                    Dim rtnData As FoodRulesDatasetEntity = _service.SaveFoodRules(_translator.Translate(Of FoodRulesDatasetEntity)(_entity))
                    _entity = _translator.Translate(Of cFoodRulesDatasetEntity)(rtnData)
                Finally
                    RemoveTranslators(translators)
                End Try

                ' The new entity object replaces the old one in shared state, so other users of
                ' that state see the saved data.
                WorkItem.State.Item("FoodRulesDatasetEntity") = _entity

                'refresh the SortedReference List after save
                SetFoodRuleList(_currFoodRuleListType)

                ' Names come from the cached category table, which is not reloaded here.
                PopulateFoodItemNames()

                ' Tells the cache configuration service that food rules changed.
                _cache.UpdateFoodRule()

            End If

            View.BindData()

            DisplayStatus("Ready")
        Else
            MessageBox.Show(_strErrorMsgRule.ToString & _strErrorMsgFood.ToString, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            [continue] = False
        End If

        Return [continue]

    End Function
    ''' <summary>
    ''' Overriding this event so that it can call the Readonly on Unit Tabs so that if the flag is readonly 
    ''' then only it will be locked
    ''' </summary>
    ''' <param name="isdone"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub EndSave(ByVal isdone As Boolean)
        ' A successful save puts the view back into read-only mode before the base handling runs.
        If isdone = True Then
            Me.View.MakeReadOnly(True)
        End If
        MyBase.EndSave(isdone)
    End Sub

    Protected Overrides Sub PrepareToClose()
        MyBase.PrepareToClose()
        View.PrepareToClose()
    End Sub

    ''' <summary>
    ''' Decides whether the view may close. When the food rules node itself was selected it only
    ''' checks for pending errors, without prompting; otherwise unsaved changes get a Yes/No/Cancel
    ''' prompt using message 9041. Yes saves and continues only if Save succeeds, No clears messages
    ''' and discards changes, and Cancel reselects the "nodeFoodRule" tree node and stays open.
    ''' </summary>
    Protected Function CheckAndSave() As Boolean
        View.SetFocus()

        Dim [continue] As Boolean = True

        ' Publishes the current entity to state before deciding, so it is still available if the
        ' close goes ahead with the rules node selected.
        WorkItem.State.Item("FoodRulesDatasetEntity") = _entity

        If _rulesModuleSelected Then   'Don't ask to save if doing ReadOnly
            [continue] = _strErrorMsgRule.Length <= 0 AndAlso Not _strErrorMsgFood.Length > 0
            If Not [continue] Then
                MessageBox.Show(_strErrorMsgRule.ToString & _strErrorMsgFood.ToString, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            If _entity.CheckIfSaveNeeded Then
                Select Case (MessageBox.Show(Me.WorkItem.Services.Get(Of IErrorMessageService)().GetErrorMessage(9041).PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question))
                    Case System.Windows.Forms.DialogResult.Yes
                        [continue] = Save()
                    Case System.Windows.Forms.DialogResult.No
                        Dim list As New ClientList(Of cErrorMessage)
                        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(list))
                        [continue] = True
                    Case System.Windows.Forms.DialogResult.Cancel
                        Dim evt As New EventArgs(Of String)
                        evt.Data = "nodeFoodRule"
                        RaiseEvent SelectTreeNodeByName(Me, evt)
                        [continue] = False
                End Select
            Else
                [continue] = True
            End If
        End If

        If [continue] Then
            'pass Food Rule CurrentFoodRuleID during save
            If _rulesModuleSelected Then
                If Not View.CurrentFoodRule Is Nothing Then
                    ' Passes the current rule ID through state under the key "ManufacturerID";
                    ' GetStateVariables reads and removes it when the view loads again.
                    WorkItem.State.Item("ManufacturerID") = View.CurrentFoodRule.ID
                End If
            Else
                ' Leaving the module drops the shared dataset, so the next load fetches fresh data
                ' from the service.
                WorkItem.State.Remove("FoodRulesDatasetEntity")
            End If
        End If
        _rulesModuleSelected = False
        Return [continue]
    End Function

    ''' <summary>
    ''' Clears the message display first, then closes the view and removes the save task and system
    ''' message, disposes the view if it supports IDisposable, and disposes the presenter last,
    ''' after which it must not be used.
    ''' </summary>
    Public Sub OnCloseView()
        Dim emptyList As New ClientList(Of cErrorMessage)
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(emptyList))

        CloseView()
        RemoveSaveTask()
        RemoveSystemMessage()

        If TypeOf (View) Is IDisposable Then
            DirectCast(View, IDisposable).Dispose()
        End If

        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the outcome back into e.Data so the event publisher can tell whether the close went
    ''' ahead.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        e.Data = CheckAndSave()
        If e.Data Then
            OnCloseView()
        End If
    End Sub

    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As TALMEBEX.Infrastructure.Interface.EventArgs(Of Boolean))
        CloseMyView(e)
    End Sub

    <EventSubscription("Food Rules Node Selected", Thread:=ThreadOption.UserInterface)> _
    Public Sub SetFoodRulesModuleSelected(ByVal sender As Object, ByVal e As EventArgs)
        _rulesModuleSelected = True
    End Sub

    Friend Sub CheckFoodRuleNameUnique(ByVal foodRuleName As String)
        ' Compares trimmed names with case-sensitive String.Equals against every rule in
        ' FoodRules: " Milk " matches "Milk", but "milk" does not.
        IsFoodRuleNameUnique = IsNothing((From fr In FoodRules Where foodRuleName.Trim.Equals(fr.Name.Trim)).FirstOrDefault)
    End Sub

    Friend Function DoErrorsExist() As Boolean
        Return _errorsRule.Count > 0
    End Function
    Friend Function WarnExpiredFoods(ByVal foods As List(Of String)) As Boolean
        ' Message 9604 heads the text, followed by a blank line and one line per expired food
        ' name.
        Dim strerror As StringBuilder = New StringBuilder(Me.WorkItem.Services.Get(Of IErrorMessageService).GetErrorMessage(9604).PublicErrorDc).AppendLine
        strerror.AppendLine()
        For Each s As String In foods
            strerror.Append(s).AppendLine()
        Next

        Dim dr As DialogResult = MessageBox.Show(strerror.ToString, "Expired Food Items", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return dr.Equals(DialogResult.OK)

    End Function
    ''' <summary>
    ''' Refuses deletion, with error 32010, when checkProfile is set, the selected rule is not new
    ''' and it has participant profiles; otherwise asks for confirmation with message 9040 formatted
    ''' with displayValue. A confirmed deletion clears the rule errors but does not publish the
    ''' cleared list.
    ''' </summary>
    Public Function ConfirmDeletion(ByVal displayValue As String, ByVal checkProfile As Boolean, Optional ByVal isNew As Boolean = False) As Boolean
        Dim eMsg As cErrorMessage
        Dim errorServices As IErrorMessageService
        Dim confirmed As Boolean = False

        errorServices = Me.WorkItem.Services.Get(Of IErrorMessageService)

        If checkProfile AndAlso View.CurrentFoodRule.cFoodRulePartProfileList.Count > 0 AndAlso Not isNew Then
            eMsg = errorServices.GetErrorMessage(32010)
            MessageBox.Show(eMsg.PublicErrorDc, "Delete Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            confirmed = False
        Else
            eMsg = errorServices.GetErrorMessage(9040)
            eMsg.PublicErrorDc = String.Format(eMsg.PublicErrorDc, displayValue)
            confirmed = MessageBox.Show(eMsg.PublicErrorDc, "Delete Confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question).Equals(DialogResult.Yes)
        End If

        If confirmed Then
            _strErrorMsgRule.Length = 0
            _errorsRule.Clear()
        End If

        Return confirmed
    End Function

    Public Sub LoadFoodItemHashtable()
        ' Hashtable.Add throws on a repeated key, so category IDs in the dataset must be unique.
        _foodItemHashtable.Clear()
        For Each category As cProductCategory In Data.cProductCategoryList
            _foodItemHashtable.Add(category.ID, category.DisplayName)
        Next
    End Sub

    ''' <summary>
    ''' update data on the grid, in a subset of entity representing a FoodRule
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateFoodItemNames()
        ' The table is only built when empty; call LoadFoodItemHashtable directly to refresh it
        ' after categories change.
        If _foodItemHashtable.Count <= 0 Then
            LoadFoodItemHashtable()
        End If

        For Each foodRule As cFoodRule In _entity.cFoodRuleList
            For Each food As cFoodRuleProd In foodRule.cFoodRuleProdList
                ' Lines whose product ID is not in the category table keep their existing Name.
                If _foodItemHashtable.Contains(food.Prod_ID) Then
                    food.Name = CStr(_foodItemHashtable(food.Prod_ID))
                End If
            Next
            ' Each rule's product lines are sorted by the names just filled in.
            foodRule.cFoodRuleProdList.SortList("Name", System.ComponentModel.ListSortDirection.Ascending)
        Next
    End Sub

    Public Sub ClearMessages()
        _strErrorMsgRule.Length = 0
        _errorsRule.Clear()
        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of cErrorMessage))(_errorsRule))
    End Sub

#End Region

#Region "Internal Members"

    Friend Function SetSecurity(ByVal viewName As String) As IUnitAccess
        Return WorkItem.Services.Get(Of ISecurityService)(True).GetUnitPermission(viewName)
    End Function

#End Region

#Region "Private Methods"
    Private Sub DisplayStatus(ByVal statusMessage As String)
        ' Fired with global scope on the root work item so the shell status bar updates; DoEvents
        ' lets the UI repaint before the long-running call that follows.
        WorkItem.RootWorkItem.EventTopics("StatusUpdate").Fire(Me, New TALMEBEX.Infrastructure.Interface.EventArgs(Of String)(statusMessage), Nothing, PublicationScope.Global)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Loads the dataset from WorkItem state, or from the proxy service when absent, and caches it
    ''' back into state. The rule ID is read from this work item's state first and then from the
    ''' root work item's state, and it is removed after reading so it is used only once.
    ''' </summary>
    Private Sub GetStateVariables()
        Dim obj As Object

        obj = WorkItem.State.Item("FoodRulesDatasetEntity")
        If obj Is Nothing Then
            Dim rtnData As FoodRulesDatasetEntity = _service.GetFoodRules()
            Dim translators As List(Of IEntityTranslator) = RegisterTranslators()
            _entity = _translator.Translate(Of cFoodRulesDatasetEntity)(rtnData)
            RemoveTranslators(translators)

            WorkItem.State.Item("FoodRulesDatasetEntity") = _entity
        Else
            _entity = DirectCast(obj, cFoodRulesDatasetEntity)
        End If


        obj = WorkItem.State.Item("ManufacturerID")
        If Not obj Is Nothing Then
            _currentFoodRuleGuid = DirectCast(obj, Guid)
            WorkItem.State.Remove("ManufacturerID")
        Else
            'If we don't know Food Rule, it is possible Food Rules is called from other module
            obj = WorkItem.RootWorkItem.State.Item("ManufacturerID")
            If Not obj Is Nothing Then
                _currentFoodRuleGuid = DirectCast(obj, Guid)
                WorkItem.RootWorkItem.State.Remove("ManufacturerID")
            Else
                'nothing can be done, unfulfilled condition. 
                'Assign a Food Rule or Let user choose one Food Rule
            End If
        End If
    End Sub

    ''' <summary>
    ''' A rule ending today counts as current; one that ended yesterday is historical. The chosen
    ''' filter is also stored in state as "FoodRulesDatasetFilter", and any value other than the two
    ''' named cases is stored as All.
    ''' </summary>
    Public Sub SetFoodRuleList(ByVal foodRuleList As WICConstants.FoodRuleListType)

        _currFoodRuleListType = foodRuleList
        Select Case foodRuleList
            Case WICConstants.FoodRuleListType.CurrentFoodRules
                _sortedFoodRules = New ClientList(Of cFoodRule)((From x As cFoodRule In Me.FoodRules Where x.EndDt.Date >= Today.Date Order By x.Name))
                WorkItem.State.Item("FoodRulesDatasetFilter") = WICConstants.FoodRuleListType.CurrentFoodRules
            Case WICConstants.FoodRuleListType.HistoricalFR
                _sortedFoodRules = New ClientList(Of cFoodRule)((From x As cFoodRule In Me.FoodRules Where x.EndDt.Date < Today.Date Order By x.Name))
                WorkItem.State.Item("FoodRulesDatasetFilter") = WICConstants.FoodRuleListType.HistoricalFR
            Case Else
                _sortedFoodRules = New ClientList(Of cFoodRule)((From x As cFoodRule In Me.FoodRules Order By x.Name))
                WorkItem.State.Item("FoodRulesDatasetFilter") = WICConstants.FoodRuleListType.All
        End Select
    End Sub
    ''' <summary>
    ''' The login service supplies the staff ID, session ID and user-name map that the translators
    ''' need. The returned list must be passed to RemoveTranslators once translation is done, to
    ''' undo exactly these registrations.
    ''' </summary>
    Private Function RegisterTranslators() As List(Of IEntityTranslator)

        Dim spid As Guid
        Dim sessionid As Guid
        Dim usernames As Dictionary(Of Guid, String)
        Dim translators As New List(Of IEntityTranslator)
        Dim translatorService As IEntityTranslatorService
        Dim translator As IEntityTranslator
        With Me.WorkItem.Services.Get(Of ILoginService)(True)
            spid = .GetStfpID()
            sessionid = .GetSessionID()
            usernames = .GetUserNames()
        End With

        translatorService = Me.WorkItem.Services.Get(Of IEntityTranslatorService)(True)
        translator = New EntityTranslators.FoodRulesDatasetTranslator(sessionid)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)

        translator = New EntityTranslators.FoodRulePartProfileTranslator(spid, usernames)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)

        translator = New EntityTranslators.FoodRuleProdTranslator(spid, usernames)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)

        translator = New EntityTranslators.FoodRuleTranslator(spid, usernames)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)

        translator = New EntityTranslators.ParticipantProfileTranslator(spid, usernames)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)

        translator = New EntityTranslators.ProductCategoryTranslator(spid, usernames)
        translators.Add(translator)
        translatorService.RegisterEntityTranslator(translator)


        Return translators

    End Function

    Private Sub RemoveTranslators(ByVal translators As List(Of IEntityTranslator))
        Dim translatorService As IEntityTranslatorService = Me.WorkItem.Services.Get(Of IEntityTranslatorService)(True)
        For Each t As IEntityTranslator In translators
            translatorService.RemoveEntityTranslator(t)
        Next
    End Sub
#End Region

    Public Function CreateFoodRule() As cFoodRule
        ' New rules take their default end date from the system parameter, or the default
        ' DateTimeOffset when it is not set.
        Return New cFoodRule(True, DefaultUPCPLUEndDate)
    End Function

    Public Function CreateFoodRuleProd(ByVal foodRuleID As Guid) As cFoodRuleProd
        Return New cFoodRuleProd(True, foodRuleID)
    End Function

    Public Function GetAllProducts(ByVal effectiveDt As DateTime) As ClientList(Of cProductReadOnly)
        ' Replaces the field cached by AllProducts, so AllProducts afterwards returns this
        ' date-specific list.
        _allProducts = _foodRulesService.GetProducts(effectiveDt, False, True)
        Return _allProducts
    End Function
End Class
