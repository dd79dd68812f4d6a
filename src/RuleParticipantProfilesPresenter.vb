' Loads a food-rules dataset and presents the participant profiles linked to food rules. It takes
' the dataset from WorkItem.State, or fetches it from the food management service when state has
' none, then gives each active profile a display name and binds the view. Links between the
' selected rule and profiles are added or removed in memory, and removed links that were already
' saved go onto a deleted list. Save translates the dataset through translators registered only
' for that call, sends it to the service and rebinds with the dataset the service returns. The
' dataset, a rule ID and a list filter pass between loads through WorkItem.State keys. Closing
' runs CheckAndSave, which may prompt the user, and the view is torn down only when that returns
' True.
Option Strict On 'setting Option Strict to On in order to code efficiently
Imports System.Text
Imports System.Windows.Forms
Imports TALMEBEX.FoodManagementProxyService
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.Utility
Imports Microsoft.Practices.CompositeUI.WinForms
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Infrastructure.Library
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.FMViewModule
Imports TALMEBEX.FMViewModule.Constants
Imports TALMEBEX.FoodRules.Interface.BusinessEntities


''' <summary>
''' This is the presenter in version 2 of the View Manager Framework associated
''' with the FoodRules Module
''' </summary>
''' <remarks>Standard Presenter for WIC View Managment Framework Version 2.</remarks>
Public Class RuleParticipantProfilesPresenter
    Inherits Presenter(Of IRuleParticipantProfiles)


#Region "Constructors"
    ''' <summary>
    ''' The composite UI container injects these services. The error-message builder starts empty,
    ''' so Save and CheckAndSave find no pending errors unless text is appended to it.
    ''' </summary>
    Public Sub New( _
            <ServiceDependency()> ByVal service As IFoodManagementProxyService, _
            <ServiceDependency()> ByVal translator As IEntityTranslatorService, _
            <ServiceDependency()> ByVal foodrule As FoodRuleController.Interface.Services.IFoodRuleService, _
            <ServiceDependency()> ByVal cache As CacheConfigController.Interface.Services.ICacheConfigService, _
            <ServiceDependency()> ByVal codeService As CodeController.Interface.Services.ICodeService)

        _service = service
        _translator = translator
        _foodrule = foodrule
        _codeService = codeService
        _cache = cache

        _strErrorMsg = New StringBuilder

    End Sub
#End Region

#Region "Private Declarations"
    ''' <summary>
    ''' The working dataset stays Nothing until GetStateVariables runs from OnViewReady, so
    ''' FoodRules, ParticipantProfiles and the other list properties must not be read before then.
    ''' </summary>
    Private _entity As cFoodRulesDatasetEntity
    Private _service As IFoodManagementProxyService
    Private _foodrule As FoodRuleController.Interface.Services.IFoodRuleService
    Private _cache As CacheConfigController.Interface.Services.ICacheConfigService

    Private _SelectedFoodRule As cFoodRule
    ''' <summary>
    ''' Guid.Empty means no rule is current. GetStateVariables sets it from the "ManufacturerID"
    ''' state entry, and Save sets it from the selected rule.
    ''' </summary>
    Private _currentFoodRuleGuid As Guid = Guid.Empty

    ''' <summary>
    ''' Chooses which rules FoodRules returns. GetStateVariables reads it from state and falls back
    ''' to Active.
    ''' </summary>
    Private _currentFilter As WICConstants.FoodRuleListType
    Private _translator As IEntityTranslatorService
    Private _codeService As CodeController.Interface.Services.ICodeService
    Private _strErrorMsg As StringBuilder

    Private _participantProfiles As ClientList(Of cParticipantProfile)
    ''' <summary>
    ''' Set by the "Food Rules Node Selected" event and cleared at the end of every CheckAndSave, so
    ''' it affects only the next close check.
    ''' </summary>
    Private _rulesModuleSelected As Boolean

#End Region

#Region "Events"

    ''' <summary>
    ''' CheckAndSave raises this globally with an empty message list when the user answers No to the
    ''' save prompt.
    ''' </summary>
    <EventPublication("ShowMessages", PublicationScope.Global)> _
    Public Event SendMessages As EventHandler(Of EventArgs(Of ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)))


    ''' <summary>
    ''' CheckAndSave raises this with "nodeRuleParticipantProfiles" when the user cancels the close,
    ''' so subscribers can reselect that tree node.
    ''' </summary>
    <EventPublication("Select Treenode By Name", PublicationScope.Global)> _
    Public Event SelectTreeNodeByName As EventHandler(Of EventArgs(Of String))
#End Region

#Region "Public Properties"

    Public ReadOnly Property Data() As cFoodRulesDatasetEntity
        Get
            Return _entity
        End Get
    End Property


    Public Property FoodRuleGuid() As System.Guid
        Get
            Return _currentFoodRuleGuid
        End Get
        Set(ByVal value As System.Guid)
            _currentFoodRuleGuid = value
        End Set
    End Property

#End Region

#Region "Internal Properties"
    ''' <summary>
    ''' Active keeps rules with Status "A" and InActive keeps Status "D". Any other filter returns
    ''' the dataset's own list, so the Name sort below is then called on the entity's list itself
    ''' rather than on a separate result list.
    ''' </summary>
    Friend ReadOnly Property FoodRules() As ClientList(Of cFoodRule)
        Get
            Dim Result As ClientList(Of cFoodRule) = _entity.cFoodRuleList
            Dim searchResult As New ClientList(Of cFoodRule)
            Dim searchkeys As New Hashtable
            Select Case (_currentFilter)
                Case WICConstants.FoodRuleListType.Active
                    searchkeys.Add("Status", "A")
                    Result.FindIntheList(searchkeys, searchResult)
                Case WICConstants.FoodRuleListType.InActive
                    searchkeys.Add("Status", "D")
                    Result.FindIntheList(searchkeys, searchResult)
                Case Else
                    searchResult = Result
            End Select

            searchResult.SortList("Name", System.ComponentModel.ListSortDirection.Ascending)
            Return searchResult
        End Get
    End Property

    Friend ReadOnly Property ParticipantProfiles() As ClientList(Of cParticipantProfile)
        Get
            Return _entity.cParticipantProfileList
        End Get
    End Property

    ''' <summary>
    ''' Keeps profiles with Status "A" and sorts them by DisplayName. OnViewReady and Save set
    ''' DisplayName on the profiles this returns.
    ''' </summary>
    Friend ReadOnly Property ActiveParticipantProfiles() As ClientList(Of cParticipantProfile)
        Get
            Dim allProfiles As ClientList(Of cParticipantProfile) = ParticipantProfiles
            Dim result As New ClientList(Of cParticipantProfile)
            Dim searchkeys As New Hashtable
            searchkeys.Add("Status", "A")
            allProfiles.FindIntheList(searchkeys, result)
            result.SortList("DisplayName", System.ComponentModel.ListSortDirection.Ascending)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Joins the rule's links to profiles by PPro_ID and keeps only active profiles. A link to a
    ''' missing or inactive profile is skipped, and a profile linked twice appears twice. foodRule
    ''' must not be Nothing.
    ''' </summary>
    Friend ReadOnly Property SelectedParticipantProfiles(ByVal foodRule As cFoodRule) As ClientList(Of cParticipantProfile)
        Get
            ' The nested scan compares every link with every profile. For example, 3 links and 50
            ' profiles make 150 comparisons.
            Dim searchResult As New ClientList(Of cParticipantProfile)
            For Each foodRulePartProfile As cFoodRulePartProfile In foodRule.cFoodRulePartProfileList
                For Each participantProfile As cParticipantProfile In ParticipantProfiles
                    If (participantProfile.ID = foodRulePartProfile.PPro_ID AndAlso participantProfile.Status = "A") Then
                        searchResult.Add(participantProfile)
                    End If
                Next
            Next

            ' DisplayName is built in OnViewReady and Save from code descriptions, so the sort
            ' order follows that text.
            searchResult.SortList("DisplayName", System.ComponentModel.ListSortDirection.Ascending)
            Return searchResult
        End Get
    End Property

    ''' <summary>
    ''' CreateFoodRuleProfiles and RemoveFoodRuleProfiles dereference this without a check, so it
    ''' must be set before either is called. Save does nothing while it is Nothing.
    ''' </summary>
    Friend Property SelectedFoodRule() As cFoodRule
        Get
            Return _SelectedFoodRule
        End Get
        Set(ByVal Value As cFoodRule)
            _SelectedFoodRule = Value
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Adds the link to the selected rule in memory only. It reaches the service on the next Save,
    ''' when the dataset is sent.
    ''' </summary>
    Public Sub CreateFoodRuleProfiles(ByVal FDR_ID As Guid, ByVal pPro_ID As Guid)
        SelectedFoodRule.cFoodRulePartProfileList.Add(New cFoodRulePartProfile(True, FDR_ID, pPro_ID))
    End Sub

    ''' <summary>
    ''' A link that was never saved (isNew) is simply dropped. A saved link also goes onto the
    ''' rule's deleted list, which travels with the dataset on the next Save.
    ''' </summary>
    Public Sub RemoveFoodRuleProfiles(ByVal foodRulePP As cFoodRulePartProfile)
        SelectedFoodRule.cFoodRulePartProfileList.Remove(foodRulePP)
        'Add the Food Rule Part Profile to the Deleted List
        If Not foodRulePP.isNew Then
            SelectedFoodRule.cFoodRulePartProfileDeletedList.Add(foodRulePP)
        End If
    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Returns True when closing may go ahead. The dataset is first written to state. After a
    ''' rules-node selection, any accumulated error text blocks the close. Otherwise unsaved changes
    ''' trigger a Yes/No/Cancel prompt. Yes closes only if Save succeeds, No closes without saving,
    ''' and Cancel reselects this view's node and keeps it open.
    ''' </summary>
    Private Function CheckAndSave() As Boolean
        Dim result As Boolean = True


        'Save the dataset for future use
        WorkItem.State("FoodRulesDatasetEntity") = _entity

        'this is set on the ViewReady Method of the Rules module if the 
        'Rules node of the tree is clicked (effectively when the Rules View is built)
        If (_rulesModuleSelected) Then
            result = (_strErrorMsg Is Nothing OrElse _strErrorMsg.Length <= 0)

            If Not result Then
                MessageBox.Show(_strErrorMsg.ToString, "Save Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else

            'This case handles the Rules Detail Party Profiles View
            If _entity.CheckIfSaveNeeded() Then
                ' The prompt text comes from the error-message service, looked up by message
                ' number.
                Dim reply As DialogResult = MessageBox.Show(WorkItem.Services.Get(Of ErrorMessageController.Interface.Services.IErrorMessageService)().GetErrorMessage(9041).PublicErrorDc, "Save Confirmation", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                Select Case reply
                    Case Windows.Forms.DialogResult.Yes
                        result = Save()
                    Case Windows.Forms.DialogResult.No
                        Dim sysMsgs As New ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage)
                        RaiseEvent SendMessages(Me, New EventArgs(Of ClientList(Of ErrorMessageController.Interface.BusinessEntities.cErrorMessage))(sysMsgs))
                        result = True
                    Case Windows.Forms.DialogResult.Cancel
                        Dim e As New EventArgs(Of String)()
                        e.Data = "nodeRuleParticipantProfiles"
                        RaiseEvent SelectTreeNodeByName(Me, e)
                        result = False
                End Select
            Else
                result = True
            End If
        End If

        'if we are saving the data, set the IDs necessary for holding 
        'state between module loads
        If result Then
            ' After a successful close from the rules node, the selected rule's ID is stored under
            ' "ManufacturerID", which GetStateVariables reads on the next load. From this view the
            ' cached dataset is removed instead, so the next load fetches it from the service.
            If _rulesModuleSelected Then
                If Not SelectedFoodRule Is Nothing Then
                    WorkItem.State("ManufacturerID") = SelectedFoodRule.ID
                End If
            Else
                WorkItem.State.Remove("FoodRulesDatasetEntity")
            End If

        End If

        ' Reset so that a later close is not judged by the rules-node path unless that event fires
        ' again.
        _rulesModuleSelected = False

        Return result
    End Function

    ''' <summary>
    ''' The event argument carries the result back to the publisher, and False tells it the close
    ''' was refused.
    ''' </summary>
    Private Sub CloseMyView(ByVal e As EventArgs(Of Boolean))
        e.Data = CheckAndSave()
        If e.Data Then
            OnCloseView()
        End If
    End Sub
#End Region

#Region "Event Subscriptions"

    ''' <summary>
    ''' "Close" and "CloseYourView" both lead to the same save check and teardown.
    ''' </summary>
    <EventSubscription("Close", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnClose(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))

        CloseMyView(e)

    End Sub

    <EventSubscription("CloseYourView", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnCloseMyView(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))

        CloseMyView(e)

    End Sub

    <EventSubscription("Food Rules Node Selected", Thread:=ThreadOption.UserInterface)> _
    Public Sub SetFoodRulesModuleSelected(ByVal sender As Object, ByVal e As EventArgs)
        _rulesModuleSelected = True

    End Sub
