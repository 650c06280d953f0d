Partial Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

End Class
