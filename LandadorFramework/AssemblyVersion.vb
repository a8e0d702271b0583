Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' The application's icon and the logo of the about box, drawn here once: a blue rounded square
''' with a white "L", and the name beside it on the logo.
''' </summary>
Public NotInheritable Class AssemblyVersion

	Private Shared mIcon As Icon
	Private Shared mLogo As Image
	Private Shared ReadOnly mLock As New Object

	Private Sub New()
	End Sub

	Public Shared ReadOnly Property Icon As Icon
		Get
			SyncLock mLock
				If mIcon Is Nothing Then
					Using bmp As New Bitmap(32, 32, PixelFormat.Format32bppArgb)
						Using g As Graphics = Graphics.FromImage(bmp)
							drawMark(g, New Rectangle(0, 0, 32, 32))
						End Using
						mIcon = New Icon(New MemoryStream(toIco(bmp)))
					End Using
				End If
				Return mIcon
			End SyncLock
		End Get
	End Property

	Public Shared ReadOnly Property LogoAbout As Image
		Get
			SyncLock mLock
				If mLogo Is Nothing Then
					Dim bmp As New Bitmap(200, 64, PixelFormat.Format32bppArgb)
					Using g As Graphics = Graphics.FromImage(bmp)
						g.Clear(Color.White)
						drawMark(g, New Rectangle(4, 4, 56, 56))
						Using f As New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold, GraphicsUnit.Pixel)
							g.DrawString("Landador", f, Brushes.SteelBlue, 68, 22)
						End Using
					End Using
					mLogo = bmp
				End If
				Return mLogo
			End SyncLock
		End Get
	End Property

	Private Shared Sub drawMark(ByVal g As Graphics, ByVal r As Rectangle)
		g.SmoothingMode = SmoothingMode.AntiAlias
		Dim d As Integer = r.Width \ 4
		Using path As New GraphicsPath
			path.AddArc(r.X, r.Y, d, d, 180, 90)
			path.AddArc(r.Right - d - 1, r.Y, d, d, 270, 90)
			path.AddArc(r.Right - d - 1, r.Bottom - d - 1, d, d, 0, 90)
			path.AddArc(r.X, r.Bottom - d - 1, d, d, 90, 90)
			path.CloseFigure()
			g.FillPath(Brushes.SteelBlue, path)
		End Using
		' The "L": a vertical and a horizontal bar.
		Dim w As Integer = Math.Max(2, r.Width \ 8)
		g.FillRectangle(Brushes.White, r.X + r.Width * 3 \ 10, r.Y + r.Height \ 5, w, r.Height * 3 \ 5)
		g.FillRectangle(Brushes.White, r.X + r.Width * 3 \ 10, r.Y + r.Height * 4 \ 5 - w, r.Width * 2 \ 5, w)
	End Sub

	''' <summary>The bitmap as an .ico file with one 32-bit image (BMP data and an AND mask).</summary>
	Private Shared Function toIco(ByVal bmp As Bitmap) As Byte()
		Dim w As Integer = bmp.Width, h As Integer = bmp.Height
		Dim maskStride As Integer = ((w + 31) \ 32) * 4
		Dim imageSize As Integer = 40 + w * h * 4 + maskStride * h
		Using ms As New MemoryStream, bw As New BinaryWriter(ms)
			' ICONDIR and one ICONDIRENTRY
			bw.Write(0US) : bw.Write(1US) : bw.Write(1US)
			bw.Write(CByte(w Mod 256)) : bw.Write(CByte(h Mod 256)) : bw.Write(CByte(0)) : bw.Write(CByte(0))
			bw.Write(1US) : bw.Write(32US) : bw.Write(imageSize) : bw.Write(22)
			' BITMAPINFOHEADER; the height counts the colour rows and the mask rows
			bw.Write(40) : bw.Write(w) : bw.Write(h * 2) : bw.Write(1US) : bw.Write(32US)
			bw.Write(0) : bw.Write(w * h * 4 + maskStride * h) : bw.Write(0) : bw.Write(0) : bw.Write(0) : bw.Write(0)
			' BGRA rows, bottom-up
			For y As Integer = h - 1 To 0 Step -1
				For x As Integer = 0 To w - 1
					Dim c As Color = bmp.GetPixel(x, y)
					bw.Write(c.B) : bw.Write(c.G) : bw.Write(c.R) : bw.Write(c.A)
				Next
			Next
			' AND mask: all 0, the alpha channel decides
			bw.Write(New Byte(maskStride * h - 1) {})
			bw.Flush()
			Return ms.ToArray
		End Using
	End Function

End Class
