Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A form holding an OzCalendar, as a host program shows it, and what the calendar drew.
''' </summary>
Friend Class Host
    Implements IDisposable

    Friend ReadOnly Frm As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .ClientSize = New Size(456, 392)}
    Friend ReadOnly Cal As New OzCalendar

    ''' <summary>
    ''' Setup runs before the form is shown, as a host's designer code does.
    ''' </summary>
    Friend Sub New(Optional ByVal Setup As Action(Of OzCalendar) = Nothing)
        Cal.Dock = DockStyle.Fill
        If Setup IsNot Nothing Then Setup(Cal)
        Frm.Controls.Add(Cal)
        Frm.Show()
        Pump()
    End Sub

    Friend Shared Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Friend Function Base(Optional ByVal Index As Integer = 0) As OzCalendarBase
        Return CType(Field(Cal, "Cals"), OzCalendarBase())(Index)
    End Function

    Friend Function PB(Optional ByVal Index As Integer = 0) As PictureBox
        Return Base(Index).Controls.OfType(Of PictureBox)().Single()
    End Function

    Friend Function Title(Optional ByVal Index As Integer = 0) As Label
        Return CType(Field(Base(Index), "_Ttl"), Label)
    End Function

    ''' <summary>
    ''' The centre of a day's cell in its picture box, from GetBounds.
    ''' </summary>
    Friend Function At(ByVal Dt As Date, Optional ByVal Index As Integer = 0) As Point
        Dim Rct As Rectangle = Cal.GetBounds(Index, Dt)
        Return New Point(Rct.X - Base(Index).Left + Rct.Width \ 2, Rct.Y - Base(Index).Top - PB(Index).Top + Rct.Height \ 2)
    End Function

    ''' <summary>
    ''' Presses a mouse button on a day and clicks; Key names a modifier field (wCtrl, wShift) held.
    ''' </summary>
    Friend Sub Click(ByVal Dt As Date, Optional ByVal Button As MouseButtons = MouseButtons.Left, Optional ByVal Key As String = Nothing)
        Dim P As Point = At(Dt)
        Invoke(PB, "OnMouseDown", New MouseEventArgs(Button, 1, P.X, P.Y, 0))
        If Key IsNot Nothing Then SetField(Base, Key, True)
        Invoke(PB, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The part of the calendar's drawn days (its BackBMP) that GetBounds gives for a day.
    ''' </summary>
    Friend Function Drawn(ByVal Dt As Date, Optional ByVal Index As Integer = 0) As Bitmap
        Dim Rct As Rectangle = Cal.GetBounds(Index, Dt)
        Rct.Offset(-Base(Index).Left, -Base(Index).Top - PB(Index).Top)
        Return CType(Field(Base(Index), "BackBMP"), Bitmap).Clone(Rct, Imaging.PixelFormat.Format32bppArgb)
    End Function

    ''' <summary>
    ''' The control as it shows on screen.
    ''' </summary>
    Friend Function Shot() As Bitmap
        Pump()
        Dim Bmp As New Bitmap(Cal.Width, Cal.Height)
        Using g As Graphics = Graphics.FromImage(Bmp)
            g.CopyFromScreen(Cal.PointToScreen(Point.Empty), Point.Empty, Bmp.Size)
        End Using
        Return Bmp
    End Function

    ''' <summary>
    ''' How many pixels of the picture are the colour.
    ''' </summary>
    Friend Shared Function Count(ByVal Bmp As Bitmap, ByVal Col As Color) As Integer
        For X As Integer = 0 To Bmp.Width - 1
            For Y As Integer = 0 To Bmp.Height - 1
                If Bmp.GetPixel(X, Y).ToArgb = Col.ToArgb Then Count += 1
            Next
        Next
    End Function

    Friend Shared Function Field(ByVal Obj As Object, ByVal Name As String) As Object
        Return Obj.GetType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Obj)
    End Function

    Friend Shared Sub SetField(ByVal Obj As Object, ByVal Name As String, ByVal Value As Object)
        Obj.GetType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Obj, Value)
    End Sub

    ''' <summary>
    ''' Calls a control's own handler or On... method, as a held key or a drop would.
    ''' </summary>
    Friend Shared Sub Invoke(ByVal Obj As Object, ByVal Name As String, ByVal ParamArray Args() As Object)
        Dim T As Type = Obj.GetType
        Do Until T.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly) IsNot Nothing
            T = T.BaseType
        Loop
        T.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).Invoke(Obj, Args)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Frm.Close()
        Frm.Dispose()
        Pump()
    End Sub
End Class
