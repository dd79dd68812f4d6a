Imports System.ComponentModel
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace Global.TALMEBEX.FoodRules.Interface.BusinessEntities

    ''' <summary>
    ''' A food of a rule: a product subcategory and its nutritional equivalent coefficient, both
    ''' required (message 9001).
    ''' </summary>
    <HasSelfValidation()> _
    Public Class cFoodRuleProd
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Raised only from Changed, for Prod_ID and NutritionalEqNr. Edits made through
        ''' FormattedNutritionalEqNr arrive under the name NutritionalEqNr.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _prodID As Guid
        ''' <summary>
        ''' Nullable so that "not entered" differs from 0. Validation requires only HasValue, so a
        ''' coefficient of 0 passes.
        ''' </summary>
        Private _nutritionalEqNr As Decimal?

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each call makes a new ID. Direct assignment leaves the food not dirty; its Name is
        ''' outside change tracking.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal foodRuleID As Guid)
            Me.isNew = isNew
            ID = Guid.NewGuid()
            Me.FoodRuleID = foodRuleID
        End Sub

        Public Property ID() As Guid
        Public Property FoodRuleID() As Guid
        Public Property isNew() As Boolean
        Public Property IsDirty() As Boolean

        ''' <summary>
        ''' The subcategory's name, filled in from the product categories.
        ''' </summary>
        Public Property Name() As String

        Public Property Prod_ID() As Guid
            Get
                Return _prodID
            End Get
            Set(ByVal value As Guid)
                If value = _prodID Then Return
                _prodID = value
                Changed("Prod_ID")
            End Set
        End Property

        Public Property NutritionalEqNr() As Decimal?
            Get
                Return _nutritionalEqNr
            End Get
            Set(ByVal value As Decimal?)
                ' Nothing equals Nothing, and 1.5 equals 1.50000, so re-entering the same number
                ' does not mark the food dirty.
                If Object.Equals(value, _nutritionalEqNr) Then Return
                _nutritionalEqNr = value
                Changed("NutritionalEqNr")
            End Set
        End Property

        ''' <summary>
        ''' The coefficient as the grid shows and takes it, to 5 decimal places; blank or not a
        ''' number leaves it empty.
        ''' </summary>
        Public Property FormattedNutritionalEqNr() As String
            Get
                ' "N5" uses the current culture, so in en-US 1234.5 shows as "1,234.50000".
                Return If(NutritionalEqNr.HasValue, NutritionalEqNr.Value.ToString("N5"), String.Empty)
            End Get
            Set(ByVal value As String)
                Dim number As Decimal
                ' TryParse uses the current culture and accepts the grouped text that the getter
                ' produces. "0.1234567" stores 0.12346; "abc" or blank stores Nothing, which
                ' CheckRequired then reports.
                If Decimal.TryParse(value, number) Then
                    NutritionalEqNr = Math.Round(number, 5)
                Else
                    NutritionalEqNr = Nothing
                End If
            End Set
        End Property

        <SelfValidation()> _
        Private Sub CheckRequired(ByVal results As ValidationResults)
            ' Guid.Empty means no subcategory has been chosen.
            If Prod_ID = Guid.Empty Then
                results.AddResult(New WICValidationResult(New List(Of String) From {"Category / Subcategory"}, "9001", Me, "Prod_ID", Nothing, Nothing))
            End If
            If Not NutritionalEqNr.HasValue Then
                results.AddResult(New WICValidationResult(New List(Of String) From {"Nutritional Equivalent Coefficient"}, "9001", Me, "NutritionalEqNr", Nothing, Nothing))
            End If
        End Sub

        Private Sub Changed(ByVal propertyName As String)
            ' IsDirty is set before the event, and nothing here clears it.
            IsDirty = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
