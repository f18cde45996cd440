' Stand-in for DevComponents DotNetBar OfficeForm, the base class of the conversion screens: a plain Form.
Namespace DevComponents.DotNetBar

    Public Class OfficeForm
        Inherits Form

    End Class

End Namespace
