#Region "Imports"
Option Strict On
Option Explicit On 
Imports System      'used for data conversion
Imports System.IO   'used to read the excitation files.
Imports System.Threading 'used to suspend background thread

#End Region

Partial Public Class frmDevice
    Inherits System.Windows.Forms.Form

#Region "Various Global Variables"

#Region "begin Serial Stuff"

#End Region

#End Region

#Region "Forms Code"


#Region "GroupBox 1 - Device Type"

#End Region

End Class
#End Region
