<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FoodRuleView
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Navigator_Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        Me.txtRuleName = New System.Windows.Forms.TextBox()
        Me.bsFoodRule = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblRuleName = New System.Windows.Forms.Label()
        Me.txtMaxTwoThirdsMonthlyAllowance = New System.Windows.Forms.TextBox()
        Me.txtMaxOneThirdMonthlyAllowance = New System.Windows.Forms.TextBox()
        Me.txtMaxFullMonthlyAllowance = New System.Windows.Forms.TextBox()
        Me.lblMaxFullMonthlyAllowance = New System.Windows.Forms.Label()
        Me.lblMaxTwoThirdsMonthlyAllowance = New System.Windows.Forms.Label()
        Me.lblMaxOneThirdMonthlyAllowance = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoIncludeActiveOnly = New System.Windows.Forms.RadioButton()
        Me.rdoIncludeAll = New System.Windows.Forms.RadioButton()
        Me.rdoIncludeInactiveOnly = New System.Windows.Forms.RadioButton()
        Me.lblEffectiveDate = New System.Windows.Forms.Label()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.btnCalculateSize = New System.Windows.Forms.Button()
        Me.btnRemoveRow = New System.Windows.Forms.Button()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.grdFoods = New TALMEBEX.Infrastructure.Control.WICDataGridView()
        Me.cboSubcategory = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.txtNutritionalEqCo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bsProduct = New System.Windows.Forms.BindingSource(Me.components)
        Me.hlpHelp = New System.Windows.Forms.HelpProvider()
        Me.grpInclude = New System.Windows.Forms.GroupBox()
        Me.dtmEndDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.dtmEffectiveDate = New TALMEBEX.Infrastructure.Control.WICDateTimePicker()
        Me.btnCopy = New System.Windows.Forms.Button()
        CType(Me.bsFoodRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdFoods, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsProduct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInclude.SuspendLayout()
        Me.SuspendLayout()
        '
        'baseNavigatorUserControl
        '
        Me.baseNavigatorUserControl.NavigatorAddIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = True
        Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = True
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = True
        Me.baseNavigatorUserControl.NavigatorLabelText = "Food Rule"
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "LatestModifyDate", True))
        Me.extBase.SetNeverResize(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.lblmodifiedDate.UseMnemonic = False
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "LatestModifyUserName", True))
        Me.extBase.SetNeverResize(Me.lblModifiedUser, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.UseMnemonic = False
        '
        'txtFocus
        '
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.GenericString)
        '
        'txtRuleName
        '
        Me.extBase.SetCanBeNegative(Me.txtRuleName, False)
        Me.txtRuleName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "Name", True))
        Me.extBase.SetIntegerLength(Me.txtRuleName, CType(0, Byte))
        Me.txtRuleName.Location = New System.Drawing.Point(162, 67)
        Me.txtRuleName.MaxLength = 50
        Me.txtRuleName.Name = "txtRuleName"
        Me.txtRuleName.Size = New System.Drawing.Size(297, 20)
        Me.txtRuleName.TabIndex = 1
        Me.extBase.SetValueType(Me.txtRuleName, TALMEBEX.Infrastructure.Control.AcceptedType.GenericString)
        '
        'bsFoodRule
        '
        Me.bsFoodRule.DataMember = "cFoodRuleList"
        Me.bsFoodRule.DataSource = GetType(TALMEBEX.FoodRules.Interface.BusinessEntities.cFoodRulesDatasetEntity)
        '
        'lblRuleName
        '
        Me.lblRuleName.ForeColor = System.Drawing.Color.Red
        Me.lblRuleName.Location = New System.Drawing.Point(73, 68)
        Me.lblRuleName.Name = "lblRuleName"
        Me.extBase.SetNeverResize(Me.lblRuleName, False)
        Me.extBase.SetRequired(Me.lblRuleName, True)
        Me.lblRuleName.Size = New System.Drawing.Size(83, 13)
        Me.lblRuleName.TabIndex = 403
        Me.lblRuleName.Text = "*Rule Name"
        Me.lblRuleName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRuleName.UseMnemonic = False
        '
        'txtMaxTwoThirdsMonthlyAllowance
        '
        Me.extBase.SetCanBeNegative(Me.txtMaxTwoThirdsMonthlyAllowance, False)
        Me.txtMaxTwoThirdsMonthlyAllowance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "RoundedPartial2ConstraintNr", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "N5"))
        Me.extBase.SetIntegerLength(Me.txtMaxTwoThirdsMonthlyAllowance, CType(4, Byte))
        Me.txtMaxTwoThirdsMonthlyAllowance.Location = New System.Drawing.Point(487, 111)
        Me.txtMaxTwoThirdsMonthlyAllowance.MaxLength = 10
        Me.txtMaxTwoThirdsMonthlyAllowance.Name = "txtMaxTwoThirdsMonthlyAllowance"
        Me.txtMaxTwoThirdsMonthlyAllowance.Size = New System.Drawing.Size(75, 20)
        Me.txtMaxTwoThirdsMonthlyAllowance.TabIndex = 4
        Me.extBase.SetValueType(Me.txtMaxTwoThirdsMonthlyAllowance, TALMEBEX.Infrastructure.Control.AcceptedType.Int32c)
        '
        'txtMaxOneThirdMonthlyAllowance
        '
        Me.extBase.SetCanBeNegative(Me.txtMaxOneThirdMonthlyAllowance, False)
        Me.txtMaxOneThirdMonthlyAllowance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "RoundedPartial1ConstraintNr", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "N5"))
        Me.extBase.SetIntegerLength(Me.txtMaxOneThirdMonthlyAllowance, CType(4, Byte))
        Me.txtMaxOneThirdMonthlyAllowance.Location = New System.Drawing.Point(707, 112)
        Me.txtMaxOneThirdMonthlyAllowance.MaxLength = 10
        Me.txtMaxOneThirdMonthlyAllowance.Name = "txtMaxOneThirdMonthlyAllowance"
        Me.txtMaxOneThirdMonthlyAllowance.Size = New System.Drawing.Size(76, 20)
        Me.txtMaxOneThirdMonthlyAllowance.TabIndex = 5
        Me.extBase.SetValueType(Me.txtMaxOneThirdMonthlyAllowance, TALMEBEX.Infrastructure.Control.AcceptedType.Int32c)
        '
        'txtMaxFullMonthlyAllowance
        '
        Me.extBase.SetCanBeNegative(Me.txtMaxFullMonthlyAllowance, False)
        Me.txtMaxFullMonthlyAllowance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFoodRule, "RoundedMaxConstraintNr", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "N5"))
        Me.extBase.SetIntegerLength(Me.txtMaxFullMonthlyAllowance, CType(4, Byte))
        Me.txtMaxFullMonthlyAllowance.Location = New System.Drawing.Point(162, 111)
        Me.txtMaxFullMonthlyAllowance.MaxLength = 10
        Me.txtMaxFullMonthlyAllowance.Name = "txtMaxFullMonthlyAllowance"
        Me.txtMaxFullMonthlyAllowance.Size = New System.Drawing.Size(96, 20)
        Me.txtMaxFullMonthlyAllowance.TabIndex = 2
        Me.extBase.SetValueType(Me.txtMaxFullMonthlyAllowance, TALMEBEX.Infrastructure.Control.AcceptedType.Int32c)
        '
        'lblMaxFullMonthlyAllowance
        '
        Me.lblMaxFullMonthlyAllowance.ForeColor = System.Drawing.Color.Red
        Me.lblMaxFullMonthlyAllowance.Location = New System.Drawing.Point(0, 114)
        Me.lblMaxFullMonthlyAllowance.Name = "lblMaxFullMonthlyAllowance"
        Me.extBase.SetNeverResize(Me.lblMaxFullMonthlyAllowance, False)
        Me.extBase.SetRequired(Me.lblMaxFullMonthlyAllowance, True)
        Me.lblMaxFullMonthlyAllowance.Size = New System.Drawing.Size(156, 13)
        Me.lblMaxFullMonthlyAllowance.TabIndex = 407
        Me.lblMaxFullMonthlyAllowance.Text = "*Max Full Monthly Allowance"
        Me.lblMaxFullMonthlyAllowance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblMaxFullMonthlyAllowance.UseMnemonic = False
        '
        'lblMaxTwoThirdsMonthlyAllowance
        '
        Me.lblMaxTwoThirdsMonthlyAllowance.AutoSize = True
        Me.lblMaxTwoThirdsMonthlyAllowance.Location = New System.Drawing.Point(349, 114)
        Me.lblMaxTwoThirdsMonthlyAllowance.Name = "lblMaxTwoThirdsMonthlyAllowance"
        Me.extBase.SetNeverResize(Me.lblMaxTwoThirdsMonthlyAllowance, False)
        Me.extBase.SetRequired(Me.lblMaxTwoThirdsMonthlyAllowance, False)
        Me.lblMaxTwoThirdsMonthlyAllowance.Size = New System.Drawing.Size(138, 13)
        Me.lblMaxTwoThirdsMonthlyAllowance.TabIndex = 406
        Me.lblMaxTwoThirdsMonthlyAllowance.Text = "Max 2/3 Monthly Allowance"
        Me.lblMaxTwoThirdsMonthlyAllowance.UseMnemonic = False
        '
        'lblMaxOneThirdMonthlyAllowance
        '
        Me.lblMaxOneThirdMonthlyAllowance.AutoSize = True
        Me.lblMaxOneThirdMonthlyAllowance.Location = New System.Drawing.Point(568, 114)
        Me.lblMaxOneThirdMonthlyAllowance.Name = "lblMaxOneThirdMonthlyAllowance"
        Me.extBase.SetNeverResize(Me.lblMaxOneThirdMonthlyAllowance, False)
        Me.extBase.SetRequired(Me.lblMaxOneThirdMonthlyAllowance, False)
        Me.lblMaxOneThirdMonthlyAllowance.Size = New System.Drawing.Size(138, 13)
        Me.lblMaxOneThirdMonthlyAllowance.TabIndex = 405
        Me.lblMaxOneThirdMonthlyAllowance.Text = "Max 1/3 Monthly Allowance"
        Me.lblMaxOneThirdMonthlyAllowance.UseMnemonic = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(124, 210)
        Me.Label1.Name = "Label1"
        Me.extBase.SetNeverResize(Me.Label1, False)
        Me.extBase.SetRequired(Me.Label1, False)
        Me.Label1.Size = New System.Drawing.Size(646, 20)
        Me.Label1.TabIndex = 415
        Me.Label1.Text = "Foods"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.UseMnemonic = False
        '
        'rdoIncludeActiveOnly
        '
        Me.rdoIncludeActiveOnly.AutoSize = True
        Me.rdoIncludeActiveOnly.Checked = True
        Me.rdoIncludeActiveOnly.Location = New System.Drawing.Point(5, 19)
        Me.rdoIncludeActiveOnly.Name = "rdoIncludeActiveOnly"
        Me.rdoIncludeActiveOnly.Size = New System.Drawing.Size(118, 17)
        Me.rdoIncludeActiveOnly.TabIndex = 0
        Me.rdoIncludeActiveOnly.TabStop = True
        Me.rdoIncludeActiveOnly.Text = "Include Active Only"
        Me.extBase.SetToggle(Me.rdoIncludeActiveOnly, False)
        Me.rdoIncludeActiveOnly.UseVisualStyleBackColor = True
        '
        'rdoIncludeAll
        '
        Me.rdoIncludeAll.AutoSize = True
        Me.rdoIncludeAll.Location = New System.Drawing.Point(142, 19)
        Me.rdoIncludeAll.Name = "rdoIncludeAll"
        Me.rdoIncludeAll.Size = New System.Drawing.Size(74, 17)
        Me.rdoIncludeAll.TabIndex = 1
        Me.rdoIncludeAll.Text = "Include All"
        Me.extBase.SetToggle(Me.rdoIncludeAll, False)
        Me.rdoIncludeAll.UseVisualStyleBackColor = True
        '
        'rdoIncludeInactiveOnly
        '
        Me.rdoIncludeInactiveOnly.AutoSize = True
        Me.rdoIncludeInactiveOnly.Location = New System.Drawing.Point(235, 19)
        Me.rdoIncludeInactiveOnly.Name = "rdoIncludeInactiveOnly"
        Me.rdoIncludeInactiveOnly.Size = New System.Drawing.Size(127, 17)
        Me.rdoIncludeInactiveOnly.TabIndex = 2
        Me.rdoIncludeInactiveOnly.Text = "Include Inactive Only"
        Me.extBase.SetToggle(Me.rdoIncludeInactiveOnly, False)
        Me.rdoIncludeInactiveOnly.UseVisualStyleBackColor = True
        '
        'lblEffectiveDate
        '
        Me.lblEffectiveDate.ForeColor = System.Drawing.Color.Red
        Me.lblEffectiveDate.Location = New System.Drawing.Point(586, 53)
        Me.lblEffectiveDate.Name = "lblEffectiveDate"
        Me.extBase.SetNeverResize(Me.lblEffectiveDate, False)
        Me.extBase.SetRequired(Me.lblEffectiveDate, True)
        Me.lblEffectiveDate.Size = New System.Drawing.Size(82, 13)
        Me.lblEffectiveDate.TabIndex = 417
        Me.lblEffectiveDate.Text = "*Effective Date"
        Me.lblEffectiveDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblEffectiveDate.UseMnemonic = False
        '
        'lblEndDate
        '
        Me.lblEndDate.ForeColor = System.Drawing.Color.Red
        Me.lblEndDate.Location = New System.Drawing.Point(589, 83)
        Me.lblEndDate.Name = "lblEndDate"
        Me.extBase.SetNeverResize(Me.lblEndDate, False)
        Me.extBase.SetRequired(Me.lblEndDate, True)
        Me.lblEndDate.Size = New System.Drawing.Size(79, 13)
        Me.lblEndDate.TabIndex = 419
        Me.lblEndDate.Text = "*End Date"
        Me.lblEndDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblEndDate.UseMnemonic = False
        '
        'btnCalculateSize
        '
        Me.btnCalculateSize.Location = New System.Drawing.Point(264, 109)
        Me.btnCalculateSize.Name = "btnCalculateSize"
        Me.btnCalculateSize.Size = New System.Drawing.Size(81, 23)
        Me.btnCalculateSize.TabIndex = 3
        Me.btnCalculateSize.Text = "Ca&lculate Size"
        Me.btnCalculateSize.UseVisualStyleBackColor = True
        '
        'btnRemoveRow
        '
        Me.btnRemoveRow.Location = New System.Drawing.Point(25, 239)
        Me.btnRemoveRow.Name = "btnRemoveRow"
        Me.btnRemoveRow.Size = New System.Drawing.Size(80, 23)
        Me.btnRemoveRow.TabIndex = 7
        Me.btnRemoveRow.Text = "&Remove Row"
        Me.btnRemoveRow.UseVisualStyleBackColor = True
        '
        'btnAddRow
        '
        Me.btnAddRow.Location = New System.Drawing.Point(25, 210)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(80, 23)
        Me.btnAddRow.TabIndex = 6
        Me.btnAddRow.Text = "&Add Row"
        Me.btnAddRow.UseVisualStyleBackColor = True
        '
        'grdFoods
        ' 
        Me.grdFoods.AddRowButton = CType(Nothing, System.Windows.Forms.Button)
        Me.grdFoods.AllowUserToAddRows = False
        Me.grdFoods.AllowUserToDeleteRows = False
        Me.grdFoods.AllowUserToResizeColumns = False
        Me.grdFoods.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdFoods.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFoods.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdFoods.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdFoods.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFoods.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFoods.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cboSubcategory, Me.txtNutritionalEqCo})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdFoods.DefaultCellStyle = DataGridViewCellStyle3
        Me.grdFoods.EnableHeadersVisualStyles = False
        Me.grdFoods.GridColor = System.Drawing.SystemColors.Control
        Me.grdFoods.Location = New System.Drawing.Point(124, 230)
        Me.grdFoods.MultiSelect = False
        Me.grdFoods.Name = "grdFoods"
        Me.grdFoods.RemoveRowButton = CType(Nothing, System.Windows.Forms.Button)
        Me.grdFoods.RowEditing = -1
        Me.grdFoods.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdFoods.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdFoods.RowHeadersWidth = 21
        Me.grdFoods.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.MidnightBlue
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.CadetBlue
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.WhiteSmoke
        Me.grdFoods.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.grdFoods.RowValid = True
        Me.grdFoods.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdFoods.Size = New System.Drawing.Size(646, 222)
        Me.grdFoods.TabIndex = 8
        '
        'cboSubcategory
        '
        Me.cboSubcategory.DataPropertyName = "Prod_ID"
        Me.cboSubcategory.DropDownWidth = 275
        Me.cboSubcategory.HeaderText = "Category / Subcategory"
        Me.cboSubcategory.Name = "cboSubcategory"
        Me.cboSubcategory.Width = 350
        '
        'txtNutritionalEqCo
        '
        Me.txtNutritionalEqCo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.txtNutritionalEqCo.DataPropertyName = "FormattedNutritionalEqNr"
        Me.txtNutritionalEqCo.HeaderText = "Nutritional Equivalent Coefficient"
        Me.txtNutritionalEqCo.MaxInputLength = 10
        Me.txtNutritionalEqCo.Name = "txtNutritionalEqCo"
        '
        'bsProduct
        '
        Me.bsProduct.DataMember = "cFoodRuleProdList"
        Me.bsProduct.DataSource = Me.bsFoodRule
        '
        'hlpHelp
        '
        Me.hlpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'grpInclude
        '
        Me.grpInclude.Controls.Add(Me.rdoIncludeActiveOnly)
        Me.grpInclude.Controls.Add(Me.rdoIncludeAll)
        Me.grpInclude.Controls.Add(Me.rdoIncludeInactiveOnly)
        Me.grpInclude.Location = New System.Drawing.Point(401, 150)
        Me.grpInclude.Name = "grpInclude"
        Me.grpInclude.Size = New System.Drawing.Size(368, 50)
        Me.grpInclude.TabIndex = 416
        Me.grpInclude.TabStop = False
        Me.grpInclude.Text = "Include"
        '
        'dtmEndDate
        '
        Me.dtmEndDate.BindType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.BindTypes.DateOnly
        Me.dtmEndDate.CalendarForeColor = System.Drawing.Color.Black
        Me.dtmEndDate.CalendarMonthBackground = System.Drawing.Color.FloralWhite
        Me.dtmEndDate.CanBeNull = False
        Me.dtmEndDate.CustomFormat = "MM/dd/yyyy"
        Me.dtmEndDate.DataBindings.Add(New System.Windows.Forms.Binding("DateOnly", Me.bsFoodRule, "EndDtDate", True))
        Me.dtmEndDate.DateAsSaved = New System.DateTimeOffset(CType(0, Long), System.TimeSpan.Parse("00:00:00"))
        Me.dtmEndDate.DateOnly = New Date(2012, 10, 3, 0, 0, 0, 0)
        Me.dtmEndDate.DateType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.DateTypes.Regular
        Me.dtmEndDate.IncompleteDate = False
        Me.dtmEndDate.Location = New System.Drawing.Point(674, 80)
        Me.dtmEndDate.MaxDate = New Date(2079, 6, 6, 23, 59, 59, 0)
        Me.dtmEndDate.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtmEndDate.Name = "dtmEndDate"
        Me.dtmEndDate.NullableDateAsSaved = New System.DateTimeOffset(CType(0, Long), System.TimeSpan.Parse("00:00:00"))
        Me.dtmEndDate.Offset = New System.DateTimeOffset(2012, 10, 3, 16, 4, 28, 0, System.TimeSpan.Parse("-05:00:00"))
        Me.dtmEndDate.ReadOnly = False
        Me.dtmEndDate.Size = New System.Drawing.Size(109, 20)
        Me.dtmEndDate.SuppressValidation = False
        Me.dtmEndDate.TabIndex = 420
        Me.dtmEndDate.UseTime = False
        Me.dtmEndDate.UseUTC = False
        Me.dtmEndDate.UsingShortDate = False
        Me.dtmEndDate.Value = New Date(2012, 10, 3, 16, 4, 28, 0)
        '
        'dtmEffectiveDate
        '
        Me.dtmEffectiveDate.BindType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.BindTypes.DateOnly
        Me.dtmEffectiveDate.CalendarForeColor = System.Drawing.Color.Black
        Me.dtmEffectiveDate.CalendarMonthBackground = System.Drawing.Color.FloralWhite
        Me.dtmEffectiveDate.CanBeNull = False
        Me.dtmEffectiveDate.CustomFormat = "MM/dd/yyyy"
        Me.dtmEffectiveDate.DataBindings.Add(New System.Windows.Forms.Binding("DateOnly", Me.bsFoodRule, "EffectiveDtDate", True))
        Me.dtmEffectiveDate.DateAsSaved = New System.DateTimeOffset(CType(0, Long), System.TimeSpan.Parse("00:00:00"))
        Me.dtmEffectiveDate.DateOnly = New Date(2012, 10, 3, 0, 0, 0, 0)
        Me.dtmEffectiveDate.DateType = TALMEBEX.Infrastructure.Control.WICDateTimePicker.DateTypes.Regular
        Me.dtmEffectiveDate.IncompleteDate = False
        Me.dtmEffectiveDate.Location = New System.Drawing.Point(674, 50)
        Me.dtmEffectiveDate.MaxDate = New Date(2079, 6, 6, 23, 59, 59, 0)
        Me.dtmEffectiveDate.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtmEffectiveDate.Name = "dtmEffectiveDate"
        Me.dtmEffectiveDate.NullableDateAsSaved = New System.DateTimeOffset(CType(0, Long), System.TimeSpan.Parse("00:00:00"))
        Me.dtmEffectiveDate.Offset = New System.DateTimeOffset(2012, 10, 3, 16, 4, 28, 0, System.TimeSpan.Parse("-05:00:00"))
        Me.dtmEffectiveDate.ReadOnly = False
        Me.dtmEffectiveDate.Size = New System.Drawing.Size(109, 20)
        Me.dtmEffectiveDate.SuppressValidation = False
        Me.dtmEffectiveDate.TabIndex = 418
        Me.dtmEffectiveDate.UseTime = False
        Me.dtmEffectiveDate.UseUTC = False
        Me.dtmEffectiveDate.UsingShortDate = False
        Me.dtmEffectiveDate.Value = New Date(2012, 10, 3, 16, 4, 28, 0)
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(25, 150)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(80, 23)
        Me.btnCopy.TabIndex = 421
        Me.btnCopy.Text = "&Copy"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'FoodRuleView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.dtmEndDate)
        Me.Controls.Add(Me.dtmEffectiveDate)
        Me.Controls.Add(Me.lblEffectiveDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.grpInclude)
        Me.Controls.Add(Me.grdFoods)
        Me.Controls.Add(Me.btnRemoveRow)
        Me.Controls.Add(Me.btnAddRow)
        Me.Controls.Add(Me.txtMaxTwoThirdsMonthlyAllowance)
        Me.Controls.Add(Me.txtMaxFullMonthlyAllowance)
        Me.Controls.Add(Me.txtMaxOneThirdMonthlyAllowance)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblMaxFullMonthlyAllowance)
        Me.Controls.Add(Me.txtRuleName)
        Me.Controls.Add(Me.lblMaxTwoThirdsMonthlyAllowance)
        Me.Controls.Add(Me.btnCalculateSize)
        Me.Controls.Add(Me.lblRuleName)
        Me.Controls.Add(Me.lblMaxOneThirdMonthlyAllowance)
        Me.HeaderText = "Food Rule"
        Me.hlpHelp.SetHelpKeyword(Me, "/Food_Management_Panels/Food_Rule_Panel.htm")
        Me.hlpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "FoodRuleView"
        Me.hlpHelp.SetShowHelp(Me, True)
        Me.ViewName = "Food Rule"
        Me.Controls.SetChildIndex(Me.lblMaxOneThirdMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorUserControl, 0)
        Me.Controls.SetChildIndex(Me.lblRuleName, 0)
        Me.Controls.SetChildIndex(Me.btnCalculateSize, 0)
        Me.Controls.SetChildIndex(Me.lblMaxTwoThirdsMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.txtRuleName, 0)
        Me.Controls.SetChildIndex(Me.lblMaxFullMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.txtMaxOneThirdMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.txtMaxFullMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.txtMaxTwoThirdsMonthlyAllowance, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.btnAddRow, 0)
        Me.Controls.SetChildIndex(Me.btnRemoveRow, 0)
        Me.Controls.SetChildIndex(Me.grdFoods, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.grpInclude, 0)
        Me.Controls.SetChildIndex(Me.lblEndDate, 0)
        Me.Controls.SetChildIndex(Me.lblEffectiveDate, 0)
        Me.Controls.SetChildIndex(Me.dtmEffectiveDate, 0)
        Me.Controls.SetChildIndex(Me.dtmEndDate, 0)
        Me.Controls.SetChildIndex(Me.btnCopy, 0)
        CType(Me.bsFoodRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdFoods, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInclude.ResumeLayout(False)
        Me.grpInclude.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents txtRuleName As System.Windows.Forms.TextBox
    Friend WithEvents lblRuleName As System.Windows.Forms.Label
    Friend WithEvents txtMaxTwoThirdsMonthlyAllowance As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxOneThirdMonthlyAllowance As System.Windows.Forms.TextBox
    Friend WithEvents btnCalculateSize As System.Windows.Forms.Button
    Friend WithEvents txtMaxFullMonthlyAllowance As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxFullMonthlyAllowance As System.Windows.Forms.Label
    Friend WithEvents lblMaxTwoThirdsMonthlyAllowance As System.Windows.Forms.Label
    Friend WithEvents lblMaxOneThirdMonthlyAllowance As System.Windows.Forms.Label
    Friend WithEvents btnRemoveRow As System.Windows.Forms.Button
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents grdFoods As TALMEBEX.Infrastructure.Control.WICDataGridView
    Friend WithEvents bsFoodRule As System.Windows.Forms.BindingSource
    Friend WithEvents bsProduct As System.Windows.Forms.BindingSource
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents hlpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents cboSubcategory As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents txtNutritionalEqCo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grpInclude As System.Windows.Forms.GroupBox
    Friend WithEvents rdoIncludeActiveOnly As System.Windows.Forms.RadioButton
    Friend WithEvents rdoIncludeAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdoIncludeInactiveOnly As System.Windows.Forms.RadioButton
    Friend WithEvents dtmEndDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents dtmEffectiveDate As TALMEBEX.Infrastructure.Control.WICDateTimePicker
    Friend WithEvents lblEffectiveDate As System.Windows.Forms.Label
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents btnCopy As System.Windows.Forms.Button
End Class
