Namespace Global.TALMEBEX.FMViewModule.Constants

    Public Class WICConstants

        ''' <summary>
        ''' Which food rules a list shows. The screens name the same three filters differently, so
        ''' the names share values: current (active) rules end today or later, historical
        ''' (inactive) ones ended before today.
        ''' </summary>
        Public Enum FoodRuleListType
            CurrentFoodRules
            HistoricalFR
            All
            ActiveOnly = CurrentFoodRules
            InactiveOnly = HistoricalFR
            AllRules = All
            Active = CurrentFoodRules
            InActive = HistoricalFR
        End Enum

    End Class

End Namespace
