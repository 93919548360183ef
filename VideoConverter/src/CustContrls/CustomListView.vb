' Draws a ListView entirely in code. Header cells get a stretched background image or a solid
' colour, a gradient divider and text. Selected rows get a flat fill. Every cell's text goes
' through PrintString, which trims it with ".." to fit and centres it vertically. The item handler
' draws only the first column's text and the subitem handler skips column 0, so each cell's text
' is painted once. OnColumnWidthChanging holds or limits column resizing according to
' AllowChangColumnWidth.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D

Namespace VideoConverter.CustContrls
Public Class CustomListView
    Inherits ListView

    Public Sub New()
        InitializeComponent()
        ' OwnerDraw makes the three OnDraw overrides below responsible for all header, item and
        ' subitem painting, and double buffering keeps that repainting from flickering.
        Me.OwnerDraw = True
        Me.DoubleBuffered = True
    End Sub
    '这两个属性不想写成自定义属性，其实应该设置成自定义。
    Private _allowChangColumnWidth As Boolean

    ''' <summary>
    ''' When False, OnColumnWidthChanging keeps each column at its current width; the backing field
    ''' starts as False.
    ''' </summary>
    Public Property AllowChangColumnWidth() As Boolean
        Get
            Return _allowChangColumnWidth
        End Get
        Set(ByVal value As Boolean)
            _allowChangColumnWidth = value
        End Set
    End Property
#Region " Hanlde Resize Column "

    Protected Overrides Sub OnColumnWidthChanging(ByVal e As ColumnWidthChangingEventArgs)
        ' The width chosen is the column's current width when resizing is off. Otherwise it is the
        ' requested width, except that requests under 45 pixels become a random width from 45 to
        ' 49, because Random.Next excludes its upper bound. Example: dragging to 30 gives
        ' something like 47, while dragging to 120 keeps 120.
        Dim rtnum As Integer = e.NewWidth

        If Not Me.AllowChangColumnWidth Then
            rtnum = Me.Columns(e.ColumnIndex).Width
        ElseIf e.NewWidth < 45 Then
            Dim rdd As New Random()
            rtnum = rdd.Next(45, 50)
        End If

        e.NewWidth = rtnum
        e.Cancel = True

        MyBase.OnColumnWidthChanging(e)
    End Sub

#End Region

#Region " Hanlde Draw Column "

    Private _columnsHeaderBackColor As Color = Color.Red

    <Category("外观"), Description("列表头背景色"), Browsable(True)> _
           Public Property ColumnsHeaderBackColor() As Color
        Get
            Return Me._columnsHeaderBackColor
        End Get
        Set(ByVal value As Color)
            Me._columnsHeaderBackColor = value
        End Set
    End Property


    Private _columnsHeaderBackImage As Bitmap

    <Category("外观"), Description("列表头背景图"), Browsable(True)> _
        Public Property ColumnsHeaderBackImage() As Bitmap
        Get
            Return Me._columnsHeaderBackImage
        End Get
        Set(ByVal value As Bitmap)
            Me._columnsHeaderBackImage = value
        End Set
    End Property

    Protected Overrides Sub OnDrawColumnHeader(ByVal e As DrawListViewColumnHeaderEventArgs)
        MyBase.OnDrawColumnHeader(e)

        If Not Me.ColumnsHeaderBackImage Is Nothing Then
            ' The whole source image is scaled into each header cell's bounds, so one image serves
            ' every column whatever its width.
            e.Graphics.DrawImage(Me.ColumnsHeaderBackImage, e.Bounds, New Rectangle(0, 0, Me.ColumnsHeaderBackImage.Width, Me.ColumnsHeaderBackImage.Height), GraphicsUnit.Pixel)
        Else
            Using backBrush As New SolidBrush(Me.ColumnsHeaderBackColor)
                e.Graphics.FillRectangle(backBrush, e.Bounds)
            End Using
        End If

        Try
            ' The divider is a one-pixel line on the cell's right edge, running from half of
            ' Bounds.Bottom down to Bounds.Bottom, drawn with a vertical blue gradient pen.
            Using whiteBrush As New LinearGradientBrush(e.Bounds, Color.FromArgb(44, 105, 140), Color.FromArgb(30, 135, 174), LinearGradientMode.Vertical), _
                  blackBrush As New LinearGradientBrush(e.Bounds, Color.FromArgb(30, 135, 174), Color.FromArgb(44, 105, 140), LinearGradientMode.Vertical), _
                  dividerPen As New Pen(blackBrush)
                e.Graphics.DrawLine(dividerPen, Fix(e.Bounds.Right - 1), Fix((e.Bounds.Bottom - 1) \ 2), Fix(e.Bounds.Right - 1), Fix(e.Bounds.Bottom - 1))
            End Using

        Catch ex As Exception
            MessageBox.Show("Failed to paint." & vbLf & ex.Message)
        End Try

        Using textBrush As New SolidBrush(Me.ForeColor)
            PrintString(e.Graphics, textBrush, e.Header.Text, e.Bounds, e.Font)
        End Using
    End Sub

