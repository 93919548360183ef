' A Panel that, after its designer initialisation, enables optimised double buffering with all
' painting done in WM_PAINT to cut flicker.
Namespace VideoConverter.CustContrls

Public Class DoubleBufferedPanel

    Inherits System.Windows.Forms.Panel

    Public Sub New()
        Me.InitializeComponent()
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
                    System.Windows.Forms.ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

End Class
End Namespace
