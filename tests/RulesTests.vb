Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.FoodRules.EntityTranslators
Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.FoodRuleController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.FoodManagement.BusinessObjects

''' <summary>
''' The rules that the screens' jobs rest on.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Flattens each validation result to Key:Message:Parameters, for example "Name:9001:Rule
    ''' Name", so a test can compare the whole set at once.
    ''' </summary>
    Private Shared Function Keys(ByVal target As Object) As String()
        Return Validation.Validate(target).Cast(Of WICValidationResult).Select(Function(x) x.Key & ":" & x.Message & ":" & String.Join(",", x.Parameters)).ToArray()
    End Function

    <Fact()> Public Sub StarredFieldsAndTheFoodsFieldsAreRequired()
        ' A fresh rule fails on its empty name and empty allowance.
        Dim rule As New cFoodRule(True, New DateTimeOffset(New Date(2075, 12, 31)))
        Assert.Equal({"Name:9001:Rule Name", "MaxConstraintNr:9001:Max Full Monthly Allowance"}, Keys(rule))
        ' A blank-space name still fails, and DateTimeOffset.MinValue counts as a missing end
        ' date.
        rule.Name = " "
        rule.MaxConstraintNr = 4
        rule.EndDt = DateTimeOffset.MinValue
        Assert.Equal({"Name:9001:Rule Name", "EndDt:9001:End Date"}, Keys(rule))
        rule.Name = "Rule"
        rule.EndDtDate = Date.Today
        Assert.Empty(Keys(rule))
        Dim food As New cFoodRuleProd(True, rule.ID)
        Assert.Equal({"Prod_ID:9001:Category / Subcategory", "NutritionalEqNr:9001:Nutritional Equivalent Coefficient"}, Keys(food))
        ' Text that does not parse leaves the coefficient empty; a valid number is rounded to five
        ' places, so 1.234567 becomes 1.23457.
        food.FormattedNutritionalEqNr = "x"
        Assert.False(food.NutritionalEqNr.HasValue)
        food.FormattedNutritionalEqNr = "1.234567"
        Assert.Equal(1.23457D, food.NutritionalEqNr)
    End Sub

    <Fact()> Public Sub AProductIsActiveFromItsFirstToItsLastDay()
        Dim product As New cProductReadOnly With {.EffectiveDt = New Date(2020, 1, 1), .EndDt = New Date(2024, 12, 31)}
        ' The product is "A" from its first day through the whole of its last day, even at 18:00,
        ' and "D" on either side.
        Assert.Equal({"D", "A", "A", "D"}, {New Date(2019, 12, 31), New Date(2020, 1, 1), New Date(2024, 12, 31, 18, 0, 0), New Date(2025, 1, 1)}.Select(Function(x) product.StatusUponEffectiveDate(x)).ToArray())
    End Sub

    ''' <summary>
    ''' A rule ending today is still active: the Food Rule screen's inactive filter leaves it out,
    ''' while the profiles combo lists it next to the other active rule.
    ''' </summary>
    <Fact()> Public Sub ARuleEndingTodayIsActiveOnBothScreens()
        ShellDriver.UseFreshData(Sub(data) data.FoodRules.Single(Function(x) x.Name = "Pregnant Woman 2018").EndDt = Date.Today)
        Using driver As New ShellDriver(False)
            Assert.Contains("Pregnant Woman 2018", driver.FoodRules.bsFoodRule.Cast(Of cFoodRule).Select(Function(x) x.Name))
            driver.FoodRules.rdoIncludeInactiveOnly.Checked = True
            Assert.Equal({"Woman Postpartum 2019"}, driver.FoodRules.bsFoodRule.Cast(Of cFoodRule).Select(Function(x) x.Name).ToArray())
            driver.ChooseNode("nodeRuleParticipantProfiles")
            Assert.Equal({"Woman Postpartum 2019"}, driver.Profiles.cboFoodRule.Items.Cast(Of cFoodRule).Select(Function(x) x.Name).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Loads the seed through the real translators, as the presenters do.
    ''' </summary>
    Private Shared Function Translators() As EntityTranslatorService
        ' The names map connects staff IDs to display names; the ID passed to FoodRuleTranslator
        ' maps to "Pat Jones", the user that a newly added rule is credited to.
        Dim service As New EntityTranslatorService()
        Dim names As New Dictionary(Of Guid, String) From {{New Guid("00000000-0000-0000-0000-00000000f001"), "Pat Jones"}, {New Guid("00000000-0000-0000-0000-00000000f002"), "Lee Smith"}}
        For Each translator As IEntityTranslator In New IEntityTranslator() {New FoodRulesDatasetTranslator(Guid.NewGuid()), New FoodRuleTranslator(New Guid("00000000-0000-0000-0000-00000000f001"), names),
                                                                           New FoodRuleProdTranslator(Guid.Empty, names), New FoodRulePartProfileTranslator(Guid.Empty, names),
                                                                           New ParticipantProfileTranslator(Guid.Empty, names), New ProductCategoryTranslator(Guid.Empty, names)}
            service.RegisterEntityTranslator(translator)
        Next
        Return service
    End Function

    <Fact()> Public Sub OnlyChangesAreSentAndTheServiceReplyBecomesTheData()
        ShellDriver.UseFreshData()
        Dim server As New TALMEBEX.FoodManagementProxyService.Services.FoodManagementProxyService()
        Dim translator As EntityTranslatorService = Translators()
        ' Data just translated from the server has nothing to save.
        Dim data As cFoodRulesDatasetEntity = translator.Translate(Of cFoodRulesDatasetEntity)(server.GetFoodRules())
        Assert.False(data.CheckIfSaveNeeded())
        Assert.Equal("Pat Jones", data.cFoodRuleList(0).LatestModifyUserName)

        Dim child As cFoodRule = data.cFoodRuleList.Single(Function(x) x.Name = "Child Standard")
        Dim infant As cFoodRule = data.cFoodRuleList.Single(Function(x) x.Name = "Infant Fully Breastfed")
        ' A new food that was never saved, placed straight in the deleted list, does not count as
        ' a change.
        Dim unsavedFood As New cFoodRuleProd(True, infant.ID)
        infant.cFoodRuleProdDeletedList.Add(unsavedFood)
        Assert.False(data.CheckIfSaveNeeded())
        child.cFoodRuleProdList(0).NutritionalEqNr = 5
        Dim removed As cFoodRuleProd = child.cFoodRuleProdList(1)
        child.cFoodRuleProdList.Remove(removed)
        child.cFoodRuleProdDeletedList.Add(removed)
        infant.cFoodRulePartProfileList.Add(New cFoodRulePartProfile(True, infant.ID, New Guid("00000000-0000-0000-0000-00000000d001")))
        Dim ended As cFoodRule = data.cFoodRuleList.Single(Function(x) x.Name = "Pregnant Woman 2018")
        data.cFoodRuleList.Remove(ended)
        data.cFoodRuleDeletedList.Add(ended)
        Dim added As New cFoodRule(True, New DateTimeOffset(New Date(2075, 12, 31))) With {.Name = "New Rule", .MaxConstraintNr = 3}
        data.cFoodRuleList.Add(added)
        Assert.True(data.CheckIfSaveNeeded())

        ' RemoveUnchanged prunes untouched children before translation. Child Standard goes as
        ' Unchanged with only its modified and deleted foods, Infant Fully Breastfed with only its
        ' added profile, the deleted rule with its food, and the unsaved deleted food not at all.
        data.RemoveUnchanged()
        Dim sent As FoodRulesDatasetEntity = translator.Translate(Of FoodRulesDatasetEntity)(data)
        Assert.Equal({"Child Standard:Unchanged:Modified,Deleted:", "Infant Fully Breastfed:Unchanged::Added", "New Rule:Added::", "Pregnant Woman 2018:Deleted:Unchanged:"},
                     sent.FoodRules.Select(Function(x) x.Name & ":" & x.State.ToString() & ":" & String.Join(",", x.Prods.Select(Function(p) p.State)) & ":" & String.Join(",", x.PartProfiles.Select(Function(p) p.State))).OrderBy(Function(x) x).ToArray())
        ' Product categories are never sent back.
        Assert.Empty(sent.ProductCategories)

        ' The reply is treated as the full data: the untouched Woman Postpartum 2019 comes back
        ' with its modifier, and Child Standard keeps three foods, with the edited coefficient at
        ' 5 and today's modify date.
        Dim saved As cFoodRulesDatasetEntity = translator.Translate(Of cFoodRulesDatasetEntity)(server.SaveFoodRules(sent))
        Assert.False(saved.CheckIfSaveNeeded())
        Assert.Equal({"Child Standard", "Infant Fully Breastfed", "New Rule", "Woman Postpartum 2019"}, saved.cFoodRuleList.Select(Function(x) x.Name).OrderBy(Function(x) x).ToArray())
        Dim savedChild As cFoodRule = saved.cFoodRuleList.Single(Function(x) x.Name = "Child Standard")
        Assert.Equal(3, savedChild.cFoodRuleProdList.Count)
        Assert.Equal(5D, savedChild.cFoodRuleProdList.Single(Function(x) x.ID = child.cFoodRuleProdList(0).ID).NutritionalEqNr)
        Assert.Equal(Date.Today, savedChild.LatestModifyDate.Value.Date)
        Assert.Equal(1, saved.cFoodRuleList.Single(Function(x) x.Name = "Infant Fully Breastfed").cFoodRulePartProfileList.Count)
        Assert.Equal("Lee Smith", saved.cFoodRuleList.Single(Function(x) x.Name = "Woman Postpartum 2019").LatestModifyUserName)
        Assert.Equal("Pat Jones", saved.cFoodRuleList.Single(Function(x) x.Name = "New Rule").LatestModifyUserName)
    End Sub

    ''' <summary>
    ''' Translating a pair of types with no registered translator throws InvalidOperationException.
    ''' </summary>
    <Fact()> Public Sub ATranslationWithNoTranslatorFails()
        Assert.Throws(Of InvalidOperationException)(Function() New EntityTranslatorService().Translate(Of FoodRuleRow)(New cFoodRule()))
    End Sub

End Class
