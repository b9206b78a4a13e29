' Draws marker and tool icons as GDI+ bitmaps at runtime. Each method creates a 32-bit ARGB
' bitmap, clears it to transparent, draws shapes and text, disposes its own fonts and Graphics,
' and returns the bitmap for the caller to own and dispose. Icons sized to their text first
' measure the string on a throwaway bitmap, then size the real bitmap from that width. CreatPin
' chooses between split-colour pins for letter codes and a text-sized plain pin. It colours the
' split pins through FarbeErmitten and FarbeSchrift, which return shared system brushes that must
' not be disposed.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class PinMaker
''' <summary>
''' Plakete als Marker
''' </summary>
	Public Function CreatePlakete(ByVal Text As String) As System.Drawing.Image
		Dim f As Font = New Font("Arial", 14.0F, FontStyle.Bold, GraphicsUnit.Pixel)
		Dim internText As String = Text
		Dim myBitmap As New Bitmap(16, 16, PixelFormat.Format32bppArgb)
		Dim tx As Graphics = Graphics.FromImage(myBitmap)
		' The 16x16 bitmap exists only to get a Graphics for MeasureString; the measured size
		' stays in s after both are disposed.
		Dim s As SizeF = tx.MeasureString(internText, f)
		tx.Dispose()
		myBitmap.Dispose()
		' The circle diameter is at least 18 px, otherwise the measured width. For example, a 30
		' px wide string gives x = 30 and a 31x31 bitmap, while a 10 px string keeps x = 18 and a
		' 19x19 bitmap.
		Dim x As Integer = 18
		If s.Width > x Then
			x = CInt(s.Width)
		End If
		Dim bmp = New Bitmap(x + 1, x + 1, PixelFormat.Format32bppArgb)
		Dim g As Graphics = Graphics.FromImage(bmp)

		g.SmoothingMode = SmoothingMode.AntiAlias
		g.Clear(Color.Transparent)

		g.FillEllipse(Brushes.LightGoldenrodYellow, 0, 0, x, x)
		' Centres the text horizontally on the circle. For x = 18 and a 10 px string it starts at
		' 9 - 5 = 4; text wider than 18 px starts at 0.
		g.DrawString(internText, f, Brushes.Black, New PointF(CSng(x / 2 - s.Width / 2), 2))
		f.Dispose()
		g.Dispose()
		Return bmp
	End Function
''' <summary>
''' Vertex in Tools
''' </summary>
	Public Function CreatePoint() As System.Drawing.Image
		' 9x9 icon: orange 3x3 squares in the four corners, a light gray outlined cross between
		' them, and black crosshair lines meeting at the centre pixel (4, 4).
		Dim bmp = New Bitmap(9, 9, PixelFormat.Format32bppArgb)
		Dim g As Graphics = Graphics.FromImage(bmp)
		g.SmoothingMode = SmoothingMode.AntiAlias
		g.Clear(Color.Transparent)
		g.FillRectangle(Brushes.Orange, 0, 0, 3, 3)
		g.FillRectangle(Brushes.Orange, 6, 0, 3, 3)
		g.FillRectangle(Brushes.Orange, 0, 6, 3, 3)
		g.FillRectangle(Brushes.Orange, 6, 6, 3, 3)

		g.DrawRectangle(Pens.LightGray, 0, 3, 8, 5)
		g.DrawRectangle(Pens.LightGray, 5, 0, 3, 8)
		g.DrawLine(Pens.Black, 0, 4, 8, 4)
		g.DrawLine(Pens.Black, 4, 8, 4, 0)
		g.Dispose()
		Return bmp
	End Function
