' Shows the Removal dialog, as a calling program does, and prints the DialogResult it returned.
Module RemovalExample
    Sub Main()
        Dim result As System.Windows.Forms.DialogResult = New Playa_TraX_Install_Class.Removal().ShowDialog()
        Console.WriteLine(result.ToString())
    End Sub
End Module
