''' <summary>
''' Shows startup progress text in its label and repaints it at once on every assignment.
''' </summary>
Public Class FormStartup
    Public Property Info As String
        Set(value As String)
            lbl.Text = value
            lbl.Refresh()
        End Set
        Get
            Return lbl.Text
        End Get
    End Property


    Public Sub Start()
        Show()
    End Sub

End Class
