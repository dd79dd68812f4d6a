Namespace Global.TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' Base of the module's views, which the shell hosts TopLevel=False inside its workspace
    ''' panel: a header at the top, the last modify date and user at the bottom, and a hidden
    ''' text box that takes focus so bound controls validate.
    ''' </summary>
    Public Class BaseClass_Form
        Inherits Form

        Private _lblHeader As Label

        ''' <summary>
        ''' Shows the last modify date of the current record; derived views bind or set its Text.
        ''' </summary>
        Protected Friend WithEvents lblmodifiedDate As Label

        ''' <summary>
        ''' Shows the user who last modified the current record.
        ''' </summary>
        Protected Friend WithEvents lblModifiedUser As Label

        ''' <summary>
        ''' Takes focus so the control being left validates. It lies outside the visible area but
        ''' stays Visible and Enabled so Focus() works.
        ''' </summary>
        Protected Friend WithEvents txtFocus As TextBox

        ''' <summary>
        ''' The rights the derived view read from the security service.
        ''' </summary>
        Protected _canAdd As Boolean
        Protected _canEdit As Boolean
        Protected _canDelete As Boolean

        Public Sub New()
            MyBase.New()

            Me.SuspendLayout()
            Me.ClientSize = New Size(800, 500)

            _lblHeader = New Label()
            _lblHeader.Name = "lblHeader"
            _lblHeader.Dock = DockStyle.Top
            _lblHeader.Height = 22
            _lblHeader.BackColor = Color.MidnightBlue
            _lblHeader.ForeColor = Color.WhiteSmoke
            _lblHeader.Font = New Font("Tahoma", 9.75!, FontStyle.Bold)
            _lblHeader.TextAlign = ContentAlignment.MiddleLeft
            _lblHeader.UseMnemonic = False

            lblmodifiedDate = New Label()
            lblmodifiedDate.Name = "lblmodifiedDate"
            lblmodifiedDate.AutoSize = True
            lblmodifiedDate.Location = New Point(10, Me.ClientSize.Height - 20)
            lblmodifiedDate.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

            lblModifiedUser = New Label()
            lblModifiedUser.Name = "lblModifiedUser"
            lblModifiedUser.AutoSize = True
            lblModifiedUser.Location = New Point(160, Me.ClientSize.Height - 20)
            lblModifiedUser.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

            txtFocus = New TextBox()
            txtFocus.Name = "txtFocus"
            txtFocus.Location = New Point(-100, -100)
            txtFocus.Size = New Size(1, 1)
            txtFocus.TabStop = False

            Me.Controls.Add(txtFocus)
            Me.Controls.Add(lblModifiedUser)
            Me.Controls.Add(lblmodifiedDate)
            Me.Controls.Add(_lblHeader)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' The title shown in the header at the top of the view.
        ''' </summary>
        Public Property HeaderText() As String
            Get
                Return _lblHeader.Text
            End Get
            Set(ByVal value As String)
                _lblHeader.Text = value
            End Set
        End Property

        ''' <summary>
        ''' The name the security service knows the view by.
        ''' </summary>
        Public Property ViewName() As String = String.Empty

        ''' <summary>
        ''' Locks (True) or unlocks (False) the view's editable controls. The base does nothing.
        ''' </summary>
        Protected Overridable Sub MakeReadOnly(ByVal value As Boolean)
        End Sub

    End Class

End Namespace
