' Stand-in for InTheHand.Windows.Forms.ColorDialog: hands on to Windows Forms' own colour dialog.
Namespace InTheHand.Windows.Forms
    Public Class ColorDialog
        Inherits System.Windows.Forms.ColorDialog
    End Class
End Namespace
