' Draws a progress bar for one ListView row in the list's second column, with the percentage text
' in a strip kept free at the right of that column; the drawing goes straight onto the control's
' surface rather than into the item.
Namespace AutoFTPManager
Module modProgress
	''' <summary>
	''' A throwaway TextBox supplies the default font size, and four times its point size is
	''' reserved for the text. Returns 0 when the column is too narrow, in which case the text goes
	''' into the subitem instead. Returns -1 when the bar would fill the whole area, which no x of
	''' 100 or less reaches, and returns 1 after drawing. Example: width 100 and 8.25 pt reserve 33,
	''' leaving 67; x = 50 gives CInt(33.5) - 1 = 33 pixels.
	''' </summary>
	Public Function progress(ByVal lst As ListView, ByVal lstItem As ListViewItem, ByVal x As Integer) As Integer
		Dim tmp As New TextBox
		tmp.Text = "100%"
        If lst.Columns(1).Width - tmp.Font.SizeInPoints * 4 <= 0 Then
            lstItem.SubItems(1).Text = CStr(x) + "%"
            Return 0
        End If

		Dim g As Graphics = lstItem.ListView.CreateGraphics
		g.DrawRectangle(Pens.Black, lst.Columns(0).Width, lstItem.Bounds.Top, CInt(lst.Columns(1).Width - tmp.Font.SizeInPoints * 4 - 1), lstItem.Bounds.Height - 4)
		Dim iWidth As Integer = CInt((lst.Columns(1).Width - tmp.Font.SizeInPoints * 4) * x / 100) - 1
		If iWidth >= CInt(lst.Columns(1).Width - tmp.Font.SizeInPoints * 4) Then
			g.Dispose()
			Return -1
		End If
        g.CompositingMode = System.Drawing.Drawing2D.CompositingMode.SourceCopy
		Dim prgRect As New Rectangle(lst.Columns(0).Width, lstItem.Bounds.Top, iWidth, lstItem.Bounds.Height - 4)
		g.FillRectangle(Brushes.White, prgRect)
		g.FillRectangle(Brushes.Blue, prgRect)
		' Blanks the reserved text strip so the previous percentage does not show under the new
		' one.
		g.FillRectangle(Brushes.White, CInt(lst.Columns(0).Width + lst.Columns(1).Width - (tmp.Font.SizeInPoints * 4)), lstItem.Bounds.Top - 2, CInt(tmp.Font.SizeInPoints * 4), lstItem.Bounds.Height)

		g.DrawString(CStr(x) + "%", System.Windows.Forms.SystemInformation.MenuFont, Brushes.Black, (lst.Columns(0).Width + lst.Columns(1).Width) - tmp.Font.SizeInPoints * 4, CSng(lstItem.Bounds.Top - 2))

		g.Dispose()
		Return 1
	End Function
End Module
End Namespace
