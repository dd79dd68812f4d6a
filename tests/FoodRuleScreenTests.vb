Imports TALMEBEX.FoodRules.Interface.BusinessEntities

''' <summary>
''' The Food Rule screen's jobs, through its own controls as the shell builds it.
''' </summary>
Public Class FoodRuleScreenTests

    Private Shared Function RuleNames(ByVal view As FoodRuleView) As String()
        Return view.bsFoodRule.Cast(Of cFoodRule).Select(Function(x) x.Name).ToArray()
    End Function

    ''' <summary>
    ''' Next moves from the first rule, Child Standard, to Infant Fully Breastfed, and Pump lets the
    ''' screen handle the click before the fields are read.
    ''' </summary>
    <Fact()> Public Sub BrowseShowsEachRuleWithItsFoods()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnNext.PerformClick()
            ShellDriver.Pump()
            Assert.Equal("Infant Fully Breastfed", view.txtRuleName.Text)
            ' The three allowances arrive with trailing zeros; trimming zeros and then the point
            ' turns "4.00000" into "4". The two smaller values are the full one times two thirds
            ' and one third: 4 × 2/3 = 2.66667 and 4 / 3 = 1.33333.
            Assert.Equal({"4", "2.66667", "1.33333"}, {view.txtMaxFullMonthlyAllowance.Text, view.txtMaxTwoThirdsMonthlyAllowance.Text, view.txtMaxOneThirdMonthlyAllowance.Text}.Select(Function(x) x.TrimEnd("0"c).TrimEnd("."c)).ToArray())
            Assert.Equal(New Date(2021, 1, 1), view.dtmEffectiveDate.DateOnly)
            Assert.Equal("Pat Jones", view.lblModifiedUser.Text)
            ' The grid's first column shows each food as "Category / Subcategory", and the second
            ' shows the coefficient to five decimals.
            Assert.Equal({"Cereal / Hot Cereal", "Milk / Whole Milk"}, view.grdFoods.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).FormattedValue)).ToArray())
            Assert.Equal("2.00000", view.grdFoods.Rows(1).Cells(1).FormattedValue)
        End Using
    End Sub

    ''' <summary>
    ''' Each radio button rebuilds the binding source. Rules still running today count as active,
    ''' and rules whose end date has passed count as inactive.
    ''' </summary>
    <Fact()> Public Sub FilterListsActiveAllOrInactiveRules()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.rdoIncludeAll.Checked = True
            Assert.Equal({"Child Standard", "Infant Fully Breastfed", "Pregnant Woman 2018", "Woman Postpartum 2019"}, RuleNames(view))
            view.rdoIncludeInactiveOnly.Checked = True
            Assert.Equal({"Pregnant Woman 2018", "Woman Postpartum 2019"}, RuleNames(view))
            view.rdoIncludeActiveOnly.Checked = True
            Assert.Equal({"Child Standard", "Infant Fully Breastfed"}, RuleNames(view))
        End Using
    End Sub

    ''' <summary>
    ''' A new rule starts with empty required fields. Their messages stay listed, and navigation
    ''' stays off, until both fields are typed.
    ''' </summary>
    <Fact()> Public Sub AddMakesRuleEndingOnDefaultDateAndHoldsNavigationWhileRequiredFieldsAreEmpty()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnAdd.PerformClick()
            ShellDriver.Pump()
            Assert.True(view.CurrentFoodRule.isNew)
            ' The new rule's end date defaults to 31 December 2075, the same date that Copy gives
            ' a copy.
            Assert.Equal(New Date(2075, 12, 31), view.CurrentFoodRule.EndDtDate)
            Assert.Contains("Rule Name is required.", driver.Messages)
            Assert.Contains("Max Full Monthly Allowance is required.", driver.Messages)
            Assert.False(view.baseNavigatorUserControl.EnableNavigation)
            Assert.False(view.txtRuleName.ReadOnly)
            driver.Type(view.txtRuleName, "Woman Standard")
            driver.Type(view.txtMaxFullMonthlyAllowance, "5")
            Assert.Empty(driver.Messages)
            Assert.True(view.baseNavigatorUserControl.EnableNavigation)
        End Using
    End Sub

    ''' <summary>
    ''' UseFreshData runs before the driver is built, so the screen loads data holding only ended
    ''' rules, and the default active-only list opens empty.
    ''' </summary>
    <Fact()> Public Sub WithNoCurrentRulesOpensEmptyAndAddsTheFirstRuleWithItsFoods()
        ShellDriver.UseFreshData(Sub(data) data.FoodRules.RemoveAll(Function(x) x.EndDt >= Date.Today))
        Using driver As New ShellDriver(False)
            Dim view As FoodRuleView = driver.FoodRules
            Assert.Empty(RuleNames(view))
            view.baseNavigatorUserControl.btnAdd.PerformClick()
            driver.Type(view.txtRuleName, "Woman Standard")
            driver.Type(view.txtMaxFullMonthlyAllowance, "5")
            view.btnAddRow.PerformClick()
            ' EnterFood's second argument picks an item in the food combo, where item 0 is the
            ' blank entry; item 1 is the first subcategory offered.
            ShellDriver.EnterFood(view, 1, "2")
            driver.Save()
            ' The saved rule is read back from the store, not from the screen, to prove that Save
            ' reached it.
            Dim saved = TALMEBEX.StandIns.FoodManagementData.Load().FoodRules.Single(Function(x) x.Name = "Woman Standard").Prods.Single()
            Assert.Equal(New Guid("00000000-0000-0000-0000-00000000b003"), saved.ProdID)
            Assert.Equal(2D, saved.NutritionalEqNr)
        End Using
    End Sub

    ''' <summary>
    ''' The uniqueness check ignores case but not a trailing space: the lowercase name passes, while
    ''' the exact name plus a space is flagged.
    ''' </summary>
    <Fact()> Public Sub EditFlagsNameThatAnotherRuleHas()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            ShellDriver.Pump()
            Assert.False(view.txtRuleName.ReadOnly)
            driver.Type(view.txtRuleName, "infant fully breastfed")
            Assert.DoesNotContain("The Food Rule name must be unique.", driver.Messages)
            driver.Type(view.txtRuleName, "Infant Fully Breastfed ")
            Assert.Contains("The Food Rule name must be unique.", driver.Messages)
            Assert.False(view.baseNavigatorUserControl.EnableNavigation)
        End Using
    End Sub

    ''' <summary>
    ''' Add Row appends a blank food to the current rule and makes it the current row. Its combo
    ''' offers a blank entry and then only the subcategories active on the rule's effective date.
    ''' </summary>
    <Fact()> Public Sub AddRowOffersOnlySubcategoriesActiveOnTheEffectiveDateAndRemoveRowAsks()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            view.btnAddRow.PerformClick()
            ShellDriver.Pump()
            Dim rule As cFoodRule = view.CurrentFoodRule
            ' Child Standard has four foods, so the added one is the fifth, at index 4.
            Assert.Equal(5, rule.cFoodRuleProdList.Count)
            Assert.Same(rule.cFoodRuleProdList(4), view.CurrentFoodRuleProd)
            Dim offered As ComboBox = DirectCast(view.grdFoods.EditingControl, ComboBox)
            Assert.Equal({"", "Cereal / Hot Cereal", "Cheese / Cheddar", "Juice / Frozen Concentrate", "Milk / Whole Milk"},
                         offered.Items.Cast(Of cProductCategory).Select(Function(x) x.DisplayName).ToArray())
            Dim added As cFoodRuleProd = view.CurrentFoodRuleProd
            ' Item 4 of the offered list is "Milk / Whole Milk"; choosing it sets Prod_ID, and the
            ' coefficient text "2" sets NutritionalEqNr.
            ShellDriver.EnterFood(view, 4, "2")
            Assert.Equal(New Guid("00000000-0000-0000-0000-00000000b001"), added.Prod_ID)
            Assert.Equal("Milk / Whole Milk", view.grdFoods(0, 4).FormattedValue)
            Assert.Equal(2D, added.NutritionalEqNr)
            Assert.Empty(driver.Messages)
            ' Answering runs the click, answers each dialog with Yes and returns the texts shown.
            ' Confirming moves the food from the live list to the deleted list.
            Dim texts As List(Of String) = ShellDriver.Answering(Sub() view.btnRemoveRow.PerformClick(), DialogResult.Yes)
            Assert.Equal({"Are you sure you want to delete this Product?"}, texts)
            Assert.DoesNotContain(added, rule.cFoodRuleProdList)
            Assert.Contains(added, rule.cFoodRuleProdDeletedList)
        End Using
    End Sub

    ''' <summary>
    ''' The two-thirds field is emptied first, so the refilled values must come from the button: 10
    ''' × 2/3 = 6.66667 and 10 / 3 = 3.33333.
    ''' </summary>
    <Fact()> Public Sub CalculateSizeFillsTwoThirdsAndOneThird()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            driver.Type(view.txtMaxFullMonthlyAllowance, "10")
            view.txtMaxTwoThirdsMonthlyAllowance.Text = ""
            view.btnCalculateSize.PerformClick()
            Assert.Equal("6.66667", view.txtMaxTwoThirdsMonthlyAllowance.Text)
            Assert.Equal("3.33333", view.txtMaxOneThirdMonthlyAllowance.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Copy shows one OK message naming the foods whose subcategories fall outside their active
    ''' window, and it leaves those foods out. The copy keeps the name "Child Standard", so the
    ''' uniqueness message shows until the rule is renamed.
    ''' </summary>
    <Fact()> Public Sub CopyLeavesOutFoodsOutsideTheirWindowAndFlagsTheName()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            ShellDriver.Pump()
            Dim texts As List(Of String) = ShellDriver.Answering(Sub() view.btnCopy.PerformClick(), DialogResult.OK)
            Assert.Single(texts)
            Assert.Contains("Juice / Frozen Concentrate", texts(0))
            Assert.Contains("Infant Formula / Soy-Based", texts(0))
            Dim copy As cFoodRule = view.CurrentFoodRule
            Assert.True(copy.isNew)
            Assert.Equal("Child Standard", copy.Name)
            Assert.Equal(New Date(2075, 12, 31), copy.EndDtDate)
            Assert.Equal({"Cheese / Cheddar", "Milk / Whole Milk"}, copy.cFoodRuleProdList.Select(Function(x) x.Name).ToArray())
            Assert.Contains("The Food Rule name must be unique.", driver.Messages)
            driver.Type(view.txtRuleName, "Child Standard 2027")
            Assert.DoesNotContain("The Food Rule name must be unique.", driver.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' The first rule, Child Standard, has participant profiles, so Delete only warns and removes
    ''' nothing. Infant Fully Breastfed has none, so it asks, and Yes moves it to the dataset's
    ''' deleted list.
    ''' </summary>
    <Fact()> Public Sub DeleteAsksAndRefusesARuleWithProfiles()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            Dim texts As List(Of String) = ShellDriver.Answering(Sub() view.baseNavigatorUserControl.btnDelete.PerformClick(), DialogResult.OK)
            Assert.Equal({"This Food Rule has participant profiles assigned and cannot be deleted."}, texts)
            Assert.Contains("Child Standard", RuleNames(view))
            view.baseNavigatorUserControl.btnNext.PerformClick()
            texts = ShellDriver.Answering(Sub() view.baseNavigatorUserControl.btnDelete.PerformClick(), DialogResult.Yes)
            Assert.Equal({"Are you sure you want to delete this Food Rule?"}, texts)
            Assert.Equal({"Child Standard"}, RuleNames(view))
            Assert.Equal("Infant Fully Breastfed", driver.Dataset.cFoodRuleDeletedList.Single().Name)
        End Using
    End Sub

    ''' <summary>
    ''' The status label's text is recorded on every change: Save shows "Saving Food Rules Data..."
    ''' and then "Ready".
    ''' </summary>
    <Fact()> Public Sub SaveSendsTheChangesAndKeepsTheRuleAfterARestart()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnNext.PerformClick()
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            driver.Type(view.txtRuleName, "Infant Breastfed")
            Dim statuses As New List(Of String)
            AddHandler driver.Shell.lblStatus.TextChanged, Sub() statuses.Add(driver.Shell.lblStatus.Text)
            driver.Save()
            Assert.Equal({"Saving Food Rules Data...", "Ready"}, statuses)
            ' The view is taken from the driver again after the save, not reused from before it.
            ' The screen returns to read-only, and the dataset has no pending changes.
            view = driver.FoodRules
            Assert.True(view.txtRuleName.ReadOnly)
            Assert.Equal("Infant Breastfed", view.CurrentFoodRule.Name)
            Assert.False(driver.Dataset.CheckIfSaveNeeded())
            ' Disposing the shell and starting again reloads from the store, so the renamed rule
            ' shows that the change persisted.
            driver.Shell.Dispose()
            driver.Start()
            Assert.Equal({"Child Standard", "Infant Breastfed"}, RuleNames(driver.FoodRules))
        End Using
    End Sub

    ''' <summary>
    ''' With a required-field message outstanding, Save shows the messages in one dialog, and the
    ''' stored first rule keeps its old name.
    ''' </summary>
    <Fact()> Public Sub SaveWithMessagesOutstandingShowsThemAndSavesNothing()
        Using driver As New ShellDriver()
            Dim view As FoodRuleView = driver.FoodRules
            view.baseNavigatorUserControl.btnEdit.PerformClick()
            driver.Type(view.txtRuleName, "")
            Dim texts As List(Of String) = ShellDriver.Answering(Sub() driver.Save(), DialogResult.OK)
            Assert.Contains("Rule Name is required.", texts.Single())
            Assert.Equal("Child Standard", TALMEBEX.StandIns.FoodManagementData.Load().FoodRules(0).Name)
        End Using
    End Sub

    ''' <summary>
    ''' The "Food Rule" permission is read when the screen opens. Without Add and Delete, those
    ''' buttons and Copy are off, while Edit still unlocks the grid. Without Edit, the Edit button
    ''' is off and the grid is read-only.
    ''' </summary>
    <Fact()> Public Sub RightsFromTheSecurityServiceGateAddEditDeleteCopyAndTheGrid()
        ShellDriver.UseFreshData(Sub(data)
                                     Dim access = data.Permissions.Single(Function(x) x.ViewName = "Food Rule")
                                     access.CanAdd = False
                                     access.CanDelete = False
                                 End Sub)
        Using driver As New ShellDriver(False)
            Dim navigator = driver.FoodRules.baseNavigatorUserControl
            Assert.Equal({False, True, False}, {navigator.btnAdd.Enabled, navigator.btnEdit.Enabled, navigator.btnDelete.Enabled})
            navigator.btnEdit.PerformClick()
            Assert.False(driver.FoodRules.btnCopy.Enabled)
            Assert.False(driver.FoodRules.grdFoods.ReadOnly)
        End Using
        ShellDriver.UseFreshData(Sub(data) data.Permissions.Single(Function(x) x.ViewName = "Food Rule").CanEdit = False)
        Using driver As New ShellDriver(False)
            Dim navigator = driver.FoodRules.baseNavigatorUserControl
            Assert.Equal({True, False, True}, {navigator.btnAdd.Enabled, navigator.btnEdit.Enabled, navigator.btnDelete.Enabled})
            Assert.True(driver.FoodRules.grdFoods.ReadOnly)
        End Using
    End Sub

End Class
