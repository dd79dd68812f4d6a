Imports System.Xml.Serialization

Namespace Global.TALMEBEX.Services.FoodManagement.BusinessObjects

    ''' <summary>
    ''' The food-management service's side of the Food Rules dataset: the rules with their foods
    ''' and profile links, and the product categories and participant profiles they refer to.
    ''' Rows sent to the service carry their State (Added, Modified, Deleted or Unchanged).
    ''' </summary>
    Public Class FoodRulesDatasetEntity
        Public Property SessionID() As Guid
        Public Property FoodRules() As New List(Of FoodRuleRow)
        Public Property ProductCategories() As New List(Of ProductCategoryRow)
        Public Property ParticipantProfiles() As New List(Of ParticipantProfileRow)
    End Class

    Public Class FoodRuleRow
        Public Property ID() As Guid
        Public Property Name() As String
        Public Property MaxConstraintNr() As Decimal
        Public Property Partial1ConstraintNr() As Decimal
        Public Property Partial2ConstraintNr() As Decimal
        Public Property EffectiveDt() As Date
        Public Property EndDt() As Date
        Public Property LatestModifyDate() As Date?
        Public Property LatestModifyStfpID() As Guid
        Public Property Prods() As New List(Of FoodRuleProdRow)
        Public Property PartProfiles() As New List(Of FoodRulePartProfileRow)
        <XmlIgnore()> Public Property State() As DataRowState = DataRowState.Unchanged
    End Class

    Public Class FoodRuleProdRow
        Public Property ID() As Guid
        Public Property FoodRuleID() As Guid
        Public Property ProdID() As Guid
        Public Property NutritionalEqNr() As Decimal?
        <XmlIgnore()> Public Property State() As DataRowState = DataRowState.Unchanged
    End Class

    Public Class FoodRulePartProfileRow
        Public Property FoodRuleID() As Guid
        Public Property PProID() As Guid
        <XmlIgnore()> Public Property State() As DataRowState = DataRowState.Unchanged
    End Class

    Public Class ProductCategoryRow
        Public Property ID() As Guid
        Public Property Name() As String
    End Class

    Public Class ParticipantProfileRow
        Public Property ID() As Guid
        Public Property ParticipantTypeCd() As String
        Public Property BFLevelCd() As String
        Public Property Status() As String
    End Class

End Namespace

Namespace Global.TALMEBEX.FoodManagementProxyService

    ''' <summary>
    ''' The food-management server's Food Rules calls.
    ''' </summary>
    Public Interface IFoodManagementProxyService
        ''' <summary>Returns the whole stored Food Rules dataset.</summary>
        Function GetFoodRules() As TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity
        ''' <summary>Applies the added, modified and deleted rows, stamps modify date and user, and returns the whole stored dataset.</summary>
        Function SaveFoodRules(ByVal data As TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity) As TALMEBEX.Services.FoodManagement.BusinessObjects.FoodRulesDatasetEntity
    End Interface

End Namespace
