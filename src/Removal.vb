Public Class Removal

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The lines at y 68/69 sit just under the 68-pixel header picture, and 336/337 sit above the
    ''' buttons at y 348. Move them whenever the designer layout changes.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim top As New Pen(Drawing.Color.FromKnownColor(KnownColor.ControlLightLight))
        Dim bottom As New Pen(Drawing.Color.FromKnownColor(KnownColor.ControlDark))
        ' draw etched separator lines below the header and above the buttons
        g.DrawLine(bottom, 0, 68, Me.Width, 68)
        g.DrawLine(top, 0, 69, Me.Width, 69)
        g.DrawLine(bottom, 0, 336, Me.Width, 336)
        g.DrawLine(top, 0, 337, Me.Width, 337)
        top.Dispose()
        bottom.Dispose()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