#End Region

#Region "Overrides"

    ''' <summary>
    ''' The view is closed and the Save task and system message are removed before the view and then
    ''' the presenter are disposed.
    ''' </summary>
    Public Sub OnCloseView()

        ' The removal of the workspace is not an option; it's done automatically.
        CloseView()

        ' New tasks can be added.  Smart Parts have some built-in ones which can
        ' be modified in the property grid.
        RemoveSaveTask()
        RemoveSystemMessage()

        ' In most cases, this call is not necessary because the presenter is
        ' garbage collected, but call it if necessary.  It acts to Dispose all
        ' components that are part of the *container*.  Smart Parts (presenters)
        ' are not part of the standard container components.  (It is possible,
        ' however, to add components to the container.)  All presenters are
        ' disposed automatically.
        If TypeOf View Is IDisposable Then
            DirectCast(View, IDisposable).Dispose()
        End If

        Dispose()

    End Sub

    'When the view is ready, execute the query to retrieve the data for the view.
    Public Overrides Sub OnViewReady()
        MyBase.OnViewReady()

        ' Setting a save task puts a Save menu item under the Tasks menu in Tasks.
        ' Note:  The Task button is not created by this but can be by adding a
        ' Smart Part Toolbar item with the Name "Tasks".
        AddSaveTask("Save", "&Save")

        ' Loads the dataset, current rule ID and filter before any list property below is read.
        GetStateVariables()

        ' Each active profile's DisplayName starts with the participant-type description. Type "I"
        ' adds " - BF " plus InfantBFLevelDesc of its level code, and "B" adds " - BF " plus
        ' MotherBFLevelDesc. "P" adds the MotherBFLevelDesc part only when a level code is
        ' present, and any other type keeps just the type text. Codes are trimmed before lookup
        ' and descriptions are trimmed after.
        _participantProfiles = ActiveParticipantProfiles
        For Each _Profile As cParticipantProfile In _participantProfiles
            Dim partTypeText As String = Trim(PartTypeDesc(Trim(_Profile.ParticipantTypeCd)))

            Select Case Trim(_Profile.ParticipantTypeCd)
                Case "I"
                    partTypeText &= " - BF " & Trim(InfantBFLevelDesc(Trim(_Profile.BFLevelCd)))

                Case "B"
                    partTypeText &= " - BF " & Trim(MotherBFLevelDesc(Trim(_Profile.BFLevelCd)))

                Case "P"
                    If Not String.IsNullOrWhiteSpace(_Profile.BFLevelCd) Then
                        partTypeText &= " - BF " & Trim(MotherBFLevelDesc(Trim(_Profile.BFLevelCd)))
                    End If

            End Select
            _Profile.DisplayName = partTypeText
        Next

        ' Binding happens after the names are built, so the view shows them.
        View.BindData()

        ShowSystemMessage()
    End Sub
  
    ''' <summary>
    ''' Each of these three argument-taking properties asks the code service for the description of
    ''' a code, identified by a fixed table number and the given code.
    ''' </summary>
    Public ReadOnly Property PartTypeDesc(ByVal sPartTypeCode As String) As String
        Get
            Return _codeService.GetCodeDescription(99, sPartTypeCode)
        End Get
    End Property

    Public ReadOnly Property InfantBFLevelDesc(ByVal sBFLevelCode As String) As String
        Get
            Return _codeService.GetCodeDescription(164, sBFLevelCode)
        End Get
    End Property

    Public ReadOnly Property MotherBFLevelDesc(ByVal sBFLevelCode As String) As String
        Get
            Return _codeService.GetCodeDescription(165, sBFLevelCode)
        End Get
    End Property

    ''' <summary>
    ''' Returns False only when error text is pending. With no selected rule nothing is saved and
    ''' True is returned.
    ''' </summary>
    Protected Overrides Function Save() As Boolean


        View.SetFocus()

        Dim result As Boolean = True

        If (Not SelectedFoodRule Is Nothing) Then


            If _strErrorMsg.Length <= 0 Then
                ' Remembers the rule being saved in FoodRuleGuid.
                _currentFoodRuleGuid = SelectedFoodRule.ID


                DisplayStatus("Saving Food Rules Data...")
                If _entity.CheckIfSaveNeeded() Then

                    ' Unchanged records are removed from the dataset before it is translated and
                    ' sent.
                    _entity.RemoveUnchanged()

                    Dim savedEntity As TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity
                    'handle the translation here and pass it to the service
                    Dim translators As List(Of Infrastructure.Interface.Services.IEntityTranslator) = RegisterTranslators()
                    Try
                        savedEntity = _service.SaveFoodRules(_translator.Translate(Of TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity)(_entity))
                        _entity = _translator.Translate(Of cFoodRulesDatasetEntity)(savedEntity)
                    Finally
                        RemoveTranslators(translators)
                    End Try

                    ' Notifies the cache-config service that food rules changed. The new dataset
                    ' is then stored in state so later loads use the saved copy.
                    _cache.UpdateFoodRule()

                    WorkItem.State("FoodRulesDatasetEntity") = _entity

                    ' Display names are rebuilt on the profiles of the returned dataset, the same
                    ' way as in OnViewReady.
                    _participantProfiles = ActiveParticipantProfiles
                    For Each _Profile As cParticipantProfile In _participantProfiles
                        Dim partTypeText As String = Trim(PartTypeDesc(Trim(_Profile.ParticipantTypeCd)))

                        Select Case Trim(_Profile.ParticipantTypeCd)
                            Case "I"
                                partTypeText &= " - BF " & Trim(InfantBFLevelDesc(Trim(_Profile.BFLevelCd)))
                            Case "B"
                                partTypeText &= " - BF " & Trim(MotherBFLevelDesc(Trim(_Profile.BFLevelCd)))
                            Case "P"
                                If Not String.IsNullOrWhiteSpace(_Profile.BFLevelCd) Then
                                    partTypeText &= " - BF " & Trim(MotherBFLevelDesc(Trim(_Profile.BFLevelCd)))
                                End If
                        End Select

                        _Profile.DisplayName = partTypeText
                    Next
                End If
                ' Rebinds and resets the status even when no save was needed.
                View.BindData()
                DisplayStatus("Ready")
            Else
                MessageBox.Show(_strErrorMsg.ToString, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                result = False
            End If

        End If
        Return result

    End Function

    Public Function Validate(ByVal partProfile As cParticipantProfile) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Asks the security service for the permissions of the named unit. Get with True requires that
    ''' service to be registered.
    ''' </summary>
    Friend Function SetSecurity(ByVal viewName As String) As Infrastructure.Interface.IUnitAccess
        Dim iSecurityService As SecurityController.Interface.Services.ISecurityService = WorkItem.Services.Get(Of SecurityController.Interface.Services.ISecurityService)(True)
        Return iSecurityService.GetUnitPermission(viewName)
    End Function
#End Region

#Region "Private Methods"

    Private Sub DisplayStatus(ByVal statusMessage As String)

        ' Fires the global "StatusUpdate" topic. DoEvents then lets pending UI messages be
        ' processed before the work that follows.
        WorkItem.RootWorkItem.EventTopics("StatusUpdate").Fire(Me, New EventArgs(Of String)(statusMessage), Nothing, PublicationScope.Global)
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' "ManufacturerID" and "FoodRulesDatasetFilter" are read once and removed, so they apply to a
    ''' single load. The dataset entry stays in state.
    ''' </summary>
    Private Sub GetStateVariables()

        'Need to handle response data
        Dim stateEntity As Object = WorkItem.State("FoodRulesDatasetEntity")
        If stateEntity Is Nothing Then
            'this is the case of the view being called without state
            Dim fdrDataEntity As TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity
            ' Without cached state, the full dataset is fetched, translated and cached for later
            ' loads.
            fdrDataEntity = _service.GetFoodRules()
            Dim translators As List(Of Infrastructure.Interface.Services.IEntityTranslator) = RegisterTranslators()
            _entity = _translator.Translate(Of cFoodRulesDatasetEntity)(fdrDataEntity)
            RemoveTranslators(translators)
            WorkItem.State("FoodRulesDatasetEntity") = _entity
        Else
            _entity = CType(stateEntity, cFoodRulesDatasetEntity)
        End If


        Dim foodRuleID As Object = WorkItem.State("ManufacturerID")
        If foodRuleID IsNot Nothing Then
            _currentFoodRuleGuid = CType(foodRuleID, Guid)
            WorkItem.State.Remove("ManufacturerID")
        End If

        Dim filter As Object = WorkItem.State("FoodRulesDatasetFilter")
        If filter IsNot Nothing Then
            _currentFilter = DirectCast(filter, WICConstants.FoodRuleListType)
            WorkItem.State.Remove("FoodRulesDatasetFilter")
        Else
            _currentFilter = WICConstants.FoodRuleListType.Active
        End If


    End Sub
    ''' <summary>
    ''' Creates six translators and registers each with the shared translator service. They use the
    ''' login's session ID, STFP ID and user-name map. The caller must pass the returned list to
    ''' RemoveTranslators once translation is done.
    ''' </summary>
    Private Function RegisterTranslators() As List(Of Infrastructure.Interface.Services.IEntityTranslator)
        Dim LoginService As LoginController.Interface.Services.ILoginService = WorkItem.Services.Get(Of LoginController.Interface.Services.ILoginService)(True)
        Dim STFPid As Guid = LoginService.GetStfpID
        Dim sessionId As Guid = LoginService.GetSessionID
        Dim userNames As Dictionary(Of Guid, String) = LoginService.GetUserNames
        Dim translators As New List(Of Infrastructure.Interface.Services.IEntityTranslator)
        Dim translatorService As Infrastructure.Interface.Services.IEntityTranslatorService = WorkItem.Services.Get(Of Infrastructure.Interface.Services.IEntityTranslatorService)(True)

        Dim frdTranslator As Infrastructure.Interface.Services.IEntityTranslator = New EntityTranslators.FoodRulesDatasetTranslator(sessionId)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)

        frdTranslator = New EntityTranslators.FoodRulePartProfileTranslator(STFPid, userNames)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)
        frdTranslator = New EntityTranslators.FoodRuleProdTranslator(STFPid, userNames)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)
        frdTranslator = New EntityTranslators.FoodRuleTranslator(STFPid, userNames)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)
        frdTranslator = New EntityTranslators.ParticipantProfileTranslator(STFPid, userNames)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)
        frdTranslator = New EntityTranslators.ProductCategoryTranslator(STFPid, userNames)
        translators.Add(frdTranslator)
        translatorService.RegisterEntityTranslator(frdTranslator)

        Return translators
    End Function

    ''' <summary>
    ''' Unregisters exactly the translators in the list that RegisterTranslators returned.
    ''' </summary>
    Private Sub RemoveTranslators(ByVal translators As List(Of Infrastructure.Interface.Services.IEntityTranslator))
        Dim translatorService As Infrastructure.Interface.Services.IEntityTranslatorService = WorkItem.Services.Get(Of Infrastructure.Interface.Services.IEntityTranslatorService)(True)
        For Each translator As Infrastructure.Interface.Services.IEntityTranslator In translators
            translatorService.RemoveEntityTranslator(translator)
        Next
    End Sub
#End Region


End Class
