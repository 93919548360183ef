' Paints each list entry of a combo box itself. Every row gets a white background, except a
' highlighted dropdown row, which is filled with the selected-item colour. An optional image
' follows, then the item text, centred vertically. NewComboboxItem carries the image, text and
' integer value, and its ToString supplies the drawn text. The selection brush is rebuilt whenever
' SelectedItemColor is set, and the constructor sets it so the brush exists before the first draw.
' Item images appear only while ShowImage is True.
Imports System.Drawing
Imports System.Windows.Forms
Imports VideoConverter.CustContrls

Namespace VideoConverter.CustContrls
	Friend Class NewCombobox
		Inherits ComboBox

#Region " Variables "

		''' <summary>
		''' Fill used for a highlighted dropdown row; replaced each time SelectedItemColor is
		''' assigned.
		''' </summary>
		Private _brush_item_back As Brush

		Private _selectedItemColor As Color

		Public Property HeaderBorderColor() As Color

		Public Property SelectedItemColor() As Color
			Get
				Return _selectedItemColor
			End Get
			Set(ByVal value As Color)
				_selectedItemColor = value
				' The previous brush is disposed before replacement, so repeated colour changes
				' keep one brush alive.
				If _brush_item_back IsNot Nothing Then _brush_item_back.Dispose()
				_brush_item_back = New SolidBrush(_selectedItemColor)
			End Set
		End Property

		Public Property ShowImage() As Boolean

#End Region

		''' <summary>
		''' Nuevos colores predefinidos para controlar.
		''' </summary>
		Public Sub New()
			MyBase.New()
			' OwnerDrawVariable hands row painting to OnDrawItem below.
			DrawMode = DrawMode.OwnerDrawVariable
			HeaderBorderColor = ColorTranslator.FromHtml("#878888")
			' Assigning through the property rather than the field creates the selection brush
			' that OnDrawItem relies on.
			SelectedItemColor = ColorTranslator.FromHtml("#3399FF")
		End Sub

		''' <summary>
		''' Funciones y propiedades para el delegado "OnDrawItem" "DrawItemEventArgs".
		''' </summary>
		Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)

			' Index -1 means no item to draw; skipping it avoids Items(e.Index) failing.
			If Not (Items.Count = 0 OrElse e.Index = -1) Then

				Dim fore_color = e.ForeColor

				Dim _drawBrush As Brush = Brushes.White

				' A selected row in the edit area keeps the white fill but uses the control's
				' ForeColor; a selected dropdown row gets the selection brush.
				If CBool(e.State And DrawItemState.Selected) Then
					If CBool(e.State And DrawItemState.ComboBoxEdit) Then
						fore_color = ForeColor
					Else
						_drawBrush = _brush_item_back
					End If
				End If

				e.Graphics.FillRectangle(_drawBrush, e.Bounds)

				' A zero-size rectangle makes the text start at Bounds.X + 2 when no image is
				' drawn.
				Dim rectimg As New Rectangle(e.Bounds.X, e.Bounds.Y, 0, 0)

				If ShowImage Then
					Dim item = TryCast(Items(e.Index), NewComboboxItem)
					If item IsNot Nothing Then
						If item.Image IsNot Nothing Then
							' The image keeps its own width and spans the row height; a 16-px
							' image puts the text at X + 18.
							rectimg = New Rectangle(e.Bounds.Location.X, e.Bounds.Location.Y, item.Image.Width, e.Bounds.Height)
							e.Graphics.DrawImage(item.Image, rectimg)
						End If
					End If
				End If

				' Text width is what remains after the image and a 2-px gap, e.g. 120 - 16 - 2 =
				' 102.
				Dim rectText As New Rectangle(rectimg.Right + 2, rectimg.Y, e.Bounds.Width - rectimg.Width - 2, e.Bounds.Height - -2)
				Dim strText = Items(e.Index).ToString()
				Dim _stringFormat As StringFormat = New StringFormat With {.LineAlignment = StringAlignment.Center}


				Dim sb As Brush = New SolidBrush(fore_color)
				e.Graphics.DrawString(strText, e.Font, sb, rectText, _stringFormat)
				' Brush and format are created per row, so they are released after each draw.
				sb.Dispose()
				_stringFormat.Dispose()
				MyBase.OnDrawItem(e)
			End If
		End Sub

	End Class

	Public Class NewComboboxItem

		''' <summary>
		''' Nuevos elementos para terminar de controlar las funciones y propiedades del control "ComboBox".
		''' </summary>
		Public Sub New()
		End Sub

		Public Overrides Function ToString() As String
			Return Text
		End Function

		Public Property Image As Image

		Public Property Text As String

		Public Property Value As Integer

		Public Sub New(value As Integer, text As String, img As Image)
			Me.Value = value
			Me.Text = text
			Me.Image = img
		End Sub

	End Class

End Namespace
