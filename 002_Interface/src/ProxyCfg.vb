''' <summary>
''' Proxy settings window: the settings window fills the boxes, OK stores them in Parameters,
''' which saves them with the other settings.
''' </summary>
Public Class ProxyCfg
    Inherits System.Windows.Forms.Form

    Friend WithEvents Address As New TextBox
    Friend WithEvents Port As New TextBox
    Friend WithEvents Username As New TextBox
    Friend WithEvents Password As New TextBox
    Friend WithEvents CheckBox1 As New CheckBox
    Friend WithEvents OKbutton As New Button
    Friend WithEvents CancelBtn As New Button

    Public Sub New()
        Me.Text = "Proxy settings"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(300, 200)
        AddRow("Address", Address, 12)
        AddRow("Port", Port, 40)
        CheckBox1.Text = "Proxy requires authentication"
        CheckBox1.SetBounds(12, 68, 270, 22)
        Me.Controls.Add(CheckBox1)
        AddRow("Username", Username, 96)
        AddRow("Password", Password, 124)
        Password.PasswordChar = "*"c
        OKbutton.Text = "OK"
        OKbutton.SetBounds(124, 162, 75, 25)
        CancelBtn.Text = "Cancel"
        CancelBtn.SetBounds(210, 162, 75, 25)
        Me.Controls.Add(OKbutton)
        Me.Controls.Add(CancelBtn)
        Me.AcceptButton = OKbutton
        Me.CancelButton = CancelBtn
    End Sub

    Private Sub AddRow(ByVal Caption As String, ByVal Box As TextBox, ByVal Top As Integer)
        Dim Label As New Label
        Label.Text = Caption
        Label.SetBounds(12, Top + 3, 80, 20)
        Box.SetBounds(100, Top, 185, 20)
        Me.Controls.Add(Label)
        Me.Controls.Add(Box)
    End Sub

    Private Sub OKbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKbutton.Click
        Parameters.ProxyAddress = Address.Text
        Parameters.ProxyPort = Port.Text
        Parameters.ProxyUser = Username.Text
        Parameters.ProxyPassword = Password.Text
        Parameters.ProxyAuthenticated = CheckBox1.Checked
        Me.Close()
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

End Class
