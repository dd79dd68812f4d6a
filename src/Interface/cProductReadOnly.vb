Namespace Global.TALMEBEX.FoodRuleController.Interface.BusinessEntities

    ''' <summary>
    ''' A product (food subcategory) with the window in which it may be issued.
    ''' </summary>
    Public Class cProductReadOnly
        Public Property ID() As Guid
        Public Property Name() As String
        Public Property EffectiveDt() As Date
        Public Property EndDt() As Date

        ''' <summary>
        ''' "A" when the date falls inside the product's window, else "D".
        ''' </summary>
        Public Function StatusUponEffectiveDate(ByVal effectiveDate As Date) As String
            Return If(effectiveDate.Date >= EffectiveDt.Date AndAlso effectiveDate.Date <= EndDt.Date, "A", "D")
        End Function
    End Class

End Namespace