#End Region

#Region " Hanlde Draw Item "

    Private _selectedBackColor As Color = Color.Blue

    <Category("外观"), Description("选中项颜色"), Browsable(True)> _
        Public Property SelectedBackColor() As Color
        Get
            Return Me._selectedBackColor
        End Get
        Set(ByVal value As Color)
            Me._selectedBackColor = value
        End Set
    End Property


    Private _selectedBackImage As Bitmap

    <Category("外观"), Description("选中项背景图"), Browsable(True)> _
        Public Property SelectedBackImage() As Bitmap
        Get
            Return Me._selectedBackImage
        End Get
        Set(ByVal value As Bitmap)
            Me._selectedBackImage = value
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawListViewItemEventArgs)
        If e.Item.Selected Then
            Using selBrush As New SolidBrush(Me._selectedBackColor)
                e.Graphics.FillRectangle(selBrush, e.Bounds)
            End Using
        End If

        ' In Details view the item text is clipped to the first column's width, so it stops before
        ' the subitem columns that OnDrawSubItem paints.
        Dim textWidth As Integer = e.Bounds.Width
        If Me.View = System.Windows.Forms.View.Details AndAlso Me.Columns.Count > 0 Then
            If Me.Columns(0).Width < textWidth Then
                textWidth = Me.Columns(0).Width
            End If
        End If

        Using textBrush As New SolidBrush(Me.ForeColor)
            PrintString(e.Graphics, textBrush, e.Item.Text, New Rectangle(e.Bounds.X, e.Bounds.Y, textWidth, e.Bounds.Height), Me.Font)
        End Using
    End Sub

#End Region

#Region " Hanlde Draw SubItem "

    Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)

        ' Column 0 holds the item text that OnDrawItem already drew, so drawing it here would
        ' paint it twice.
        If e.ColumnIndex = 0 Then
            Return
        End If

        Using textBrush As New SolidBrush(Me.ForeColor)
            PrintString(e.Graphics, textBrush, e.SubItem.Text, e.Bounds, Me.Font)
        End Using
    End Sub

#End Region

#Region " Print String "

    ''' <summary>
    ''' Text wider than cell.Width - 2 loses characters from its end until the rest plus ".." fits
    ''' in cell.Width - 4. It is then drawn 4 pixels from the left edge and centred vertically.
    ''' Example: in a 100-pixel cell, text measuring 130 is shortened until text plus ".." measures
    ''' at most 96. If nothing fits, the loop stops at an empty string and only ".." is drawn.
    ''' </summary>
    Private Sub PrintString(ByVal g As Graphics, ByVal drawBrush As Brush, ByVal strValue As String, ByVal cell As Rectangle, ByVal font As Font)
        ' Set the printing location.
        Dim pt As PointF
        Dim sizeF As SizeF = g.MeasureString(strValue, font)
        Dim shortened As String = strValue

        If CType(sizeF.Width, Integer) > cell.Width - 2 Then
            While g.MeasureString(shortened + "..", font).Width > cell.Width - 4 AndAlso shortened <> ""
                shortened = shortened.Remove(shortened.Length - 1)
            End While
            shortened += ".."
        End If

        sizeF = g.MeasureString(shortened, font)
        pt = New PointF(4 + cell.X, ((cell.Height - sizeF.Height) / 2) + cell.Y)
        g.DrawString(shortened, font, drawBrush, pt, StringFormat.GenericDefault)
    End Sub

#End Region

End Class
End Namespace
