' A Panel that switches on double buffering and all-painting-in-WM_PAINT to reduce flicker when it
' redraws.
Imports System.Drawing.Imaging

Namespace VideoConverter.CustContrls

Public Class CustPanel
    Inherits Panel

    Public Sub New()
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()     '清除Control样式后需要更新样式系统

    End Sub

End Class
End Namespace
