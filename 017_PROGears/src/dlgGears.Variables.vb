Imports System.Math

Partial Public Class dlgGears
    Inherits System.Windows.Forms.Form

#Region "Variables"
#Region "UI"
    '-----------SPUR-------------

#End Region
#End Region
End Class
