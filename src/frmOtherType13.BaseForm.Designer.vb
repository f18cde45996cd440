Partial Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

End Class
