Imports TALMEBEX.Infrastructure.Interface

Namespace Global.TALMEBEX.FoodRules.Interface.BusinessEntities

    ''' <summary>
    ''' The Food Rules data that both screens work on: the rules with their foods and profile
    ''' links, the rules deleted since the last save, and the categories and profiles they use.
    ''' </summary>
    Public Class cFoodRulesDatasetEntity
        Public Property cFoodRuleList() As New ClientList(Of cFoodRule)
        Public Property cFoodRuleDeletedList() As New ClientList(Of cFoodRule)
        Public Property cProductCategoryList() As New ClientList(Of cProductCategory)
        Public Property cParticipantProfileList() As New ClientList(Of cParticipantProfile)

        ''' <summary>
        ''' True when a rule was deleted, or a rule or one of its foods or profile links was added,
        ''' changed or removed.
        ''' </summary>
        Public Function CheckIfSaveNeeded() As Boolean
            Return cFoodRuleDeletedList.Count > 0 OrElse cFoodRuleList.Any(Function(x) x.HasChanges)
        End Function

        ''' <summary>
        ''' Drops everything unchanged, so that only the changes go to the service.
        ''' </summary>
        Public Sub RemoveUnchanged()
            cFoodRuleList.RemoveAll(Function(x) Not x.HasChanges)
            For Each rule As cFoodRule In cFoodRuleList
                rule.RemoveUnchanged()
            Next
            cProductCategoryList.Clear()
            cParticipantProfileList.Clear()
        End Sub
    End Class

End Namespace
