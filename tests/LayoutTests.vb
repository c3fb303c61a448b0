Public Class LayoutTests
    <Fact>
    Public Sub LaysOutConsecutiveMonthsSetBeforeShowing()
        Using H As New Host(Sub(C)
                                C.GridEnabled = False
                                C.SundayStart = False : C.TodayBackColor = Color.Yellow
                                C.MaxColumns = 3 : C.MaxRows = 2 : C.MaxCals = 6
                                C.MonthOrientation = Orientation.Vertical
                                C.StartYM = 202411
                            End Sub)
            ' StartYM carries past December into the next year.
            Assert.Equal(New Integer() {202411, 202412, 202501, 202502, 202503, 202504}, Enumerable.Range(0, 6).Select(Function(i) H.Base(i)._YM).ToArray())
            ' Vertical fills each column top to bottom first.
            Assert.Equal(H.Base(0).Left, H.Base(1).Left)
            Assert.True(H.Base(1).Top > H.Base(0).Top)
            Assert.True(H.Base(2).Left > H.Base(0).Left)
            ' GridEnabled off, Monday start and today's colour, set before the grid was built, reach
            ' every calendar.
            Assert.True(Enumerable.Range(0, 6).All(Function(i) Not H.Base(i)._GridEnabled AndAlso Not H.Base(i)._SundayStart AndAlso H.Base(i)._TodayBackColor = Color.Yellow))
            Assert.Equal(New Date(2024, 10, 28), H.Cal.MinDate)
            Assert.Equal(New Date(2025, 5, 11), H.Cal.MaxDate)
            Assert.Equal(3, H.Cal.GetIndex(202502))
            Assert.Equal(-1, H.Cal.GetIndex(202505))
            ' The active date moved to another month leaves the calendar that showed it.
            H.Cal.ActiveDate = New Date(2024, 11, 20)
            H.Cal.ActiveDate = New Date(2025, 1, 20)
            Assert.Equal(0, Host.Count(H.Drawn(New Date(2024, 11, 20), 0), Color.Orange))
            Assert.True(Host.Count(H.Drawn(New Date(2025, 1, 20), 2), Color.Orange) > 50)
            H.Cal.MonthOrientation = Orientation.Horizontal
            Assert.Equal(H.Base(0).Top, H.Base(1).Top)
            ' Fewer columns cut the calendars to four, built anew from StartYM.
            H.Cal.MaxColumns = 2
            Assert.Equal(New Integer() {202411, 202412, 202501, 202502}, Enumerable.Range(0, 4).Select(Function(i) H.Base(i)._YM).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub CutsMaxCalsToTheGridAndHidesTheButtonsOfSeveral()
        Using H As New Host()
            Dim Buttons As Func(Of Integer, Boolean) = Function(i) H.Base(i).Controls.OfType(Of Button)().Any(Function(B) B.Visible)
            Assert.True(Buttons(0))
            H.Cal.MaxColumns = 2
            H.Cal.MaxCals = 5
            Assert.Equal(2, H.Cal.MaxCals)
            ' The grid keeps the defaults: Sunday start and the Japanese header.
            Assert.True(H.Base(1)._SundayStart AndAlso H.Base(1)._JHeader)
            H.Cal.ButtonVisible = True
            Assert.False(H.Cal.ButtonVisible)
            Assert.False(Buttons(0) OrElse Buttons(1))
            ' Back to one calendar, buttons shown afterwards move the month and raise their event.
            Dim Nexts As Integer
            AddHandler H.Cal.NextButtonClick, Sub(s, e) Nexts += 1
            H.Cal.MaxCals = 1
            H.Cal.ButtonVisible = True
            H.Base.Controls.OfType(Of Button)().Single(Function(B) B.Text = ">").PerformClick()
            Assert.Equal(1, Nexts)
        End Using
    End Sub
End Class