''' <summary>
''' Start/Ziel als Marker
''' </summary>
	Public Function CreatPin(ByVal Text As String, Optional UpPin As Boolean = False) As System.Drawing.Image
		Dim f As Font = New Font("Arial", 14.0F, FontStyle.Bold, GraphicsUnit.Pixel)
		Dim internText As String = Text
		Dim RichtungsPin As Boolean = False
		' Split-colour pins apply only to non-numeric text of 2 or 3 characters whose every
		' character is one of A to E, such as "AB" or "CDE". Text like "A1", "12" or anything
		' containing F falls through to the plain pin.
		If Not IsNumeric(Text) Then
			If (Text.Length = 2 OrElse Text.Length = 3) Then
				Dim bu As New List(Of String)() From {
					"A",
					"B",
					"C",
					"D",
					"E"
				}
				If bu.Contains(Text.Substring(0, 1)) Then
					If bu.Contains(Text.Substring(1, 1)) Then

						If Text.Length = 3 Then
							If bu.Contains(Text.Substring(2, 1)) Then
								RichtungsPin = True
							End If
						Else
							RichtungsPin = True
						End If
					End If
				End If
			End If
		End If
		If RichtungsPin Then
			If internText.Length = 2 Then
				Dim Label1 As String = internText.Substring(0, 1)
				Dim Label2 As String = internText.Substring(1)

				' Split pins share a fixed 29x39 layout: a 28 px circle above a gray triangle
				' whose tip (14, 38) sits on the bottom row.
				Dim bmp = New Bitmap(29, 39, PixelFormat.Format32bppArgb)
				Dim g As Graphics = Graphics.FromImage(bmp)
				g.SmoothingMode = SmoothingMode.AntiAlias
				g.Clear(Color.Transparent)

				Dim pts As Point() = {New Point(0, 15), New Point(28, 15), New Point(14, 38)}
				g.FillPolygon(Brushes.Gray, pts)
				g.DrawPolygon(Pens.Black, pts)
				' GDI+ angles run clockwise from the positive x axis. So 270 with a 180 sweep is
				' the right half, used for the second letter, and 90 with 180 is the left half,
				' used for the first letter, matching the text positions x 1 and x 13.
				g.FillPie(FarbeErmitten(Label2), 0, 0, 28, 28, 270, 180)
				g.FillPie(FarbeErmitten(Label1), 0, 0, 28, 28, 90, 180)
				g.DrawPie(Pens.LightGray, 0, 0, 28, 28, 270, 180)
				g.DrawPie(Pens.LightGray, 0, 0, 28, 28, 90, 180)
				g.DrawEllipse(Pens.Black, 0, 0, 28, 28)
				g.DrawString(Label1, f, FarbeSchrift(Label1), New PointF(1, 3))
				g.DrawString(Label2, f, FarbeSchrift(Label2), New PointF(13, 3))

				f.Dispose()
				g.Dispose()
				Return bmp
			Else
				Dim Label1 As String = internText.Substring(0, 1)
				Dim Label2 As String = internText.Substring(1, 1)
				Dim Label3 As String = internText.Substring(2, 1)

				Dim bmp = New Bitmap(29, 39, PixelFormat.Format32bppArgb)
				Dim g As Graphics = Graphics.FromImage(bmp)
				g.SmoothingMode = SmoothingMode.AntiAlias
				g.Clear(Color.Transparent)

				Dim pts As Point() = {New Point(0, 15), New Point(28, 15), New Point(14, 38)}
				' Narrow light gray stripe on the left side of the triangle, drawn over its gray
				' fill.
				Dim pts2 As Point() = {New Point(7, 15), New Point(13, 15), New Point(14, 38)}

				g.FillPolygon(Brushes.Gray, pts)
				g.DrawPolygon(Pens.Black, pts)
				g.FillPolygon(Brushes.LightGray, pts2)

				' The whole circle is first filled with the third letter's colour. The two 135
				' degree pies then cover 270 to 45 and 135 to 270, leaving only the bottom 90
				' degree wedge in that colour.
				g.FillEllipse(FarbeErmitten(Label3), 0, 0, 28, 28)
				g.FillPie(FarbeErmitten(Label2), 0, 0, 28, 28, 270, 135)
				g.FillPie(FarbeErmitten(Label1), 0, 0, 28, 28, 135, 135)
				g.DrawPie(Pens.LightGray, 0, 0, 28, 28, 270, 135)
				g.DrawPie(Pens.LightGray, 0, 0, 28, 28, 135, 135)
				g.DrawEllipse(Pens.Black, 0, 0, 28, 28)

				' Smaller 11 px font so the third letter fits inside the bottom wedge at (9, 16).
				Dim f2 As Font = New Font("Arial", 11.0F, FontStyle.Bold, GraphicsUnit.Pixel)
				g.DrawString(Label1, f, FarbeSchrift(Label1), New PointF(1, 3))
				g.DrawString(Label2, f, FarbeSchrift(Label2), New PointF(13, 3))
				g.DrawString(Label3, f2, FarbeSchrift(Label3), New PointF(9, 16))
				f2.Dispose()
				f.Dispose()
				g.Dispose()
				Return bmp
			End If
		Else
			' Plain pin: at least 24 px wide and widened to the measured text. The height grows
			' with it, so the tip at y x stays inside.
			Dim x As Integer = 24
			Dim bmpS = New Bitmap(25, 25, PixelFormat.Format32bppArgb)
			Dim txS As Graphics = Graphics.FromImage(bmpS)
			Dim sS As SizeF = txS.MeasureString(internText, f)
			txS.Dispose()
			bmpS.Dispose()
			If sS.Width > x Then
				x = CInt(sS.Width)
			End If

			Dim bmp = New Bitmap(x + 1, x + 1, PixelFormat.Format32bppArgb)
			Dim g As Graphics = Graphics.FromImage(bmp)

			g.SmoothingMode = SmoothingMode.AntiAlias
			g.Clear(Color.Transparent)
			' Alpha 12 of 255 gives an almost invisible tint over the top-left 25x18 area, which
			' stays that size whatever x is.
			Using bg As New SolidBrush(Color.FromArgb(12, 255, 128, 255))
				g.FillRectangle(bg, 0, 0, 25, 18)
			End Using


			Dim pts As Point()
			If UpPin Then
				' Upward pin with its point at the top. For x = 24 the outline runs (0,24),
				' (24,24), (24,8), (12,0), (0,8) and back, and the text is drawn lower, at y 7.
				pts = New Point() {New Point(0, x), New Point(x, x), New Point(x, CInt(x * 1 / 3)), New Point(CInt(x / 2), 0),
				New Point(0, CInt(x * 1 / 3)), New Point(0, x)}
			Else
				' Downward pin with clipped top corners. For x = 24 the sides end at y 16 and the
				' tip is at (12, 24); CInt rounds fractions, so x = 25 gives 50/3 ≈ 16.67, which
				' becomes 17.
				pts = New Point() {New Point(0, 1), New Point(1, 0), New Point(x - 1, 0), New Point(x, 1), New Point(x, CInt(x * 2 / 3)), New Point(CInt(x / 2), x), New Point(0, CInt(x * 2 / 3)), New Point(0, 0)}
			End If

			' The exact text "●" gets a yellow fill whatever UpPin is; other text gets light
			' salmon for up pins and light green otherwise.
			If Text = "●" Then
				g.FillPolygon(Brushes.Yellow, pts)
			Else
				If UpPin Then
					g.FillPolygon(Brushes.LightSalmon, pts)
				Else
					g.FillPolygon(Brushes.LightGreen, pts)
				End If
			End If
			g.DrawPolygon(Pens.Black, pts)
			g.DrawString(internText, f, Brushes.Black, New PointF(CSng(x / 2 - sS.Width / 2), If(UpPin, 7, 2)))
			f.Dispose()
			g.Dispose()
			Return bmp
		End If

	End Function
''' <summary>
''' Endmarker Routen
''' </summary>
	Public Function CreatEndePin(ByVal DFarbe As System.Windows.Media.Color) As System.Drawing.Image
		Dim f As Font = New Font("Arial", 22.0F, FontStyle.Bold, GraphicsUnit.Pixel)
		Dim br As New System.Drawing.ColorConverter()
		Dim brus As New System.Windows.Media.BrushConverter()

		' The WPF colour is turned into a string with BrushConverter and parsed back with the
		' System.Drawing ColorConverter, giving a GDI+ colour for the new SolidBrush.
		Dim Farbe As System.Drawing.Brush = New SolidBrush(CType(br.ConvertFromString(brus.ConvertToString(DFarbe)), System.Drawing.Color))

		Dim bmp = New Bitmap(29, 39, PixelFormat.Format32bppArgb)
		Dim g As Graphics = Graphics.FromImage(bmp)
		g.SmoothingMode = SmoothingMode.AntiAlias
		g.Clear(Color.Transparent)

		Dim pts As Point() = {New Point(0, 15), New Point(28, 15), New Point(14, 38)}
		g.FillPolygon(Brushes.Gray, pts)
		g.DrawPolygon(Pens.Black, pts)

		g.FillEllipse(Farbe, 0, 0, 28, 28)
		g.DrawEllipse(Pens.Black, 0, 0, 28, 28)
		' This brush is the only one created here, so it is the only one disposed; the gray and
		' black system brushes and pens are shared.
		Farbe.Dispose()
		f.Dispose()
		g.Dispose()
		Return bmp
	End Function
