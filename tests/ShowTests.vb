Public Class ShowTests
    <Fact>
    Public Sub ShowsTheMonthWithTitleHeaderDaysAndGrid()
        Using H As New Host()
            Dim Shot As Bitmap = H.Shot()
            Assert.Equal(Today.Year & "年" & Today.Month.ToString.PadLeft(2) & "月", H.Title.Text)
            Assert.True(Host.Count(Shot, Color.Blue) > 1000)
            Assert.True(Host.Count(Shot, Color.LightGray) > 1000)
            Assert.True(Host.Count(Shot, Color.Gray) > 1000)
            Assert.True(Host.Count(Shot, Color.White) > 10000)
            ' The grid lines come from ForeBMP, laid over the days on each paint.
            Dim Lines As Integer = Host.Count(Shot, Color.Black)
            Assert.True(Lines > 2000)
            H.Cal.GridEnabled = False
            Assert.True(Host.Count(H.Shot(), Color.Black) < Lines - 2000)
        End Using
    End Sub

    <Fact>
    Public Sub KeepsColoursAndFontsSetBeforeShowing()
        Using H As New Host(Sub(C)
                                C.TodayBackColor = Color.Yellow
                                C.DateFont = New Font("MS UI Gothic", 20)
                                C.VerticalLineOnly = True
                            End Sub)
            ' Today is not the active date, whose colour would cover it.
            H.Cal.ActiveDate = Today.AddDays(1)
            Assert.True(Host.Count(H.Drawn(Today), Color.Yellow) > 50)
            ' A 20-point day number stands more than 15 pixels high; the 12-point default less.
            Dim Cell As Bitmap = H.Drawn(New Date(Today.Year, Today.Month, 1).AddDays(-1))
            Dim Rows As Integer = Enumerable.Range(0, Cell.Height).Count(Function(Y) Enumerable.Range(0, Cell.Width).Any(Function(X) Cell.GetPixel(X, Y).GetBrightness < 0.6))
            Assert.True(Rows > 15, Rows.ToString)
            ' Vertical lines only: the weekday header's lower edge has no line across the calendar.
            Dim Shot As Bitmap = H.Shot()
            Dim Edge As Integer = H.PB.PointToScreen(New Point(0, CInt(Host.Field(H.Base, "HdrH")))).Y - H.Cal.PointToScreen(Point.Empty).Y
            Assert.True(Enumerable.Range(0, Shot.Width).Count(Function(X) Shot.GetPixel(X, Edge).ToArgb = Color.Black.ToArgb) < 20)
        End Using
    End Sub

    <Fact>
    Public Sub TitlesMonthsWithTheirJapaneseEra()
        Using H As New Host(Sub(C) C.JapaneseCalendar = True)
            H.Cal.StartYM = 201904
            Assert.Equal("平成31年 4月", H.Title.Text)
            H.Cal.StartYM = 201905
            Assert.Equal("令和 1年 5月", H.Title.Text)
        End Using
    End Sub
End Class
