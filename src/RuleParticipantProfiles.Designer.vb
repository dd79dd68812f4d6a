Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.FoodRules.Interface.BusinessEntities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleParticipantProfiles
    Inherits BaseClass_Form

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
        Me.components = New System.ComponentModel.Container
        Me.extBase = New TALMEBEX.Infrastructure.Control.WICExtender
        Me.lblAvailableProfiles = New System.Windows.Forms.Label
        Me.lblAssignedProfiles = New System.Windows.Forms.Label
        Me.lblModelFoodPackage = New System.Windows.Forms.Label
        Me.cboFoodRule = New TALMEBEX.Infrastructure.Control.WICComboBox
        Me.selPartProfiles = New TALMEBEX.Infrastructure.Control.SelectionList
        Me.hlpHelp = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'extBase
        '
        Me.extBase.SetRequired(Me.lblmodifiedDate, False)
        Me.extBase.SetRequired(Me.lblModifiedUser, False)
        Me.extBase.SetCanBeNegative(Me.txtFocus, False)
        Me.extBase.SetIntegerLength(Me.txtFocus, CType(0, Byte))
        Me.extBase.SetValueType(Me.txtFocus, TALMEBEX.Infrastructure.Control.AcceptedType.AllCharacters)
        '
        'lblAvailableProfiles
        '
        Me.lblAvailableProfiles.AutoSize = True
        Me.lblAvailableProfiles.Location = New System.Drawing.Point(10, 80)
        Me.lblAvailableProfiles.Name = "lblAvailableProfiles"
        Me.extBase.SetRequired(Me.lblAvailableProfiles, False)
        Me.lblAvailableProfiles.Size = New System.Drawing.Size(88, 13)
        Me.lblAvailableProfiles.TabIndex = 404
        Me.lblAvailableProfiles.Text = "Available Profiles"
        '
        'lblAssignedProfiles
        '
        Me.lblAssignedProfiles.AutoSize = True
        Me.lblAssignedProfiles.Location = New System.Drawing.Point(451, 80)
        Me.lblAssignedProfiles.Name = "lblAssignedProfiles"
        Me.extBase.SetRequired(Me.lblAssignedProfiles, False)
        Me.lblAssignedProfiles.Size = New System.Drawing.Size(88, 13)
        Me.lblAssignedProfiles.TabIndex = 403
        Me.lblAssignedProfiles.Text = "Assigned Profiles"
        '
        'lblModelFoodPackage
        '
        Me.lblModelFoodPackage.AutoSize = True
        Me.lblModelFoodPackage.Location = New System.Drawing.Point(222, 45)
        Me.lblModelFoodPackage.Name = "lblModelFoodPackage"
        Me.extBase.SetRequired(Me.lblModelFoodPackage, False)
        Me.lblModelFoodPackage.Size = New System.Drawing.Size(55, 13)
        Me.lblModelFoodPackage.TabIndex = 409
        Me.lblModelFoodPackage.Text = "Food Rule"
        '
        'cboFoodRule
        '
        Me.cboFoodRule.AllowNull = False
        Me.cboFoodRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFoodRule.FormattingEnabled = True
        Me.cboFoodRule.Location = New System.Drawing.Point(283, 42)
        Me.cboFoodRule.MyActiveList = Nothing
        Me.cboFoodRule.MyList = Nothing
        Me.cboFoodRule.Name = "cboFoodRule"
        Me.cboFoodRule.ReadOnly = False
        Me.cboFoodRule.Size = New System.Drawing.Size(308, 21)
        Me.cboFoodRule.TabIndex = 1
        Me.cboFoodRule.Type = TALMEBEX.Infrastructure.Control.AcceptedType.AllCharacters
        '
        'selPartProfiles
        '
        Me.selPartProfiles.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.selPartProfiles.CheckBoxed = False
        Me.selPartProfiles.CheckBoxValueMember = Nothing
        Me.selPartProfiles.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.selPartProfiles.FromDataSource = Nothing
        Me.selPartProfiles.FromDisplayMember = ""
        Me.selPartProfiles.FromValueMember = ""
        Me.selPartProfiles.Image4AddButton = Nothing
        Me.selPartProfiles.Image4RemoveButton = Nothing
        Me.selPartProfiles.ImageAlign4AddButton = System.Drawing.ContentAlignment.MiddleCenter
        Me.selPartProfiles.ImageAlign4RemoveButton = System.Drawing.ContentAlignment.MiddleCenter
        Me.selPartProfiles.ImageList4AddButton = Nothing
        Me.selPartProfiles.ImageList4RemoveButton = Nothing
        Me.selPartProfiles.Location = New System.Drawing.Point(10, 96)
        Me.selPartProfiles.Name = "selPartProfiles"
        Me.selPartProfiles.Readonly = False
        Me.selPartProfiles.ShowAdded = False
        Me.selPartProfiles.Size = New System.Drawing.Size(780, 371)
        Me.selPartProfiles.TabIndex = 410
        Me.selPartProfiles.Text4AddButton = "&Add"
        Me.selPartProfiles.Text4RemoveButton = "&Remove"
        Me.selPartProfiles.ToDataSource = Nothing
        Me.selPartProfiles.ToDisplayMember = ""
        Me.selPartProfiles.toValueMember = ""
        Me.selPartProfiles.fromSelectionListListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.selPartProfiles.toSelectionListListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'hlpHelp
        '
        Me.hlpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'RuleParticipantProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.selPartProfiles)
        Me.Controls.Add(Me.lblModelFoodPackage)
        Me.Controls.Add(Me.lblAvailableProfiles)
        Me.Controls.Add(Me.lblAssignedProfiles)
        Me.Controls.Add(Me.cboFoodRule)
        Me.HeaderText = "Rule Participant Profiles"
        Me.hlpHelp.SetHelpKeyword(Me, "/Food_Management_Panels/Rule_Participant_Profiles_Panel.htm")
        Me.hlpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "RuleParticipantProfiles"
        Me.hlpHelp.SetShowHelp(Me, True)
        Me.ViewName = "Rule Participant Profiles"
        Me.Controls.SetChildIndex(Me.cboFoodRule, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        Me.Controls.SetChildIndex(Me.lblAssignedProfiles, 0)
        Me.Controls.SetChildIndex(Me.lblAvailableProfiles, 0)
        Me.Controls.SetChildIndex(Me.lblModelFoodPackage, 0)
        Me.Controls.SetChildIndex(Me.selPartProfiles, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents extBase As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents cboFoodRule As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblAvailableProfiles As System.Windows.Forms.Label
    Friend WithEvents lblAssignedProfiles As System.Windows.Forms.Label
    Friend WithEvents lblModelFoodPackage As System.Windows.Forms.Label
    Friend WithEvents selPartProfiles As TALMEBEX.Infrastructure.Control.SelectionList
    Friend WithEvents hlpHelp As System.Windows.Forms.HelpProvider
End Class
