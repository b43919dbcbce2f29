''' <summary>
''' Modal message dialog: the constructor fills a read-only text box with the message, selects all
''' of it, sets the title label and shows itself, so New returns only after the dialog is closed.
''' </summary>
Public Class CustomException

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Setting DialogResult before closing lets the blocking ShowDialog in New return.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Public Sub New(ByVal Msg As String, Optional ByVal Title As String = "Error")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With Me.errmsg
            .Text = Msg
            .ReadOnly = True
            .SelectionStart = 0
            .SelectionLength = .TextLength
        End With

        Me.Label1.Text = Title

        Me.ShowDialog()

    End Sub
End Class
