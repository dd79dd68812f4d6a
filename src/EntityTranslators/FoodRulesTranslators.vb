Imports TALMEBEX.FoodRules.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Services
Imports TALMEBEX.Services.FoodManagement.BusinessObjects

Namespace EntityTranslators

    ''' <summary>
    ''' The whole dataset: the client's rules, deleted rules, categories and profiles to the
    ''' service's dataset for this session, and back.
    ''' </summary>
    Public Class FoodRulesDatasetTranslator
        Inherits EntityMapperTranslator(Of cFoodRulesDatasetEntity, FoodRulesDatasetEntity)

        ''' <summary>
        ''' The session id stamped on every dataset this translator builds; it is fixed for the life
        ''' of the instance, so one instance serves one session.
        ''' </summary>
        Private ReadOnly _sessionId As Guid

        Public Sub New(ByVal sessionId As Guid)
            _sessionId = sessionId
        End Sub

        ''' <summary>
        ''' Live rules and deleted rules both go into the single FoodRules collection. Each live
        ''' rule keeps the row state its own translator computes, and each deleted rule is forced to
        ''' Deleted afterwards. Categories and profiles are passed through with no deletion
        ''' handling.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cFoodRulesDatasetEntity) As FoodRulesDatasetEntity
            Dim result As New FoodRulesDatasetEntity With {.SessionID = _sessionId}
            ' service.Translate reaches FoodRuleTranslator.BusinessToService, which sets the
            ' rule's row state and adds its food and profile-link rows.
            result.FoodRules.AddRange(value.cFoodRuleList.Select(Function(x) service.Translate(Of FoodRuleRow)(x)))
            For Each rule As cFoodRule In value.cFoodRuleDeletedList
                Dim deleted As FoodRuleRow = service.Translate(Of FoodRuleRow)(rule)
                ' This overwrites the Added, Modified or Unchanged state set by the rule
                ' translator. Deleted rules are not filtered by isNew, so every entry in
                ' cFoodRuleDeletedList is sent as Deleted.
                deleted.State = DataRowState.Deleted
                result.FoodRules.Add(deleted)
            Next
            result.ProductCategories.AddRange(value.cProductCategoryList.Select(Function(x) service.Translate(Of ProductCategoryRow)(x)))
            result.ParticipantProfiles.AddRange(value.cParticipantProfileList.Select(Function(x) service.Translate(Of ParticipantProfileRow)(x)))
            Return result
        End Function

        ''' <summary>
        ''' Fills only the three client lists from the dataset. SessionID is not read and nothing is
        ''' added to cFoodRuleDeletedList, so a dataset coming back carries no pending deletions.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As FoodRulesDatasetEntity) As cFoodRulesDatasetEntity
            Dim result As New cFoodRulesDatasetEntity
            result.cFoodRuleList.AddRange(value.FoodRules.Select(Function(x) service.Translate(Of cFoodRule)(x)))
            result.cProductCategoryList.AddRange(value.ProductCategories.Select(Function(x) service.Translate(Of cProductCategory)(x)))
            result.cParticipantProfileList.AddRange(value.ParticipantProfiles.Select(Function(x) service.Translate(Of cParticipantProfile)(x)))
            Return result
        End Function

    End Class

    ''' <summary>
    ''' A rule with its foods and profile links. Rows sent to the service carry their state and
    ''' the signed-in staff member; rows coming back get the modifying user's name.
    ''' </summary>
    Public Class FoodRuleTranslator
        Inherits EntityMapperTranslator(Of cFoodRule, FoodRuleRow)

        ''' <summary>
        ''' The signed-in staff member's id, written as LatestModifyStfpID on every rule row sent,
        ''' whether or not that rule changed.
        ''' </summary>
        Private ReadOnly _stfpId As Guid
        ''' <summary>
        ''' Maps staff ids to display names for rows coming back. It may be Nothing, and
        ''' ServiceToBusiness checks for that before any lookup.
        ''' </summary>
        Private ReadOnly _userNames As Dictionary(Of Guid, String)

        Public Sub New(ByVal stfpId As Guid, ByVal userNames As Dictionary(Of Guid, String))
            _stfpId = stfpId
            _userNames = userNames
        End Sub

        ''' <summary>
        ''' Copies the rule's fields, then its foods and profile links. Both dates are cut to their
        ''' Date part, so any time of day is dropped. The state comes from RowState: for example,
        ''' isNew False with IsDirty True gives Modified.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cFoodRule) As FoodRuleRow
            Dim row As New FoodRuleRow With {.ID = value.ID, .Name = value.Name, .MaxConstraintNr = value.MaxConstraintNr,
                                             .Partial1ConstraintNr = value.Partial1ConstraintNr, .Partial2ConstraintNr = value.Partial2ConstraintNr,
                                             .EffectiveDt = value.EffectiveDt.Date, .EndDt = value.EndDt.Date, .LatestModifyDate = value.LatestModifyDate,
                                             .LatestModifyStfpID = _stfpId, .State = RowState(value.isNew, value.IsDirty)}
            ' Live foods keep the state that FoodRuleProdTranslator computes from each food's own
            ' flags.
            row.Prods.AddRange(value.cFoodRuleProdList.Select(Function(x) service.Translate(Of FoodRuleProdRow)(x)))
            ' Deleted foods still flagged isNew are left out, so only foods that were not new are
            ' sent as Deleted.
            For Each food As cFoodRuleProd In value.cFoodRuleProdDeletedList.Where(Function(x) Not x.isNew)
                Dim deleted As FoodRuleProdRow = service.Translate(Of FoodRuleProdRow)(food)
                deleted.State = DataRowState.Deleted
                row.Prods.Add(deleted)
            Next
            row.PartProfiles.AddRange(value.cFoodRulePartProfileList.Select(Function(x) service.Translate(Of FoodRulePartProfileRow)(x)))
            ' Deleted profile links are not filtered by isNew, so each one is sent as Deleted.
            For Each link As cFoodRulePartProfile In value.cFoodRulePartProfileDeletedList
                Dim deleted As FoodRulePartProfileRow = service.Translate(Of FoodRulePartProfileRow)(link)
                deleted.State = DataRowState.Deleted
                row.PartProfiles.Add(deleted)
            Next
            Return row
        End Function

        ''' <summary>
        ''' Builds the client rule from a service row. Each date becomes a DateTimeOffset built from
        ''' the row's date part, using the offset DateTimeOffset picks for that Date's Kind.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As FoodRuleRow) As cFoodRule
            Dim rule As New cFoodRule With {.ID = value.ID, .Name = value.Name, .MaxConstraintNr = value.MaxConstraintNr,
                                            .Partial1ConstraintNr = value.Partial1ConstraintNr, .Partial2ConstraintNr = value.Partial2ConstraintNr,
                                            .EffectiveDt = New DateTimeOffset(value.EffectiveDt.Date), .EndDt = New DateTimeOffset(value.EndDt.Date),
                                            .LatestModifyDate = value.LatestModifyDate}
            Dim userName As String = Nothing
            ' The name is set only when the dictionary exists and holds the row's staff id.
            ' Otherwise LatestModifyUserName keeps whatever value the new rule starts with.
            If _userNames IsNot Nothing AndAlso _userNames.TryGetValue(value.LatestModifyStfpID, userName) Then rule.LatestModifyUserName = userName
            rule.cFoodRuleProdList.AddRange(value.Prods.Select(Function(x) service.Translate(Of cFoodRuleProd)(x)))
            rule.cFoodRulePartProfileList.AddRange(value.PartProfiles.Select(Function(x) service.Translate(Of cFoodRulePartProfile)(x)))
            ' Set after every field and child list is filled, so the loaded rule leaves here with
            ' IsDirty False.
            rule.IsDirty = False
            Return rule
        End Function

        ''' <summary>
        ''' Shared by the food and profile-link translators. isNew takes precedence: (True, either
        ''' value) gives Added, (False, True) gives Modified, and (False, False) gives Unchanged.
        ''' </summary>
        Friend Shared Function RowState(ByVal isNew As Boolean, ByVal isDirty As Boolean) As DataRowState
            If isNew Then Return DataRowState.Added
            Return If(isDirty, DataRowState.Modified, DataRowState.Unchanged)
        End Function

    End Class

    ''' <summary>
    ''' A food of a rule.
    ''' </summary>
    Public Class FoodRuleProdTranslator
        Inherits EntityMapperTranslator(Of cFoodRuleProd, FoodRuleProdRow)

        Public Sub New(ByVal stfpId As Guid, ByVal userNames As Dictionary(Of Guid, String))
        End Sub

        ''' <summary>
        ''' The client property Prod_ID maps to the row's ProdID. The row state comes from the
        ''' food's own isNew and IsDirty through RowState.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cFoodRuleProd) As FoodRuleProdRow
            Return New FoodRuleProdRow With {.ID = value.ID, .FoodRuleID = value.FoodRuleID, .ProdID = value.Prod_ID,
                                             .NutritionalEqNr = value.NutritionalEqNr, .State = FoodRuleTranslator.RowState(value.isNew, value.IsDirty)}
        End Function

        ''' <summary>
        ''' A loaded food starts with IsDirty False, the same as a loaded rule.
        ''' </summary>
        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As FoodRuleProdRow) As cFoodRuleProd
            Return New cFoodRuleProd With {.ID = value.ID, .FoodRuleID = value.FoodRuleID, .Prod_ID = value.ProdID,
                                           .NutritionalEqNr = value.NutritionalEqNr, .IsDirty = False}
        End Function

    End Class

    ''' <summary>
    ''' A participant profile assigned to a rule.
    ''' </summary>
    Public Class FoodRulePartProfileTranslator
        Inherits EntityMapperTranslator(Of cFoodRulePartProfile, FoodRulePartProfileRow)

        Public Sub New(ByVal stfpId As Guid, ByVal userNames As Dictionary(Of Guid, String))
        End Sub

        ''' <summary>
        ''' Links have no modified state, because RowState is always given isDirty False. A link is
        ''' therefore Added when new and Unchanged otherwise. It carries no ID of its own;
        ''' FoodRuleID and PProID identify it.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cFoodRulePartProfile) As FoodRulePartProfileRow
            Return New FoodRulePartProfileRow With {.FoodRuleID = value.FDR_ID, .PProID = value.PPro_ID,
                                                    .State = FoodRuleTranslator.RowState(value.isNew, False)}
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As FoodRulePartProfileRow) As cFoodRulePartProfile
            ' The link is rebuilt from its two ids alone.
            Return New cFoodRulePartProfile(False, value.FoodRuleID, value.PProID)
        End Function

    End Class

    Public Class ParticipantProfileTranslator
        Inherits EntityMapperTranslator(Of cParticipantProfile, ParticipantProfileRow)

        Public Sub New(ByVal stfpId As Guid, ByVal userNames As Dictionary(Of Guid, String))
        End Sub

        ''' <summary>
        ''' Profiles are copied field by field and get no row state, so they are sent with whatever
        ''' State a new row has.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cParticipantProfile) As ParticipantProfileRow
            Return New ParticipantProfileRow With {.ID = value.ID, .ParticipantTypeCd = value.ParticipantTypeCd, .BFLevelCd = value.BFLevelCd, .Status = value.Status}
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ParticipantProfileRow) As cParticipantProfile
            Return New cParticipantProfile With {.ID = value.ID, .ParticipantTypeCd = value.ParticipantTypeCd, .BFLevelCd = value.BFLevelCd, .Status = value.Status}
        End Function

    End Class

    Public Class ProductCategoryTranslator
        Inherits EntityMapperTranslator(Of cProductCategory, ProductCategoryRow)

        Public Sub New(ByVal stfpId As Guid, ByVal userNames As Dictionary(Of Guid, String))
        End Sub

        ''' <summary>
        ''' Categories carry only ID and Name and, like profiles, get no row state.
        ''' </summary>
        Protected Overrides Function BusinessToService(ByVal service As IEntityTranslatorService, ByVal value As cProductCategory) As ProductCategoryRow
            Return New ProductCategoryRow With {.ID = value.ID, .Name = value.Name}
        End Function

        Protected Overrides Function ServiceToBusiness(ByVal service As IEntityTranslatorService, ByVal value As ProductCategoryRow) As cProductCategory
            Return New cProductCategory With {.ID = value.ID, .Name = value.Name}
        End Function

    End Class

End Namespace
