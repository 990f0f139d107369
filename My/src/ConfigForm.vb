''' <summary>
''' A settings dialog whose public properties read and write its controls directly: host, port, user
''' name, password and SSL subject and issuer fields. The form has a collapsed layout and an
''' expanded one, switched by M_SetCfgBtn. The caption of btnConfig is the only record of which
''' layout is showing, and CfgBtn and btnConfig_Click both read that caption. Holding Ctrl+Alt+Shift
''' sets a shared flag that unlocks hidden controls. The OK, Cancel and manual buttons only record a
''' code in a shared field, which callers read through Button.
''' </summary>
Public Class ConfigForm
    ''' <summary>
    ''' Holds the code of the last button clicked: 1 for OK, 2 for Cancel, 3 for manual. It stays 0
    ''' until one is clicked. Because it is Shared, it keeps its value into later instances of the
    ''' form, and nothing here resets it.
    ''' </summary>
    Private Shared V_nButton As Integer
    ''' <summary>
    ''' Set to nonzero while Ctrl+Alt+Shift are held. KeyUp clears it. It decides whether a form
    ''' click toggles btnConfig and whether expanding also shows the host and port fields.
    ''' </summary>
    Private Shared V_nCtrlAltShiftOn As Integer

    Public Property Host() As String
        Get
            Return txtHost.Text
        End Get
        Set(ByVal value As String)
            txtHost.Text = value
        End Set
    End Property
    Public Property Port() As Integer
        Get
            ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds it to the nearest
            ' integer instead of truncating.
            Return Convert.ToInt32(udbPort.Value)
        End Get
        Set(ByVal value As Integer)
            ' Setting a value outside the control's Minimum and Maximum makes NumericUpDown throw
            ' ArgumentOutOfRangeException.
            udbPort.Value = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return txtName.Text
        End Get
        Set(ByVal value As String)
            txtName.Text = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property
    Public Property SslCN() As String
        Get
            Return txtCN.Text
        End Get
        Set(ByVal value As String)
            txtCN.Text = value
        End Set
    End Property
    Public Property SslOU() As String
        Get
            Return txtOU.Text
        End Get
        Set(ByVal value As String)
            txtOU.Text = value
        End Set
    End Property
    Public Property SslO() As String
        Get
            Return txtO.Text
        End Get
        Set(ByVal value As String)
            txtO.Text = value
        End Set
    End Property
    Public Property SslL() As String
        Get
            Return txtL.Text
        End Get
        Set(ByVal value As String)
            txtL.Text = value
        End Set
    End Property
    Public Property SslS() As String
        Get
            Return txtS.Text
        End Get
        Set(ByVal value As String)
            txtS.Text = value
        End Set
    End Property
    Public Property SslC() As String
        Get
            Return txtC.Text
        End Get
        Set(ByVal value As String)
            txtC.Text = value
        End Set
    End Property
    Public Property SslIssuerCN() As String
        Get
            Return txtIssuerCN.Text
        End Get
        Set(ByVal value As String)
            txtIssuerCN.Text = value
        End Set
    End Property
    Public Property CfgBtn() As Integer
        Get
            Dim nStatus As Integer
            nStatus = 0
            ' The caption ending in ">>" is shown only in the collapsed layout, so 0 means
            ' collapsed and 1 means expanded.
            If btnConfig.Text = "詳細(&D) >>" Then
                nStatus = 0
            Else
                nStatus = 1
            End If
            Return nStatus
        End Get
        Set(ByVal value As Integer)
            ' Any nonzero value expands the form and 0 collapses it.
            M_SetCfgBtn(value)
        End Set
    End Property
    Public ReadOnly Property Button() As Integer
        Get
            Return V_nButton
        End Get
    End Property

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Every form starts collapsed, whatever layout the designer saved.
        M_SetCfgBtn(0)
    End Sub

    Private Sub ConfigForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        If V_nCtrlAltShiftOn <> 0 Then
            ' A click on the form background shows or hides the details button, but only while all
            ' three modifier keys are down.
            btnConfig.Visible = Not (btnConfig.Visible)
        End If
    End Sub

    Private Sub frmConfig_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The flag is set only when all three modifiers are pressed together.
        If (e.Control And e.Alt And e.Shift) Then
            V_nCtrlAltShiftOn = 1
        End If
    End Sub

    Private Sub frmConfig_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Releasing any key clears the flag, so the unlock lasts only while the keys are held.
        If V_nCtrlAltShiftOn <> 0 Then
            V_nCtrlAltShiftOn = 0
        End If
    End Sub

    Private Sub frmConfig_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub frmConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub btnManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManual.Click
        V_nButton = 3
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        V_nButton = 1
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        V_nButton = 2
    End Sub


    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnConfig.Click
        ' The caption is compared exactly, so changing the text in M_SetCfgBtn without changing it
        ' here would stop the toggle from working.
        If btnConfig.Text = "詳細(&D) >>" Then
            M_SetCfgBtn(1)
        Else
            M_SetCfgBtn(0)
        End If
    End Sub

    Private Sub M_SetCfgBtn(ByVal nSts As Integer)
        If nSts <> 0 Then
            ' The expanded layout makes the group box taller, moves the button row down to 341 and
            ' makes the form 410 high, leaving room for the SSL rows.
            gboHost.Height = 324
            btnOk.Top = 341
            btnCancel.Top = btnOk.Top
            btnConfig.Top = btnOk.Top

            btnManual.Visible = True
            btnManual.Left = 12
            btnManual.Top = btnOk.Top

            lblCN.Visible = True
            txtCN.Visible = True
            lblOU.Visible = True
            txtOU.Visible = True
            lblO.Visible = True
            txtO.Visible = True
            lblL.Visible = True
            txtL.Visible = True
            lblS.Visible = True
            txtS.Visible = True
            lblC.Visible = True
            txtC.Visible = True
            lblIssuerCN.Visible = True
            txtIssuerCN.Visible = True

            btnConfig.Text = "詳細(&D) <<"
            Me.Height = 410
            ' Host and port appear only if the modifiers are held at the moment of expanding.
            ' Collapsing always hides them again.
            If V_nCtrlAltShiftOn <> 0 Then
                lblHost.Visible = True
                txtHost.Visible = True
                lblPort.Visible = True
                udbPort.Visible = True
            End If
        Else
            gboHost.Height = 101

            ' Only this branch sets btnOk.Left, so the expanded layout keeps whatever horizontal
            ' position OK had before.
            btnOk.Left = 186
            btnOk.Top = 118
            btnCancel.Top = btnOk.Top
            btnConfig.Top = btnOk.Top

            btnManual.Visible = False
            lblHost.Visible = False
            txtHost.Visible = False
            lblPort.Visible = False
            udbPort.Visible = False

            lblCN.Visible = False
            txtCN.Visible = False
            lblOU.Visible = False
            txtOU.Visible = False
            lblO.Visible = False
            txtO.Visible = False
            lblL.Visible = False
            txtL.Visible = False
            lblS.Visible = False
            txtS.Visible = False
            lblC.Visible = False
            txtC.Visible = False
            lblIssuerCN.Visible = False
            txtIssuerCN.Visible = False

            btnConfig.Text = "詳細(&D) >>"
            Me.Height = 187

        End If
    End Sub

End Class
