Namespace Global.TALMEBEX.FoodRules.Interface.BusinessEntities

    ''' <summary>
    ''' A participant profile assigned to a food rule.
    ''' </summary>
    Public Class cFoodRulePartProfile
        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal FDR_ID As Guid, ByVal PPro_ID As Guid)
            Me.isNew = isNew
            Me.FDR_ID = FDR_ID
            Me.PPro_ID = PPro_ID
        End Sub

        Public Property FDR_ID() As Guid
        Public Property PPro_ID() As Guid
        Public Property isNew() As Boolean
    End Class

    ''' <summary>
    ''' A food subcategory; Status is "A" while its product may be chosen for the rule shown.
    ''' </summary>
    Public Class cProductCategory
        Public Property ID() As Guid
        Public Property Name() As String
        Public Property Status() As String

        Public ReadOnly Property DisplayName() As String
            Get
                Return Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A participant profile (participant type and breastfeeding level); DisplayName is the
    ''' label that the Rule Participant Profiles screen builds from the code tables.
    ''' </summary>
    Public Class cParticipantProfile
        Public Property ID() As Guid
        Public Property ParticipantTypeCd() As String
        Public Property BFLevelCd() As String
        Public Property DisplayName() As String
        Public Property Status() As String
    End Class

End Namespace
