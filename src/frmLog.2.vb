Imports JRO
Imports System.Drawing.Printing
Imports CalibrationStation.DBModule

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

End Class
