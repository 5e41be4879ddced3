Public Class ErrorDialog

    Public Sub New()
        MyBase.New()
    
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    'constructor allowing create of dialog with abort only
    Public Sub New(ByVal abortOnly As Boolean)
        MyBase.New()
    
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If abortOnly Then
            btnCont.Visible = False
            ' With Continue hidden, Abort is centred on its parent's width; a parent 578 wide and
            ' a 64-wide button give Left 257.
            btnAbort.Left = CInt((btnAbort.Parent.Width - btnAbort.Width) / 2)
        End If
    End Sub

    Private Sub btnCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCont.Click
        ' Yes tells the caller to continue; Abort and Escape both return Cancel.
        DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
