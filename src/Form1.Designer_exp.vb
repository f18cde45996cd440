''' <summary>
''' Empty declaration of the conversion form class; its members come from the partial part.
''' </summary>
Public Class frmOtherConversion

End Class
