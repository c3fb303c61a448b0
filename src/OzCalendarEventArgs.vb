''' <summary>
''' Passes calendar data with an event: an integer CalendarYM, a file name and an active date. Each
''' property reads and writes its private field directly, with no checks.
''' </summary>
Public Class OzCalendarEventArgs
    Inherits EventArgs

    Private vCalYM As Integer
    Private vCalFile As String
    Private vActiveDate As Date

    Public Property CalendarYM() As Integer
        Get
            Return vCalYM
        End Get
        Set(ByVal value As Integer)
            vCalYM = value
        End Set
    End Property

    Public Property CalendarFile() As String
        Get
            Return vCalFile
        End Get
        Set(ByVal value As String)
            vCalFile = value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type, so an ActiveDate that was never set reads back as Date's default value
    ''' rather than Nothing.
    ''' </summary>
    Public Property ActiveDate() As Date
        Get
            Return vActiveDate
        End Get
        Set(ByVal value As Date)
            vActiveDate = value
        End Set
    End Property
End Class
