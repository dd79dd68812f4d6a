Imports TALMEBEX.FoodRules.Interface.BusinessEntities

''' <summary>
''' The Rule Participant Profiles screen's jobs, opened from the shell's tree.
''' </summary>
Public Class ProfilesScreenTests

    ''' <summary>
    ''' Reads a list box's items as profiles and returns the labels shown to the user.
    ''' </summary>
    Private Shared Function Labels(ByVal box As ListBox) As String()
        Return box.Items.Cast(Of cParticipantProfile).Select(Function(x) x.DisplayName).ToArray()
    End Function

    ''' <summary>
    ''' The caller owns the returned driver and disposes it through Using.
    ''' </summary>
    Private Shared Function Open() As ShellDriver
        Dim driver As New ShellDriver()
        driver.ChooseNode("nodeRuleParticipantProfiles")
        Return driver
    End Function

    <Fact()> Public Sub OpenLabelsActiveProfilesFromTheCodesAndListsTheActiveRules()
        Using driver As ShellDriver = Open()
            Dim view As RuleParticipantProfiles = driver.Profiles
            ' The available profiles show their category, then " - " and the code description when
            ' a code is set. Only active profiles are listed, and the rule combo lists only active
            ' rules.
            Assert.Equal({"Breastfeeding Woman - BF Fully Breastfeeding", "Child", "Infant - BF Fully Breastfed", "Infant - BF Fully Formula Fed",
                          "Postpartum Woman", "Postpartum Woman - BF Partially Breastfeeding"}, Labels(view.selPartProfiles.fromSelectionListListBox))
            Assert.Equal({"Child Standard", "Infant Fully Breastfed"}, view.cboFoodRule.Items.Cast(Of cFoodRule).Select(Function(x) x.Name).ToArray())
        End Using
    End Sub

    <Fact()> Public Sub SelectingARuleShowsItsProfiles()
        Using driver As ShellDriver = Open()
            Dim view As RuleParticipantProfiles = driver.Profiles
            ' Index 0 is Child Standard, whose assigned profiles are Child and Postpartum Woman;
            ' index 1, Infant Fully Breastfed, has none.
            view.cboFoodRule.SelectedIndex = 0
            Assert.Equal({"Child", "Postpartum Woman"}, Labels(view.selPartProfiles.toSelectionListListBox))
            view.cboFoodRule.SelectedIndex = 1
            Assert.Empty(Labels(view.selPartProfiles.toSelectionListListBox))
        End Using
    End Sub

    <Fact()> Public Sub AddAndRemoveKeepTheLinksAndTheDeletedOnes()
        Using driver As ShellDriver = Open()
            Dim view As RuleParticipantProfiles = driver.Profiles
            view.cboFoodRule.SelectedIndex = 0
            Dim rule As cFoodRule = DirectCast(view.cboFoodRule.SelectedItem, cFoodRule)
            Dim available As ListBox = view.selPartProfiles.fromSelectionListListBox
            ' Clearing the selection first means that only the chosen item moves when Add is
            ' clicked.
            available.ClearSelected()
            available.SelectedIndex = 2
            view.selPartProfiles.btnAdd.PerformClick()
            ' Both sides are sorted because the assigned list's order is not what is checked.
            Assert.Equal({"Child", "Infant - BF Fully Breastfed", "Postpartum Woman"}.OrderBy(Function(x) x), Labels(view.selPartProfiles.toSelectionListListBox).OrderBy(Function(x) x))
            ' Add creates a new link whose PPro_ID is the moved profile's ID.
            Assert.True(rule.cFoodRulePartProfileList.Single(Function(x) x.isNew).PPro_ID = DirectCast(available.Items(2), cParticipantProfile).ID)
            Dim assigned As ListBox = view.selPartProfiles.toSelectionListListBox
            assigned.ClearSelected()
            assigned.SelectedIndex = Labels(assigned).ToList().IndexOf("Child")
            ' Removing the saved Child link drops it from the live list (3 to 2) and records it in
            ' the deleted list.
            view.selPartProfiles.btnRemove.PerformClick()
            Assert.DoesNotContain("Child", Labels(assigned))
            Assert.Equal(2, rule.cFoodRulePartProfileList.Count)
            Assert.Single(rule.cFoodRulePartProfileDeletedList)
            assigned.ClearSelected()
            assigned.SelectedIndex = Labels(assigned).ToList().IndexOf("Infant - BF Fully Breastfed")
            ' Removing the link added in this session only drops it, so the deleted list still
            ' holds one entry.
            view.selPartProfiles.btnRemove.PerformClick()
            Assert.False(rule.cFoodRulePartProfileList.Any(Function(x) x.isNew))
            Assert.Single(rule.cFoodRulePartProfileDeletedList)
        End Using
    End Sub

    <Fact()> Public Sub SaveKeepsTheRuleSelectedAndTheLinksAfterARestart()
        Using driver As ShellDriver = Open()
            Dim view As RuleParticipantProfiles = driver.Profiles
            ' Available item 1 is "Child", assigned to Infant Fully Breastfed; after Save the
            ' combo keeps that rule selected, and the status returns to "Ready".
            view.cboFoodRule.SelectedIndex = 1
            view.selPartProfiles.fromSelectionListListBox.ClearSelected()
            view.selPartProfiles.fromSelectionListListBox.SelectedIndex = 1
            view.selPartProfiles.btnAdd.PerformClick()
            driver.Save()
            Assert.Equal("Infant Fully Breastfed", DirectCast(view.cboFoodRule.SelectedItem, cFoodRule).Name)
            Assert.Equal({"Child"}, Labels(view.selPartProfiles.toSelectionListListBox))
            Assert.Equal("Ready", driver.Shell.lblStatus.Text)
            ' A fresh shell reads the store again, so Child still being assigned proves that the
            ' link was saved.
            driver.Shell.Dispose()
            driver.Start()
            driver.ChooseNode("nodeRuleParticipantProfiles")
            driver.Profiles.cboFoodRule.SelectedIndex = 1
            Assert.Equal({"Child"}, Labels(driver.Profiles.selPartProfiles.toSelectionListListBox))
        End Using
    End Sub

    <Fact()> Public Sub WithoutEditRightsTheSelectionListIsReadOnly()
        ' Without the Edit right, the selection list opens read-only.
        ShellDriver.UseFreshData(Sub(data) data.Permissions.Single(Function(x) x.ViewName = "Rule Participant Profiles").CanEdit = False)
        Using driver As New ShellDriver(False)
            driver.ChooseNode("nodeRuleParticipantProfiles")
            Assert.True(driver.Profiles.selPartProfiles.Readonly)
        End Using
    End Sub

End Class