''' <summary>
''' Nicht definierter Marker
''' </summary>
	Public Function CreatUnkownPin() As System.Drawing.Image
		Dim f As Font = New Font("Arial", 22.0F, FontStyle.Bold, GraphicsUnit.Pixel)
		Dim bmp = New Bitmap(29, 39, PixelFormat.Format32bppArgb)
		Dim g As Graphics = Graphics.FromImage(bmp)
		g.SmoothingMode = SmoothingMode.AntiAlias
		g.Clear(Color.Transparent)


		Dim pts As Point() = {New Point(0, 15), New Point(28, 15), New Point(14, 38)}

		g.FillPolygon(Brushes.Gray, pts)
		g.DrawPolygon(Pens.Black, pts)
		g.FillEllipse(Brushes.Red, 0, 0, 28, 28)
		g.DrawEllipse(Pens.Black, 0, 0, 28, 28)
		' Same layout as the end pin, but red with a light gray question mark in the 22 px font.
		g.DrawString("?", f, Brushes.LightGray, New PointF(3, 3))
		f.Dispose()
		g.Dispose()
		Return bmp
	End Function

	''' <summary>
	''' Text colour for one letter: light gray for "A", which is filled dark blue, and black for
	''' every other letter.
	''' </summary>
	Private Function FarbeSchrift(ByVal Klasse As String) As Brush
		Select Case Klasse
			Case "A"
				Return Brushes.LightGray
			Case Else
		End Select
		Return Brushes.Black
	End Function

	Private Function FarbeErmitten(ByVal Klasse As String) As Brush
		Select Case Klasse
			Case "A"
				Return Brushes.DarkBlue
			Case "B"
				Return Brushes.SteelBlue
			Case "C"
				Return Brushes.LimeGreen
			Case "D"
				Return Brushes.Yellow
			Case "E"
				Return Brushes.Red
			Case "F"
				Return Brushes.Fuchsia
			Case Else
		End Select

		' Any letter other than A to F gets dark gray.
		Return Brushes.DarkGray

	End Function
End Class
