Imports System.ComponentModel
Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace Global.TALMEBEX.FoodRules.Interface.BusinessEntities

    ''' <summary>
    ''' A food rule: its monthly allowances, its dates, its foods and the participant profiles
    ''' assigned to it. Its rules: the fields starred on the screen are required (message 9001); an allowance of 0 counts as not given.
    ''' </summary>
    <HasSelfValidation()> _
    Public Class cFoodRule
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' PropertyChanged is raised only from SetValue, so it fires for Name, the three allowances
        ''' and the two dates, and only when the stored value really changes. The Rounded and Date
        ''' wrapper properties raise it under the underlying property's name, not their own.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Starts empty rather than Nothing. CheckRequired treats empty and whitespace-only names
        ''' alike as missing.
        ''' </summary>
        Private _name As String = String.Empty
        Private _maxConstraintNr As Decimal
        Private _partial1ConstraintNr As Decimal
        Private _partial2ConstraintNr As Decimal
        ''' <summary>
        ''' Both date fields default to DateTimeOffset.MinValue on a rule built with the
        ''' parameterless constructor. CheckRequired reports that value as a missing date.
        ''' </summary>
        Private _effectiveDt As DateTimeOffset
        Private _endDt As DateTimeOffset

        ''' <summary>
        ''' Leaves ID as Guid.Empty, isNew False and both dates at MinValue, so the rule fails the
        ''' date checks until its dates are assigned.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A rule made on the screen: a new ID, effective today, ending on the default end date.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal defaultEndDate As DateTimeOffset)
            ' Fields are set directly rather than through the properties, so a freshly made rule
            ' is not IsDirty and raises no PropertyChanged. HasChanges still reports it through
            ' isNew.
            Me.isNew = isNew
            ID = Guid.NewGuid()
            _effectiveDt = New DateTimeOffset(Date.Today)
            _endDt = defaultEndDate
        End Sub

        Public Property ID() As Guid
        Public Property isNew() As Boolean
        Public Property IsDirty() As Boolean
        Public Property LatestModifyDate() As Date?
        Public Property LatestModifyUserName() As String
        ''' <summary>
        ''' Removed children go to the deleted lists rather than vanishing. HasChanges counts a
        ''' deleted food only if it was not new, while any deleted profile link counts.
        ''' </summary>
        Public Property cFoodRuleProdList() As New ClientList(Of cFoodRuleProd)
        Public Property cFoodRuleProdDeletedList() As New ClientList(Of cFoodRuleProd)
        Public Property cFoodRulePartProfileList() As New ClientList(Of cFoodRulePartProfile)
        Public Property cFoodRulePartProfileDeletedList() As New ClientList(Of cFoodRulePartProfile)

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                SetValue(_name, value, "Name")
            End Set
        End Property

        ''' <summary>
        ''' "A" while the rule ends today or later, "D" once it has ended.
        ''' </summary>
        Public ReadOnly Property Status() As String
            Get
                ' Only the date parts are compared. An EndDt of today at any time gives "A";
                ' yesterday gives "D".
                Return If(EndDt.Date >= Date.Today, "A", "D")
            End Get
        End Property

        Public Property MaxConstraintNr() As Decimal
            Get
                Return _maxConstraintNr
            End Get
            Set(ByVal value As Decimal)
                SetValue(_maxConstraintNr, value, "MaxConstraintNr")
            End Set
        End Property

        Public Property Partial1ConstraintNr() As Decimal
            Get
                Return _partial1ConstraintNr
            End Get
            Set(ByVal value As Decimal)
                SetValue(_partial1ConstraintNr, value, "Partial1ConstraintNr")
            End Set
        End Property

        Public Property Partial2ConstraintNr() As Decimal
            Get
                Return _partial2ConstraintNr
            End Get
            Set(ByVal value As Decimal)
                SetValue(_partial2ConstraintNr, value, "Partial2ConstraintNr")
            End Set
        End Property

        ''' <summary>
        ''' The allowances as the screen shows and takes them, to 5 decimal places.
        ''' </summary>
        Public Property RoundedMaxConstraintNr() As Decimal
            Get
                ' Math.Round uses its default midpoint-to-even rule, so 0.123445 is shown as
                ' 0.12344 and 0.123455 as 0.12346.
                Return Rounded(MaxConstraintNr)
            End Get
            Set(ByVal value As Decimal)
                ' The value is rounded before SetValue compares it. If 2.5 is stored and 2.500001
                ' is entered, it rounds to 2.50000, which equals 2.5, so IsDirty and
                ' PropertyChanged are left alone.
                MaxConstraintNr = Rounded(value)
            End Set
        End Property

        Public Property RoundedPartial1ConstraintNr() As Decimal
            Get
                Return Rounded(Partial1ConstraintNr)
            End Get
            Set(ByVal value As Decimal)
                Partial1ConstraintNr = Rounded(value)
            End Set
        End Property

        Public Property RoundedPartial2ConstraintNr() As Decimal
            Get
                Return Rounded(Partial2ConstraintNr)
            End Get
            Set(ByVal value As Decimal)
                Partial2ConstraintNr = Rounded(value)
            End Set
        End Property

        Public Property EffectiveDt() As DateTimeOffset
            Get
                Return _effectiveDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_effectiveDt, value, "EffectiveDt")
            End Set
        End Property

        Public Property EndDt() As DateTimeOffset
            Get
                Return _endDt
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(_endDt, value, "EndDt")
            End Set
        End Property

        ''' <summary>
        ''' The dates as the screen's date pickers bind them.
        ''' </summary>
        Public Property EffectiveDtDate() As Date
            Get
                Return EffectiveDt.Date
            End Get
            Set(ByVal value As Date)
                ' value.Date drops the picker's time of day, so two entries for the same day
                ' compare equal in SetValue and do not mark the rule dirty.
                EffectiveDt = New DateTimeOffset(value.Date)
            End Set
        End Property

        Public Property EndDtDate() As Date
            Get
                Return EndDt.Date
            End Get
            Set(ByVal value As Date)
                EndDt = New DateTimeOffset(value.Date)
            End Set
        End Property

        ''' <summary>
        ''' True when the rule, or one of its foods or profile links, must be saved.
        ''' </summary>
        Public ReadOnly Property HasChanges() As Boolean
            Get
                ' Profile links have no IsDirty, so only new ones count in the live list. Example:
                ' a loaded rule whose only change is an existing profile link moved to the deleted
                ' list still returns True.
                Return isNew OrElse IsDirty OrElse
                       cFoodRuleProdList.Any(Function(x) x.isNew OrElse x.IsDirty) OrElse
                       cFoodRuleProdDeletedList.Any(Function(x) Not x.isNew) OrElse
                       cFoodRulePartProfileList.Any(Function(x) x.isNew) OrElse
                       cFoodRulePartProfileDeletedList.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Drops the unchanged foods and profile links.
        ''' </summary>
        Public Sub RemoveUnchanged()
            ' Keeps foods that are new or edited, and only new profile links. The deleted lists
            ' are not touched, so removals still reach the save.
            cFoodRuleProdList.RemoveAll(Function(x) Not x.isNew AndAlso Not x.IsDirty)
            cFoodRulePartProfileList.RemoveAll(Function(x) Not x.isNew)
        End Sub

        ''' <summary>
        ''' A new rule with this rule's name, allowances and foods, effective today and ending on
        ''' the default end date. Profiles are not copied.
        ''' </summary>
        ''' <param name="stfpID">The staff member making the copy.</param>
        Public Function CloneMe(ByVal stfpID As Guid, ByVal defaultEndDate As DateTimeOffset) As cFoodRule
            ' The constructor gives the copy a fresh ID, isNew True and today's effective date.
            ' The property assignments below then mark it IsDirty whenever a value differs from
            ' its default.
            Dim clone As New cFoodRule(True, defaultEndDate)
            clone.Name = Name
            clone.MaxConstraintNr = MaxConstraintNr
            clone.Partial1ConstraintNr = Partial1ConstraintNr
            clone.Partial2ConstraintNr = Partial2ConstraintNr
            For Each food As cFoodRuleProd In cFoodRuleProdList
                ' Each copied food gets its own new ID and points at the clone's ID. Setting
                ' Prod_ID and NutritionalEqNr marks the copy dirty. Foods in the deleted list are
                ' not copied.
                Dim copy As New cFoodRuleProd(True, clone.ID)
                copy.Prod_ID = food.Prod_ID
                copy.Name = food.Name
                copy.NutritionalEqNr = food.NutritionalEqNr
                clone.cFoodRuleProdList.Add(copy)
            Next
            Return clone
        End Function

        ''' <summary>
        ''' Run by Enterprise Library self-validation. Each missing field adds its own 9001 result,
        ''' so a blank name and a zero allowance give two messages.
        ''' </summary>
        <SelfValidation()> _
        Private Sub CheckRequired(ByVal results As ValidationResults)
            If String.IsNullOrWhiteSpace(Name) Then results.AddResult(Required("Rule Name", "Name"))
            ' Negative values are reported too. The two partial allowances are not checked here
            ' and may stay 0.
            If MaxConstraintNr <= 0 Then results.AddResult(Required("Max Full Monthly Allowance", "MaxConstraintNr"))
            ' Only the unset MinValue counts as missing, so any real date passes this check.
            If EffectiveDt = DateTimeOffset.MinValue Then results.AddResult(Required("Effective Date", "EffectiveDt"))
            If EndDt = DateTimeOffset.MinValue Then results.AddResult(Required("End Date", "EndDt"))
        End Sub

        Private Function Required(ByVal label As String, ByVal key As String) As WICValidationResult
            ' The label list fills message 9001's text, and key names the property the result is
            ' attached to.
            Return New WICValidationResult(New List(Of String) From {label}, "9001", Me, key, Nothing, Nothing)
        End Function

        Private Shared Function Rounded(ByVal value As Decimal) As Decimal
            Return Math.Round(value, 5)
        End Function

        ''' <summary>
        ''' Object.Equals compares boxed values: Decimal 2.5 equals 2.50000, and strings compare
        ''' case-sensitively. IsDirty is set before the event, so handlers already see the rule as
        ''' dirty. Nothing here ever resets IsDirty.
        ''' </summary>
        Private Sub SetValue(Of T)(ByRef field As T, ByVal value As T, ByVal propertyName As String)
            If Object.Equals(field, value) Then Return
            field = value
            IsDirty = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
