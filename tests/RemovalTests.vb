Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class RemovalTests
    <Theory>
    <InlineData("btnNext", DialogResult.OK)>
    <InlineData("btnCancel", DialogResult.Cancel)>
    Public Sub ButtonClosesDialogWithItsResult(ByVal button As String, ByVal expected As DialogResult)
        Using dialog As New Playa_TraX_Install_Class.Removal()
            Dim previousEnabled As Boolean = True
            ' Clicking inside Shown runs once the modal loop is up, so ShowDialog returns that
            ' button's DialogResult; Previous's state is read before the dialog closes.
            AddHandler dialog.Shown, Sub()
                                         previousEnabled = dialog.Controls("btnPrevious").Enabled
                                         CType(dialog.Controls(button), Button).PerformClick()
                                     End Sub
            Assert.Equal(expected, dialog.ShowDialog())
            Assert.NotNull(dialog.Icon)
            ' Previous is expected disabled when the dialog first shows.
            Assert.False(previousEnabled)
        End Using
    End Sub
End Class
