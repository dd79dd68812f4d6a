Option Strict On
Imports TALMEBEX.FoodRules.Interface.BusinessEntities

''' <summary>
''' FoodRules Module: IFoodRuleView Interface
''' </summary>
''' <remarks></remarks>
Public Interface IFoodRuleView
#Region " Methods "

    ''' <summary>
    ''' Rebinds the view to the presenter's current data.
    ''' </summary>
    Sub BindData()

    ' MUST prepare the View for saving the CurrentWICParticipant.  Will set all DataSources to Nothing,
    ' Save the Current Selected Item in the DataGrid and EndCurrentEdit on all DataSources.
    Sub PrepareToSave()

    Sub PrepareToClose()

    Sub MakeReadOnly(ByVal value As Boolean)

    ' sets the focus to some spot on the screen 
    Sub SetFocus()

#End Region

#Region " Properties: Read Only and Read Only on Current Participant "

    ''' <summary>
    ''' Lets the presenter read the rule and product currently selected in the view.
    ''' </summary>
    ReadOnly Property CurrentFoodRule() As cFoodRule

    ReadOnly Property CurrentFoodRuleProd() As cFoodRuleProd

#End Region

End Interface
