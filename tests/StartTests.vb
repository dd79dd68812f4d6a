''' <summary>
''' The program starts on the Food Rule screen.
''' </summary>
Public Class StartTests

    <Fact()> Public Sub OpensOnFoodRuleScreenWithCurrentRulesAndFirstRulesFoods()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            Assert.Equal("nodeFoodRule", driver.Shell.tvwNavigation.SelectedNode.Name)
            ' GetItemText compares the navigator's display texts rather than its item objects.
            Assert.Equal({"Child Standard", "Infant Fully Breastfed"}, view.baseNavigatorUserControl.cboNavigator.Items.Cast(Of Object).Select(Function(x) view.baseNavigatorUserControl.cboNavigator.GetItemText(x)).ToArray())
            Assert.Equal("Child Standard", view.txtRuleName.Text)
            ' The first column shows each food as its category and subcategory joined by a slash,
            ' for the rule shown at start.
            Assert.Equal({"Cheese / Cheddar", "Infant Formula / Soy-Based", "Juice / Frozen Concentrate", "Milk / Whole Milk"},
                         view.grdFoods.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).FormattedValue)).ToArray())
        End Using
    End Sub

End Class
