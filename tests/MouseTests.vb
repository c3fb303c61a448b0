''' <summary>
''' Drives a December 2026 calendar through Host's simulated mouse calls and checks the events it
''' raises and where it says the days are. Host.Click invokes OnMouseDown, optionally sets a private
''' modifier field, then calls OnClick on the picture box. Moves go straight to OnMouseMove with
''' picture-box coordinates. The handlers record what arrives in order, so the assertions check both
''' content and sequence.
''' </summary>
Public Class MouseTests
    Private Shared ReadOnly D10 As New Date(2026, 12, 10)
    Private Shared ReadOnly D11 As New Date(2026, 12, 11)

    <Fact>
    Public Sub RaisesClicksEnterLeaveAndMovesInControlCoordinates()
        Using H As New Host(Sub(C) C.StartYM = 202612)
            Dim Events As New List(Of String)
            Dim Moved As Point
            AddHandler H.Cal.CellClick, Sub(s, e) Events.Add("Click " & e.CellDate.Day)
            AddHandler H.Cal.CellRightClick, Sub(s, e) Events.Add("Right " & e.CellDate.Day)
            AddHandler H.Cal.CellEnter, Sub(s, e) Events.Add("Enter " & e.CellDate.Day)
            AddHandler H.Cal.CellLeave, Sub(s, e) Events.Add("Leave " & e.CellDate.Day)
            AddHandler H.Cal.MouseMove, Sub(s, e) Moved = e.Location
            ' Black pixels in the 10th's cell before any click, while it is drawn plain.
            Dim Plain As Integer = Host.Count(H.Drawn(D10), Color.Black)
            H.Click(D10)
            H.Click(D11, MouseButtons.Right)
            ' The 11th, clicked last, took the active date and its bold: the 10th is drawn plain again.
            Assert.Equal(Plain, Host.Count(H.Drawn(D10), Color.Black))
            Dim P As Point = H.At(D10)
            ' The 10th and 11th are a Thursday and a Friday in the same row, so keeping P.Y moves
            ' straight across from one to the other.
            Host.Invoke(H.PB, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, P.X, P.Y, 0))
            Host.Invoke(H.PB, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, H.At(D11).X, P.Y, 0))
            ' Clicks made without a move raise no Enter; each move into a new cell raises Leave
            ' for the old cell before Enter for the new one.
            Assert.Equal(New String() {"Click 10", "Right 11", "Enter 10", "Leave 10", "Enter 11"}, Events.ToArray())
            ' The control's MouseMove reports the picture-box point shifted by the base calendar's
            ' Left and Top and the picture box's Top, which gives control coordinates.
            Assert.Equal(New Point(H.Base.Left + H.At(D11).X, H.Base.Top + H.PB.Top + P.Y), Moved)
        End Using
    End Sub

    <Fact>
    Public Sub GetDateAndGetBoundsAnswerWhereTheDayIsShown()
        Using H As New Host(Sub(C) C.StartYM = 202612)
            Dim Entered As Date
            Dim Moved As Point
            AddHandler H.Cal.CellEnter, Sub(s, e) Entered = e.CellDate
            AddHandler H.Cal.MouseMove, Sub(s, e) Moved = e.Location
            ' Moving down the 16th's column finds the lower edge of its row, where a point one title
            ' height lower is the 23rd's. The boundary pixel itself is left out.
            Dim D16 As New Date(2026, 12, 16), Edge As Point
            ' Wednesday the 16th sits above the 23rd in the same column, so walking every pixel
            ' row down that column crosses from one to the other.
            For Y As Integer = 0 To H.PB.Height - 1
                Host.Invoke(H.PB, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, H.At(D16).X, Y, 0))
                ' Entered turns to the 23rd on the first move into its row. Edge therefore last
                ' updates on the 16th's lowest row, one pixel up, in the control coordinates that
                ' MouseMove reports.
                If Entered = D16 Then Edge = New Point(Moved.X, Moved.Y - 1)
            Next
            ' GetDate and GetBounds take the same control coordinates that MouseMove reports.
            Assert.Equal(D16, H.Cal.GetDate(Edge))
            Assert.True(H.Cal.GetBounds(0, D16).Contains(Edge))
        End Using
    End Sub

    <Fact>
    Public Sub MultiSelectAddsWithCtrlAndWidensWithShiftAcrossMonths()
        Using H As New Host(Sub(C)
                                C.StartYM = 202612
                                C.MultiSelect = True
                            End Sub)
            Dim Dates() As Date = Nothing
            AddHandler H.Cal.CellMultiClick, Sub(s, e) Dates = e.CellDates
            ' A plain click starts the selection, and the Ctrl click that follows adds the 11th.
            H.Click(D10)
            H.Click(D11, Key:="wCtrl")
            Assert.Equal(New Date() {D10, D11}, Dates)
            ' A plain click drops the earlier selection and anchors on the 29th. Shift on 2
            ' January then takes every day from the anchor: five days across the month boundary.
            H.Click(New Date(2026, 12, 29))
            H.Click(New Date(2027, 1, 2), Key:="wShift")
            Assert.Equal(Enumerable.Range(0, 5).Select(Function(i) New Date(2026, 12, 29).AddDays(i)).ToArray(), Dates)
            ' Selected days carry the orange highlight, and the 28th, outside the range, does not.
            Assert.True(Host.Count(H.Drawn(New Date(2026, 12, 31)), Color.Orange) > 50)
            Assert.Equal(0, Host.Count(H.Drawn(New Date(2026, 12, 28)), Color.Orange))
            ' Shift with a range selected starts anew, widened from the anchor across the months;
            ' Ctrl then adds to the whole range.
            H.Click(New Date(2027, 1, 1), Key:="wShift")
            H.Click(D10, Key:="wCtrl")
            ' CellDates arrive in date order, so the 10th, added last, comes first, followed by 29
            ' December to 1 January.
            Assert.Equal(New Date() {D10}.Concat(Enumerable.Range(0, 4).Select(Function(i) New Date(2026, 12, 29).AddDays(i))).ToArray(), Dates)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonsAndTitleMenuMoveTheMonth()
        Using H As New Host(Sub(C) C.StartYM = 202612)
            Dim Events As New List(Of String)
            AddHandler H.Cal.NextButtonClick, Sub(s, e) Events.Add("Next " & e.CalendarYM)
            AddHandler H.Cal.PrvButtonClick, Sub(s, e) Events.Add("Prv " & e.CalendarYM)
            AddHandler H.Cal.MonthChanged, Sub(s, e) Events.Add("Changed " & e.CalendarYM)
            Dim Btn As Func(Of String, Button) = Function(T) H.Base.Controls.OfType(Of Button)().Single(Function(B) B.Text = T)
            Btn(">").PerformClick()
            Assert.Equal("2027年 1月", H.Title.Text)
            Btn("<").PerformClick()
            Btn("<").PerformClick()
            Dim Menu As ContextMenuStrip = H.Title.ContextMenuStrip
            ' Invoking the handler fills the title's menu, as opening it would.
            Host.Invoke(H.Base, "_CMS_Opening", Menu, New ComponentModel.CancelEventArgs)
            ' From November 2026, the item third from the end moves the calendar to September 2027
            ' and raises only MonthChanged.
            CType(Menu.Items.Item(Menu.Items.Count - 3), ToolStripMenuItem).PerformClick()
            ' Each button raises its own event before MonthChanged, and both carry the month
            ' already moved to.
            Assert.Equal(New String() {"Next 202701", "Changed 202701", "Prv 202612", "Changed 202612", "Prv 202611", "Changed 202611", "Changed 202709"}, Events.ToArray())
            Assert.Equal("2027年 9月", H.Title.Text)
        End Using
    End Sub
End Class
