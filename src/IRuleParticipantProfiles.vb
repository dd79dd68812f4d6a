Option Strict On
Imports TALMEBEX.FoodRules.Interface.BusinessEntities

''' <summary>
''' FoodRules Module: IRuleParticipantProfiles Interface
''' </summary>
''' <remarks></remarks>
Public Interface IRuleParticipantProfiles
#Region " Methods "

    ''' <summary>
    ''' Called after the dataset is loaded or saved and the labels are built.
    ''' </summary>
    Sub BindData()

    ' sets the focus to some spot on the screen 
    Sub SetFocus()

#End Region

End Interface
