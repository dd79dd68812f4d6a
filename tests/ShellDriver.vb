Imports TALMEBEX.StandIns

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program's shell as Sub Main does, on a fresh copy of the seed data, and acts on
''' it as a user would: through the tree, the Tasks menu, the screens' controls and the message boxes.
''' </summary>
Public Class ShellDriver
    Implements IDisposable

    Public Shell As ShellForm

    ''' <summary>
    ''' Points the stand-in servers at a fresh copy of the seed data, changed by edit if given.
    ''' </summary>
    Public Shared Sub UseFreshData(Optional ByVal edit As Action(Of FoodManagementData) = Nothing)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FoodManagementData.xml"), path)
        FoodManagementData.FilePath = path
        If edit IsNot Nothing Then
            Dim data As FoodManagementData = FoodManagementData.Load()
            edit(data)
            FoodManagementData.Save(data)
        End If
    End Sub

    Public Sub New(Optional ByVal freshData As Boolean = True)
        If freshData Then UseFreshData()
        Start()
    End Sub

    ''' <summary>
    ''' Starts the shell on the data file in use, as a restart of the program does.
    ''' </summary>
    Public Sub Start()
        Shell = TALMEBEX.FoodRules.Program.CreateShell()
        Shell.Show()
        Pump()
    End Sub

    Public Shared Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' The view in the shell's workspace, or Nothing.
    ''' </summary>
    Public ReadOnly Property View() As Form
        Get
            Return Shell.pnlWorkspace.Controls.OfType(Of Form)().SingleOrDefault()
        End Get
    End Property

    Public ReadOnly Property FoodRules() As FoodRuleView
        Get
            Return DirectCast(View, FoodRuleView)
        End Get
    End Property

    Public ReadOnly Property Profiles() As RuleParticipantProfiles
        Get
            Return DirectCast(View, RuleParticipantProfiles)
        End Get
    End Property

    ''' <summary>
    ''' The dataset that the screens share through the module's WorkItem state.
    ''' </summary>
    Public ReadOnly Property Dataset() As TALMEBEX.FoodRules.Interface.BusinessEntities.cFoodRulesDatasetEntity
        Get
            Return DirectCast(Shell.ModuleWorkItem.State("FoodRulesDatasetEntity"), TALMEBEX.FoodRules.Interface.BusinessEntities.cFoodRulesDatasetEntity)
        End Get
    End Property

    Public ReadOnly Property Messages() As String()
        Get
            Return Shell.lstMessages.Items.Cast(Of String)().ToArray()
        End Get
    End Property

    Public Sub ChooseNode(ByVal nodeName As String)
        Shell.tvwNavigation.SelectedNode = Shell.tvwNavigation.Nodes(nodeName)
        Pump()
    End Sub

    Public Sub Save()
        Shell.mnuTasks.DropDownItems("Save").PerformClick()
        Pump()
    End Sub

    ''' <summary>
    ''' Types into a text box and leaves it, so its Leave and validation run.
    ''' </summary>
    Public Sub Type(ByVal box As TextBox, ByVal text As String)
        box.Focus()
        box.Text = text
        FoodRules.txtFocus.Focus()
        Pump()
    End Sub

    ''' <summary>
    ''' Picks a subcategory in the editor open on the new food row, then types the coefficient
    ''' into that row's second cell and commits it.
    ''' </summary>
    Public Shared Sub EnterFood(ByVal view As FoodRuleView, ByVal subcategoryIndex As Integer, ByVal coefficient As String)
        Dim row As Integer = view.grdFoods.CurrentCell.RowIndex
        DirectCast(view.grdFoods.EditingControl, ComboBox).SelectedIndex = subcategoryIndex
        view.grdFoods.CurrentCell = view.grdFoods(1, row)
        view.grdFoods.BeginEdit(True)
        view.grdFoods.EditingControl.Text = coefficient
        Assert.True(view.grdFoods.EndEdit())
    End Sub

    ''' <summary>
    ''' Runs the action, answering the message boxes it shows with the answers in turn, and
    ''' returns the boxes' texts.
    ''' </summary>
    Public Shared Function Answering(ByVal action As Action, ParamArray answers As DialogResult()) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       If form.GetType().Name = "MessageBoxForm" AndAlso form.Visible Then
                                           texts.Add(CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)))
                                           form.DialogResult = answers(Math.Min(texts.Count, answers.Length) - 1)
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
            Pump()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Shell.Dispose()
    End Sub

End Class
