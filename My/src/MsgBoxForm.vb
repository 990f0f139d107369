''' <summary>
''' A modal message box with one, two or three buttons. Each constructor sets the title and message,
''' widens the form for a long label, lays the visible buttons out centred 18 pixels below the
''' label, fits the height, and then calls ShowDialog itself, so construction blocks until the form
''' closes. Load resets the shared V_nButton to 0 and each click stores its button number before
''' closing, so Button reports 1 to 3, or 0 if the form closed without a click.
''' </summary>
Public Class MsgBoxForm

	Public Property Title() As String
		Get
			Return Me.Text
		End Get
		Set(ByVal Value As String)
			Me.Text = Value
		End Set
	End Property
	Public Property Msg() As String
		Get
			Return Me.lblMsg.Text
		End Get
		Set(ByVal Value As String)
			Me.lblMsg.Text = Value
		End Set
	End Property
	Public Property Button1() As String
		Get
			Return Me.btn1.Text
		End Get
		Set(ByVal Value As String)
			Me.btn1.Text = Value
		End Set
	End Property
	Public Property Button2() As String
		Get
			Return Me.btn2.Text
		End Get
		Set(ByVal Value As String)
			Me.btn2.Text = Value
		End Set
	End Property
	Public Property Button3() As String
		Get
			Return Me.btn3.Text
		End Get
		Set(ByVal Value As String)
			Me.btn3.Text = Value
		End Set
	End Property
	Sub New(ByVal strTitle As String, _
				ByVal strMsg As String, _
				ByVal strBtn1 As String)

		InitializeComponent()

		Me.Title = strTitle
		Me.Msg = strMsg
		' The form is widened only when the label exceeds 324 pixels, to 32 pixels more than the
		' label; a 400-pixel label gives a 432-pixel form.
		If Me.lblMsg.Width > 324 Then
			Me.Width = Me.lblMsg.Width + 32
		End If
		Me.Button1 = strBtn1
		Me.btn1.Visible = True
		Me.btn1.Top = Me.lblMsg.Top + Me.lblMsg.Height + 18
		' Centres the button within Width minus 8; Width 356 and a 75-pixel button give
		' (356-8-75)/2 = 136.5, which is converted to an Integer on assignment.
		Me.btn1.Left = (Me.Width - 8 - Me.btn1.Width) / 2
		Me.btn2.Visible = False
		Me.btn3.Visible = False
		Me.Height = Me.btn1.Top + Me.btn1.Height + 39

		Me.ShowDialog()

	End Sub
	Sub New(ByVal strTitle As String, _
					ByVal strMsg As String, _
					ByVal strBtn1 As String, _
					ByVal strBtn2 As String)

		InitializeComponent()

		Me.Title = strTitle
		Me.Msg = strMsg
		If Me.lblMsg.Width > 324 Then
			Me.Width = Me.lblMsg.Width + 32
		End If
		Me.Button1 = strBtn1
		Me.btn1.Visible = True
		Me.btn1.Top = Me.lblMsg.Top + Me.lblMsg.Height + 18
		' The two buttons straddle the centre with a 6-pixel gap: btn1 ends 3 pixels left of it.
		Me.btn1.Left = (Me.Width - 8) / 2 - (Me.btn1.Width + 3)
		Me.Button2 = strBtn2
		Me.btn2.Visible = True
		Me.btn2.Top = Me.btn1.Top
		Me.btn2.Left = (Me.Width - 8) / 2 + 3
		Me.btn3.Visible = False
		Me.Height = Me.btn1.Top + Me.btn1.Height + 39

		Me.ShowDialog()

	End Sub
	Sub New(ByVal strTitle As String, _
					ByVal strMsg As String, _
					ByVal strBtn1 As String, _
					ByVal strBtn2 As String, _
					ByVal strBtn3 As String)

		InitializeComponent()

		Me.Title = strTitle
		Me.Msg = strMsg
		If Me.lblMsg.Width > 324 Then
			Me.Width = Me.lblMsg.Width + 32
		End If
		Me.Button1 = strBtn1
		Me.btn1.Visible = True
		Me.btn1.Top = Me.lblMsg.Top + Me.lblMsg.Height + 18
		' btn2 is centred, and btn1 ends 3 pixels left of btn2's left edge.
		Me.btn1.Left = (Me.Width - 8) / 2 - Me.btn2.Width / 2 - (Me.btn1.Width + 3)
		Me.Button2 = strBtn2
		Me.btn2.Visible = True
		Me.btn2.Top = Me.btn1.Top
		Me.btn2.Left = (Me.Width - 8 - Me.btn2.Width) / 2
		Me.Button3 = strBtn3
		Me.btn3.Visible = True
		Me.btn3.Top = Me.btn1.Top
		' btn3 starts 3 pixels right of btn2's right edge.
		Me.btn3.Left = (Me.Width - 8) / 2 + Me.btn2.Width / 2 + 3
		Me.Height = Me.btn1.Top + Me.btn1.Height + 39

		Me.ShowDialog()

	End Sub

	''' <summary>
	''' Shared by every instance, so Button reports the latest dialog's choice, not necessarily this
	''' instance's.
	''' </summary>
	Private Shared V_nButton As Integer
	Public ReadOnly Property Button() As Integer
		Get
			Return V_nButton
		End Get
	End Property

	Private Sub frmMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		V_nButton = 0
	End Sub

	Private Sub frmMsgBox_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

	End Sub
	Private Sub frmMsgBox_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
	End Sub
	Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
		V_nButton = 1
		Me.Close()
	End Sub

	Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
		V_nButton = 2
		Me.Close()
	End Sub

	Private Sub btn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3.Click
		V_nButton = 3
		Me.Close()
	End Sub
End Class
