''' <summary>
''' Checks per-day settings on a single December 2026 calendar: text, marks, colours, the active
''' date and holidays. Each test sets days through the control's public methods. It then cuts each
''' day's cell from the calendar's drawn bitmap with Host.Drawn and counts pixels of the colour it
''' set. Thresholds such as "&gt; 50" tell a filled area apart from a few stray pixels of the same
''' colour.
''' </summary>
Public Class DayTests
    Private Shared ReadOnly D10 As New Date(2026, 12, 10)
    Private Shared ReadOnly D11 As New Date(2026, 12, 11)
    Private Shared ReadOnly D17 As New Date(2026, 12, 17)

    ''' <summary>
    ''' Fixes the grid on December 2026 before the form is shown, so the dates used below are on
    ''' screen whatever today's date is.
    ''' </summary>
    Private Shared Function Shown() As Host
        Return New Host(Sub(C) C.StartYM = 202612)
    End Function

    <Fact>
    Public Sub SetsAppendsDrawsAndClearsDayText()
        Using H As Host = Shown()
            H.Cal.TextFont = New Font("MS UI Gothic", 12)
            ' The "%/%" in the text becomes a line break, as the GetText check below shows.
            H.Cal.SetText(D10, "A%/%B")
            H.Cal.AppendText(D10, "C", True)
            H.Cal.SetForeColor(D10, Color.Lime)
            ' Moving the active date to the 17th keeps its orange highlight off the 10th, whose
            ' colours are counted.
            H.Cal.ActiveDate = D17
            Assert.Equal("A" & vbCrLf & "B" & vbCrLf & "C", H.Cal.GetText(D10))
            Assert.True(Host.Count(H.Drawn(D10), Color.Lime) > 0)
            H.Cal.ShowToolTip = True
            ' Hovering over the 10th's centre with ShowToolTip on puts that day's text into the
            ' base calendar's tooltip for the picture box.
            Host.Invoke(H.PB, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, H.At(D10).X, H.At(D10).Y, 0))
            Assert.Equal(H.Cal.GetText(D10), CType(Host.Field(H.Base, "_TT"), ToolTip).GetToolTip(H.PB))
            ' An index of -1 here clears the 10th's text, and with no text left nothing is drawn
            ' in its lime fore colour.
            H.Cal.ClearText(-1)
            Assert.Equal("", H.Cal.GetText(D10))
            Assert.Equal(0, Host.Count(H.Drawn(D10), Color.Lime))
        End Using
    End Sub

    <Fact>
    Public Sub DrawsLeftAndRightMarksInTheirColours()
        Using H As Host = Shown()
            H.Cal.SetLeftMark(D10, "L")
            H.Cal.SetLeftMarkBackColor(D10, Color.Lime)
            H.Cal.SetRightMark(D10, "R")
            H.Cal.SetRightMarkBackColor(D10, Color.Magenta)
            H.Cal.SetRightMarkForeColor(D10, Color.Yellow)
            H.Cal.ActiveDate = D17
            Assert.Equal("L", H.Cal.GetLeftMarked(D10))
            Assert.Equal("R", H.Cal.GetRightMarked(D10))
            Dim Cell As Bitmap = H.Drawn(D10)
            ' The left mark's back colour lies in the cell's left half and the right mark's in its
            ' right half; the yellow fore colour may be anywhere in the cell.
            Assert.True(Host.Count(Cell.Clone(New Rectangle(0, 0, Cell.Width \ 2, Cell.Height), Cell.PixelFormat), Color.Lime) > 0)
            Assert.True(Host.Count(Cell.Clone(New Rectangle(Cell.Width \ 2, 0, Cell.Width \ 2, Cell.Height), Cell.PixelFormat), Color.Magenta) > 0)
            Assert.True(Host.Count(Cell, Color.Yellow) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub ColoursDaysAndClearsTheirBackColours()
        Using H As Host = Shown()
            Dim Jan2 As New Date(2027, 1, 2)
            ' December 2026 starts on a Tuesday, so the last row of the Sunday-start grid runs
            ' from Sunday 27 December to Saturday 2 January. The 2nd is therefore drawn here
            ' although it belongs to the next month.
            H.Cal.SetBackColor(D10, Color.Lime, False)
            H.Cal.SetBackColor(Jan2, Color.Lime, False)
            H.Cal.SetDateBackColor(D11, Color.Magenta)
            H.Cal.SetDateColor(D11, Color.Yellow)
            H.Cal.ActiveDate = D17
            Assert.True(Host.Count(H.Drawn(D10), Color.Lime) > 50)
            ' Without ForceSet a day of the next month, shown in December's grid, keeps its colour.
            Assert.Equal(0, Host.Count(H.Drawn(Jan2), Color.Lime))
            Assert.True(Host.Count(H.Drawn(D11), Color.Magenta) > 20)
            Assert.True(Host.Count(H.Drawn(D11), Color.Yellow) > 0)
            H.Cal.SetBackColor(Jan2, Color.Lime, True)
            ' Set again before the 2nd is read, as before the first checks.
            H.Cal.ActiveDate = D17
            Assert.True(Host.Count(H.Drawn(Jan2), Color.Lime) > 50)
            H.Cal.ClearBackColor(-1)
            Assert.Equal(0, Host.Count(H.Drawn(D10), Color.Lime))
            Assert.Equal(0, Host.Count(H.Drawn(Jan2), Color.Lime))
            ' Clear drops every day's settings and draws the days anew.
            H.Cal.Clear(-1)
            Assert.Equal(0, Host.Count(H.Drawn(D11), Color.Magenta))
            ' The 11th is back to its plain white fill, with the magenta gone.
            Assert.True(Host.Count(H.Drawn(D11), Color.White) > 50)
        End Using
    End Sub

    <Fact>
    Public Sub HighlightsTheActiveDateAndRaisesActiveDateChanged()
        Using H As Host = Shown()
            Dim Changed As Date
            AddHandler H.Cal.ActiveDateChanged, Sub(s, e) Changed = e.ActiveDate
            H.Cal.ActiveDate = D10
            Assert.Equal(D10, Changed)
            ' Orange is the active date's back colour, so it follows the active date and
            ' disappears once EnableActiveDateBackColor is off.
            Assert.True(Host.Count(H.Drawn(D10), Color.Orange) > 50)
            H.Cal.ActiveDate = D17
            Assert.Equal(0, Host.Count(H.Drawn(D10), Color.Orange))
            Assert.True(Host.Count(H.Drawn(D17), Color.Orange) > 50)
            H.Cal.EnableActiveDateBackColor = False
            Assert.Equal(0, Host.Count(H.Drawn(D17), Color.Orange))
        End Using
    End Sub

    <Fact>
    Public Sub DrawsHolidaysFromHolidayTxtAndSetDateHoliday()
        ' Holiday.txt gets a repeated date and a date without a name; the grid is built all the same.
        Dim Txt() As Byte = IO.File.ReadAllBytes("Holiday.txt")
        ' The leading line break keeps the first added entry off the file's existing last line.
        IO.File.AppendAllText("Holiday.txt", vbCrLf & "2027/01/11 Again" & vbCrLf & "2027/01/14" & vbCrLf)
        Try
            Using H As New Host(Sub(C) C.StartYM = 202701)
                Dim Jan11 As New Date(2027, 1, 11), Jan12 As New Date(2027, 1, 12), Jan13 As New Date(2027, 1, 13)
                H.Cal.SetDateHoliday(Jan13, True)
                ' An active date of 20 January keeps the orange highlight off the 11th to the
                ' 14th.
                H.Cal.ActiveDate = New Date(2027, 1, 20)
                ' The 11th is red from the file, the 12th is a plain weekday, the 13th is set by
                ' SetDateHoliday, and the 14th comes from a line with no name.
                Assert.True(Host.Count(H.Drawn(Jan11), Color.Red) > 0)
                Assert.Equal(0, Host.Count(H.Drawn(Jan12), Color.Red))
                Assert.True(Host.Count(H.Drawn(Jan13), Color.Red) > 0)
                Assert.True(Host.Count(H.Drawn(New Date(2027, 1, 14)), Color.Red) > 0)
                H.Cal.HolidayText = False
                ' With HolidayText off, no red is left anywhere in the 11th's cell.
                Assert.Equal(0, Host.Count(H.Drawn(Jan11), Color.Red))
            End Using
        Finally
            IO.File.WriteAllBytes("Holiday.txt", Txt)
        End Try
    End Sub
End Class
