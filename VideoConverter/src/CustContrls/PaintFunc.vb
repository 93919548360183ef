' Strokes the outline of a rounded rectangle. DrawRoundRectangle trims the rectangle, asks
' getRoundRectangle for a path and draws it with a pen of the given colour and width, disposing
' both afterwards. The path runs clockwise: top edge, then each side joined by quarter-circle
' corners of radius r.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms

Namespace VideoConverter.CustContrls
	Friend Class PaintFunc

		Public Shared Sub DrawRoundRectangle(ByVal g As Graphics, ByVal rectangle As Rectangle, ByVal borderColor As Color, ByVal borderWidth As Single, ByVal r As Integer)
			g.SmoothingMode = SmoothingMode.HighQuality
			' Width and height shrink by one so the right and bottom strokes land inside; 100x30
			' at 0,0 gives Right 99, Bottom 29.
			rectangle = New Rectangle(rectangle.X, rectangle.Y, rectangle.Width - 1, rectangle.Height - 1)

			Using pen As New Pen(borderColor, borderWidth), path As GraphicsPath = getRoundRectangle(rectangle, r)
				g.DrawPath(pen, path)
			End Using
		End Sub

		Private Shared Function getRoundRectangle(ByVal rectangle As Rectangle, ByVal r As Integer) As GraphicsPath
			' d is the side of each corner arc's bounding square; r = 5 gives 10x10 squares.
			Dim d = 2 * r
			Dim path As New GraphicsPath()

			path.AddLine(New Point(rectangle.X + r, rectangle.Y), New Point(rectangle.Right - r, rectangle.Y))
			' Angles run clockwise from the positive x-axis; starting at 270 and sweeping 90 turns
			' from the top edge onto the right edge.
			path.AddArc(New Rectangle(rectangle.Right - d, rectangle.Y, d, d), 270, 90)
			path.AddLine(New Point(rectangle.Right, rectangle.Y + r), New Point(rectangle.Right, rectangle.Bottom - r))
			path.AddArc(New Rectangle(rectangle.Right - d, rectangle.Bottom - d, d, d), 0, 90)
			path.AddLine(New Point(rectangle.Right - r, rectangle.Bottom), New Point(rectangle.X + r, rectangle.Bottom))
			path.AddArc(New Rectangle(rectangle.X, rectangle.Bottom - d, d, d), 90, 90)
			path.AddLine(New Point(rectangle.X, rectangle.Bottom - r), New Point(rectangle.X, rectangle.Y + r))
			path.AddArc(New Rectangle(rectangle.X, rectangle.Y, d, d), 180, 90)

			Return path
		End Function
	End Class
End Namespace
