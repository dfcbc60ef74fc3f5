Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

End Class
