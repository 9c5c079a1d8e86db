Partial Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

End Class
