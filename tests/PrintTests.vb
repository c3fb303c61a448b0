Imports System.Drawing.Printing

Public Class PrintTests
    ''' <summary>
    ''' Presses the PrintScreen key on the calendar and gives the pages its print document made,
    ''' kept as pictures instead of being sent to the printer.
    ''' </summary>
    Private Shared Function PressPrint(ByVal H As Host) As PreviewPageInfo()
        Dim Pages As New PreviewPrintController
        CType(Host.Field(H.Cal, "_PD"), PrintDocument).PrintController = Pages
        Host.Invoke(H.Base, "_Me_KeyUp", H.Base, New KeyEventArgs(Keys.PrintScreen))
        Return Pages.GetPreviewPageInfo()
    End Function

    <Fact>
    Public Sub PrintKeyPrintsTheCalendarScaledToThePage()
        Using H As New Host(Sub(C) C.StartYM = 202612)
            Dim Requested As Boolean
            AddHandler H.Cal.PrintRequested, Sub(s, e) Requested = True
            H.Pump()
            Dim Pages() As PreviewPageInfo = PressPrint(H)
            Assert.False(Requested)
            Dim Page As New Bitmap(Pages.Single().Image)
            ' The title's blue band, scaled up from its 456 pixels to most of the page's width.
            Dim BlueRow As Integer = Enumerable.Range(0, Page.Height).First(Function(Y) Page.GetPixel(Page.Width \ 2, Y).ToArgb = Color.Blue.ToArgb)
            Dim Blue As Integer = Enumerable.Range(0, Page.Width).Count(Function(X) Page.GetPixel(X, BlueRow).ToArgb = Color.Blue.ToArgb)
            Assert.True(Blue > Page.Width * 0.8, Blue & " of " & Page.Width)
        End Using
    End Sub

    <Fact>
    Public Sub PrintKeyRaisesPrintRequestedWhenPrintingIsOff()
        Using H As New Host(Sub(C) C.PrintKeyEnabled = False)
            Dim Requested As Boolean
            AddHandler H.Cal.PrintRequested, Sub(s, e) Requested = True
            Assert.Empty(PressPrint(H))
            Assert.True(Requested)
        End Using
    End Sub
End Class
