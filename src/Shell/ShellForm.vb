Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface

''' <summary>
''' The shell window: the module's tree, the workspace that shows the selected view, the Tasks
''' menu, the message panel ("ShowMessages") and the status line ("StatusUpdate").
''' </summary>
Public Class ShellForm
    Inherits Form
    Implements IShellService

    Friend WithEvents tvwNavigation As New TreeView With {.Dock = DockStyle.Left, .Width = 200, .HideSelection = False}
    Friend pnlWorkspace As New Panel With {.Dock = DockStyle.Fill}
    Friend lstMessages As New ListBox With {.Dock = DockStyle.Bottom, .Height = 80, .ForeColor = Color.Red, .Visible = False}
    Friend mnuTasks As New ToolStripMenuItem("&Tasks")
    Friend lblStatus As New ToolStripStatusLabel("Ready")
    Private _view As Form
    Private _selectingByName As Boolean

    Public Sub New()
        Text = "TALMEBEX Food Rules"
        Size = New Size(1250, 780)
        tvwNavigation.Nodes.Add("nodeFoodRule", "Food Rule")
        tvwNavigation.Nodes.Add("nodeRuleParticipantProfiles", "Rule Participant Profiles")
        Dim menu As New MenuStrip
        menu.Items.Add(mnuTasks)
        Dim status As New StatusStrip
        status.Items.Add(lblStatus)
        Controls.Add(pnlWorkspace)
        Controls.Add(lstMessages)
        Controls.Add(tvwNavigation)
        Controls.Add(status)
        Controls.Add(menu)
        MainMenuStrip = menu
    End Sub

    <ServiceDependency()> _
    Public Property WorkItem() As WorkItem

    ''' <summary>
    ''' The Food Rules module's WorkItem, which builds the views.
    ''' </summary>
    Public Property ModuleWorkItem() As WorkItem

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        SelectNode("nodeFoodRule")
        ShowView("nodeFoodRule")
    End Sub

    ''' <summary>
    ''' Builds the node's view through the module's WorkItem and shows it in the workspace.
    ''' </summary>
    Private Sub ShowView(ByVal nodeName As String)
        Dim view As Form
        If nodeName = "nodeRuleParticipantProfiles" Then
            view = ModuleWorkItem.BuildNew(Of RuleParticipantProfiles)()
        Else
            view = ModuleWorkItem.BuildNew(Of FoodRuleView)()
        End If
        view.FormBorderStyle = FormBorderStyle.None
        view.Dock = DockStyle.Fill
        _view = view
        pnlWorkspace.Controls.Add(view)
        view.Show()
    End Sub

    Private Sub SelectNode(ByVal nodeName As String)
        Dim nodes As TreeNode() = tvwNavigation.Nodes.Find(nodeName, True)
        If nodes.Length = 0 Then Return
        _selectingByName = True
        tvwNavigation.SelectedNode = nodes(0)
        _selectingByName = False
    End Sub

    ''' <summary>
    ''' Before another node is selected, the open view is told that a Food Rules node was chosen
    ''' and asked to close; the selection stays when it does not.
    ''' </summary>
    Private Sub tvwNavigation_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles tvwNavigation.BeforeSelect
        If _selectingByName OrElse _view Is Nothing Then Return
        WorkItem.EventTopics("Food Rules Node Selected").Fire(Me, System.EventArgs.Empty, WorkItem, PublicationScope.Global)
        Dim args As New EventArgs(Of Boolean)(True)
        WorkItem.EventTopics("CloseYourView").Fire(Me, args, WorkItem, PublicationScope.Global)
        e.Cancel = Not args.Data
    End Sub

    Private Sub tvwNavigation_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvwNavigation.AfterSelect
        If Not _selectingByName AndAlso _view Is Nothing Then ShowView(e.Node.Name)
    End Sub

    ''' <summary>
    ''' Closing the window asks the open view through "Close"; it stays open when the view refuses.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If _view IsNot Nothing Then
            Dim args As New EventArgs(Of Boolean)(True)
            WorkItem.EventTopics("Close").Fire(Me, args, WorkItem, PublicationScope.Global)
            e.Cancel = Not args.Data
        End If
        MyBase.OnFormClosing(e)
    End Sub

    <EventSubscription("ShowMessages", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnShowMessages(ByVal sender As Object, ByVal e As EventArgs(Of ClientList(Of cErrorMessage)))
        lstMessages.Items.Clear()
        For Each message As cErrorMessage In e.Data
            lstMessages.Items.Add(message.PublicErrorDc)
        Next
    End Sub

    <EventSubscription("StatusUpdate", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnStatusUpdate(ByVal sender As Object, ByVal e As EventArgs(Of String))
        lblStatus.Text = e.Data
    End Sub

    <EventSubscription("Select Treenode By Name", Thread:=ThreadOption.UserInterface)> _
    Public Sub OnSelectTreeNodeByName(ByVal sender As Object, ByVal e As EventArgs(Of String))
        SelectNode(e.Data)
    End Sub

    Public Sub AddTask(ByVal task As ToolStripItem) Implements IShellService.AddTask
        mnuTasks.DropDownItems.Add(task)
    End Sub

    Public Sub RemoveTask(ByVal task As ToolStripItem) Implements IShellService.RemoveTask
        mnuTasks.DropDownItems.Remove(task)
    End Sub

    Public Sub CloseSmartPart(ByVal smartPart As Object) Implements IShellService.CloseSmartPart
        pnlWorkspace.Controls.Remove(DirectCast(smartPart, System.Windows.Forms.Control))
        If smartPart Is _view Then _view = Nothing
    End Sub

    ''' <summary>
    ''' Shows the message panel, or empties and hides it.
    ''' </summary>
    Public Sub ShowSystemMessages(ByVal visible As Boolean) Implements IShellService.ShowSystemMessages
        If Not visible Then lstMessages.Items.Clear()
        lstMessages.Visible = visible
    End Sub

End Class
