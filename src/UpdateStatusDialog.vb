''' <summary>
''' Exposes a label's text as StatusLine1, and each set repaints the dialog at once so the new text
''' shows immediately.
''' </summary>
Public Class UpdateStatusDialog

    Public Property StatusLine1 As String
        Get
            Return lblStatusLine1.Text
        End Get
        Set(value As String)
            lblStatusLine1.Text = value
            Me.Refresh()
        End Set
    End Property

End Class
