''' <summary>
''' Dialog for entering a license code, exposing its title, message, code text and OK button caption
''' as properties over the controls. Setting MustLicense or Licensed, or editing the code, reruns
''' UpdateUI, which decides whether the code box and OK button can be used.
''' </summary>
Public Class frmLicenceDialog
	Private _MustLicense As Boolean = False
	Private _Licensed As Boolean = False

	Public Sub New()

		' この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	Public Property Caption As String
		Get
			Return Me.Text
		End Get
		Set(value As String)
			Me.Text = value
		End Set
	End Property

	Public Property LicenceCode As String
		Get
			Return Me.txtLicenseCode.Text
		End Get
		Set(value As String)
			Me.txtLicenseCode.Text = value
		End Set
	End Property

	Public Property Message As String
		Get
			Return Me.lblMessage.Text
		End Get
		Set(value As String)
			Me.lblMessage.Text = value
		End Set
	End Property

	Public Property MustLicense As Boolean
		Get
			Return _MustLicense
		End Get
		Set(value As Boolean)
			_MustLicense = value
			UpdateUI()
		End Set
	End Property

	Public Property Licensed As Boolean
		Get
			Return _Licensed
		End Get
		Set(value As Boolean)
			_Licensed = value
			UpdateUI()
		End Set
	End Property

	Public Property OKButtonText As String
		Get
			Return Me.btnOK.Text
		End Get
		Set(value As String)
			Me.btnOK.Text = value
		End Set
	End Property

	Private Sub txtLicenseCode_TextChanged(sender As Object, e As EventArgs) Handles txtLicenseCode.TextChanged
		UpdateUI()
	End Sub

	Private Sub UpdateUI()
		' Once licensed, both the code box and OK are disabled. Otherwise OK needs a non-blank
		' code only when MustLicense is set; e.g. MustLicense True with a code of only spaces
		' leaves OK disabled.
		If _Licensed Then
			'すでにライセンス取得済み
			txtLicenseCode.Enabled = False
			btnOK.Enabled = False
		Else
			'未ライセンス
			If _MustLicense = False Or txtLicenseCode.Text.Trim() <> "" Then
				btnOK.Enabled = True
			Else
				btnOK.Enabled = False
			End If
		End If
	End Sub
End Class
