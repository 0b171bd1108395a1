''' <summary>
''' Carries two integer IDs that callers set and read through DGLRID and PID. Clicking the OK button
''' only closes the form and does not touch either value.
''' </summary>
Public Class FrmTouchPrompts

    Private DeleteGLRecallID As Integer
    Private PromptID As Integer

    Public Property DGLRID() As Integer
        Get
            Return DeleteGLRecallID
        End Get
        Set(ByVal value As Integer)
            DeleteGLRecallID = value
        End Set
    End Property

    Public Property PID() As Integer
        Get
            Return PromptID
        End Get
        Set(ByVal value As Integer)
            PromptID = value
        End Set
    End Property

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Me.Close()
    End Sub
End Class
