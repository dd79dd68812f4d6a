' Presents a food rule combo box and a dual-list selector so participant profiles can be attached
' to or detached from the chosen rule. The injected presenter supplies all data and performs every
' create or remove; this form only binds its collections and forwards selector events. OnLoad
' formats the selector before calling the presenter, and OnShown then applies unit-access
' security. Changing the combo stores the rule on the presenter and reloads the assigned list. Add
' and remove events are handled one selected profile at a time.
Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder

<SmartPart()> _
Public Class RuleParticipantProfiles
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Form
    Implements IRuleParticipantProfiles

    Private _presenter As RuleParticipantProfilesPresenter = Nothing
    ''' <summary>
    ''' Must be set before the form loads, because OnLoad and OnShown dereference _presenter;
    ''' setting it also hands this form to the presenter as its view.
    ''' </summary>
    <CreateNew()> Public WriteOnly Property Presenter() As RuleParticipantProfilesPresenter
        Set(ByVal value As RuleParticipantProfilesPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

#Region "Constructor"
    Public Sub New()
        InitializeComponent()
        ' A form that is not top-level can be hosted as a child control inside another container.
        Me.TopLevel = False
    End Sub
#End Region

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        FormatInitialView()
        _presenter.OnViewReady()
        MyBase.OnLoad(e)

        ' With no food rules there is nothing to attach profiles to, so the selector is locked.
        If Me.cboFoodRule.Items.Count < 1 Then
            Me.selPartProfiles.Readonly = True
        End If

    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' A missing access object denies all three permissions; here only the edit flag affects
        ' the selector.
        Dim Ias As IUnitAccess = _presenter.SetSecurity(MyBase.ViewName)

        If Not Ias Is Nothing Then
            _canAdd = Ias.CanAdd
            _canEdit = Ias.CanEdit
            _canDelete = Ias.CanDelete
        Else
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If

        If _canEdit = False Then
            Me.selPartProfiles.Readonly = True
        End If

        MyBase.OnShown(e)

        Me.cboFoodRule.Focus()
    End Sub

    Public Sub BindData() Implements IRuleParticipantProfiles.BindData


#Region "Force Selected Value in Controls for FoodRule Feature"

        ' Captured before any DataSource is set, because binding the combo raises
        ' SelectedIndexChanged and overwrites the presenter's SelectedFoodRule with the first
        ' item. An explicit FoodRuleGuid wins over the previously selected rule; if both are
        ' empty, the combo keeps its default selection.
        Dim selectedFoodRuleGuid As Guid = Guid.Empty


        If Not _presenter.FoodRuleGuid = Guid.Empty Then
            selectedFoodRuleGuid = _presenter.FoodRuleGuid
        ElseIf Not _presenter.SelectedFoodRule Is Nothing Then
            selectedFoodRuleGuid = _presenter.SelectedFoodRule.ID
        End If

#End Region


        With Me.selPartProfiles.fromSelectionListListBox
            .ValueMember = ("ID")
            .DisplayMember = ("DisplayName")
            .DataSource = _presenter.ActiveParticipantProfiles
        End With

        With Me.cboFoodRule
            .ValueMember = "ID"
            .DisplayMember = "Name"
            .DataSource = _presenter.FoodRules


            If Not selectedFoodRuleGuid = Guid.Empty Then
                .SelectedValue = selectedFoodRuleGuid
            End If

        End With

        Me.cboFoodRule.Focus()
    End Sub

    Private Sub FormatInitialView()

        Me.selPartProfiles.BorderStyle = BorderStyle.None
        Me.selPartProfiles.ShowAdded = True
        Me.selPartProfiles.fromSelectionListListBox.HorizontalScrollbar = True
        Me.selPartProfiles.toSelectionListListBox.HorizontalScrollbar = True


    End Sub

    Public Sub SetFocus() Implements IRuleParticipantProfiles.SetFocus
        Me.txtFocus.Focus()
    End Sub

    ''' <summary>
    ''' Populate the user labels found at the bottom of the panels
    ''' </summary>
    ''' <param name="values"></param>
    ''' <remarks></remarks>
    Private Sub PopulateLatestLabels(ByVal values As Hashtable)
        ' Date.MinValue is treated as no date and shown as an empty label.
        Dim d As Date = CType(values.Item("Date"), Date)
        Dim dateString As String = String.Empty
        If Not d.Equals(Date.MinValue) Then
            dateString = d.ToString("MM/dd/yyyy")
        End If
        Me.lblmodifiedDate.Text = dateString
        Me.lblModifiedUser.Text = values.Item("User").ToString
    End Sub

    Private Sub cboFoodRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFoodRule.SelectedIndexChanged
        ' Storing the rule on the presenter first lets the assigned list and later remove handling
        ' use it.
        _presenter.SelectedFoodRule = CType(Me.cboFoodRule.SelectedItem, cFoodRule)
        With Me.selPartProfiles.toSelectionListListBox
            .ValueMember = "ID"
            .DisplayMember = "DisplayName"
            Me.selPartProfiles.ToDataSource = _presenter.SelectedParticipantProfiles(_presenter.SelectedFoodRule)
        End With
    End Sub

    Private Sub AddButtonClick(ByVal sender As Object, ByVal e As ListChangingEventArgs) Handles selPartProfiles.ItemsAdding

        With Me.selPartProfiles.fromSelectionListListBox
            For Each PartProfile As TALMEBEX.FoodRules.Interface.BusinessEntities.cParticipantProfile In .SelectedItems

                ' One link is created per selected available profile, keyed by the combo's rule
                ' ID.
                _presenter.CreateFoodRuleProfiles(Me.cboFoodRule.SelectedValue, PartProfile.ID)

            Next

        End With

    End Sub
    Private Sub RemoveButtonClick(ByVal sender As Object, ByVal e As ListChangingEventArgs) Handles selPartProfiles.ItemsRemoving

        With Me.selPartProfiles.toSelectionListListBox
            For Each PartProfile As TALMEBEX.FoodRules.Interface.BusinessEntities.cParticipantProfile In .SelectedItems

                ' Scans the rule's link records for one whose rule ID and profile ID both match;
                ' Exit For stops after the first hit, so at most one link is removed per selected
                ' profile.
                For Each FoodRulePartProfile As TALMEBEX.FoodRules.Interface.BusinessEntities.cFoodRulePartProfile In _presenter.SelectedFoodRule.cFoodRulePartProfileList

                    If FoodRulePartProfile.FDR_ID = Me.cboFoodRule.SelectedValue Then
                        If FoodRulePartProfile.PPro_ID = PartProfile.ID Then

                            _presenter.RemoveFoodRuleProfiles(FoodRulePartProfile)

                            Exit For

                        End If

                    End If
                Next

            Next


        End With

    End Sub
End Class
