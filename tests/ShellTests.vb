Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.StandIns

''' <summary>
''' Moving between the two screens, and closing the window with unsaved changes.
''' </summary>
Public Class ShellTests

    ''' <summary>
    ''' Checks that a refused switch leaves the editor in place, and that a permitted one carries
    ''' the unsaved rename and filter to the profiles screen and back.
    ''' </summary>
    <Fact()> Public Sub SwitchingCarriesUnsavedEditsTheRuleAndTheFilterUnlessMessagesAreOutstanding()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.rdoIncludeAll.Checked = True
            ' Moves to the second rule before editing, so the rename lands on a rule other than
            ' the one shown at start.
            view.baseNavigatorUserControl.btnNext.PerformClick()
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            ' Blanking the name leaves a validation message outstanding, and that message is what
            ' blocks the switch below.
            driver.Type(view.txtRuleName, "")
            ' Single also asserts that exactly one message box appeared during the attempted
            ' switch.
            Dim texts As List(Of String) = ShellDriver.Answering(Sub() driver.ChooseNode("nodeRuleParticipantProfiles"), DialogResult.OK)
            Assert.Contains("Rule Name is required.", texts.Single())
            ' The same view instance and the food rule node mean the switch was refused and the
            ' tree selection put back.
            Assert.Same(view, driver.View)
            Assert.Equal("nodeFoodRule", driver.Shell.tvwNavigation.SelectedNode.Name)
            driver.Type(view.txtRuleName, "Infant Breastfed")
            ' With the name valid again, the same switch now goes through.
            driver.ChooseNode("nodeRuleParticipantProfiles")
            Dim profiles As RuleParticipantProfiles = driver.Profiles
            ' The item count and the selected name check that the filter and the renamed rule
            ' reached the profiles screen.
            Assert.Equal(4, profiles.cboFoodRule.Items.Count)
            Assert.Equal("Infant Breastfed", DirectCast(profiles.cboFoodRule.SelectedItem, cFoodRule).Name)
            driver.ChooseNode("nodeFoodRule")
            Assert.Equal("Infant Breastfed", driver.FoodRules.txtRuleName.Text)
            ' The edits still count as unsaved, so carrying them between screens neither saved nor
            ' discarded them.
            Assert.True(driver.Dataset.CheckIfSaveNeeded())
        End Using
    End Sub

    <Fact()> Public Sub ClosingWithChangesAsksToSave()
        ' Each answer gets its own driver and fresh data, so a Yes save cannot leak into the next
        ' case.
        For Each answer As DialogResult In {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
            Using driver As New ShellDriver()
                Dim view As FoodRuleView = driver.FoodRules
                view.baseNavigatorUserControl.btnEdit.PerformClick()
                driver.Type(view.txtRuleName, "Child Standard 2")
                driver.ChooseNode("nodeRuleParticipantProfiles")
                driver.Shell.tvwNavigation.SelectedNode = Nothing
                Dim texts As List(Of String) = ShellDriver.Answering(Sub() driver.Shell.Close(), answer)
                Assert.Equal({"Do you want to save your changes?"}, texts)
                ' Only Cancel keeps the window and its view; Yes and No both close them.
                Assert.Equal(answer = DialogResult.Cancel, driver.Shell.Visible)
                Assert.Equal(answer = DialogResult.Cancel, driver.View IsNot Nothing)
                ' Reads the file back, so only Yes should have written the new name over the
                ' seed's first rule.
                Assert.Equal(If(answer = DialogResult.Yes, "Child Standard 2", "Child Standard"), FoodManagementData.Load().FoodRules(0).Name)
                If answer = DialogResult.Cancel Then Assert.Equal("nodeRuleParticipantProfiles", driver.Shell.tvwNavigation.SelectedNode.Name)
            End Using
        Next
        ' With no changes, closing shows no box at all, so the Cancel answer is never used.
        Using driver As New ShellDriver()
            Assert.Empty(ShellDriver.Answering(Sub() driver.Shell.Close(), DialogResult.Cancel))
            Assert.False(driver.Shell.Visible)
        End Using
    End Sub

    <Fact()> Public Sub TheShellsPartsFollowTheScreen()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            ' While the food rule screen is open, its only Tasks menu entry is Save.
            Assert.Equal({"&Save"}, driver.Shell.mnuTasks.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text).ToArray())
            ' Adding a rule leaves its name blank, so the message list appears with the
            ' required-name message.
            view.baseNavigatorUserControl.btnAdd.PerformClick()
            ShellDriver.Pump()
            Assert.True(driver.Shell.lstMessages.Visible)
            Assert.Contains("Rule Name is required.", driver.Messages)
            ShellDriver.Answering(Sub() view.baseNavigatorUserControl.btnDelete.PerformClick(), DialogResult.Yes)
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            driver.Type(view.txtRuleName, "")
            Assert.NotEmpty(driver.Messages)
            ' Closing and discarding takes down the screen along with its messages and its menu
            ' entries.
            ShellDriver.Answering(Sub() driver.Shell.Close(), DialogResult.No)
            Assert.Empty(driver.Messages)
            Assert.Empty(driver.Shell.mnuTasks.DropDownItems)
        End Using
    End Sub

End Class
