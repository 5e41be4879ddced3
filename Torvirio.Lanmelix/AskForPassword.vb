''' <summary>
''' A dialog form that collects a user name and password. Init sets the window caption. Clicking OK
''' copies both text boxes into the fields behind UserName and Password and sets DialogResult to OK,
''' which ends a modal ShowDialog. If the dialog is closed any other way, both properties keep
''' whatever the caller set before.
''' </summary>
Public Class AskForPassword

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  Private m_sUserName As String
  Private m_sPassword As String

  'Properties
  Public Property Password() As String
    Get
      Return m_sPassword
    End Get
    Set(ByVal Value As String)
      m_sPassword = Value
    End Set
  End Property
  Public Property UserName() As String
    Get
      Return m_sUserName
    End Get
    Set(ByVal Value As String)
      m_sUserName = Value
    End Set
  End Property
  Public Sub Init(ByVal dialogTitle As String)
    Me.Text = dialogTitle
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Me.m_sPassword = Me.txtPassword.Text
    Me.m_sUserName = Me.txtUserName.Text
    Me.DialogResult = Windows.Forms.DialogResult.OK
  End Sub
End Class
