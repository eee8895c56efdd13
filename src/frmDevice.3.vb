Partial Public Class frmDevice
Inherits System.Windows.Forms.Form

End Class
