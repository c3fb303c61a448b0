''' <summary>
''' Passes data about one cell with an event: an integer CellYM, a row and column, one date, an
''' array of dates and a file name. Each property stores and returns its field as is, with no
''' validation.
''' </summary>
Public Class OzCellEventArgs
    Inherits EventArgs

    Private vCellYM As Integer
    Private vCellRow As Integer
    Private vCellCol As Integer
    Private vCellDt As Date
    Private vCellDts() As Date
    Private vCellFile As String

    Public Property CellYM() As Integer
        Get
            Return vCellYM
        End Get
        Set(ByVal value As Integer)
            vCellYM = value
        End Set
    End Property

    Public Property CellRow() As Integer
        Get
            Return vCellRow
        End Get
        Set(ByVal value As Integer)
            vCellRow = value
        End Set
    End Property

    Public Property CellColumn() As Integer
        Get
            Return vCellCol
        End Get
        Set(ByVal value As Integer)
            vCellCol = value
        End Set
    End Property

    Public Property CellDate() As Date
        Get
            Return vCellDt
        End Get
        Set(ByVal value As Date)
            vCellDt = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored array itself, not a copy, so a handler that changes its
    ''' elements changes what the raiser and later handlers see. If it was never set, it returns
    ''' Nothing.
    ''' </summary>
    Public Property CellDates() As Date()
        Get
            Return vCellDts
        End Get
        Set(ByVal value As Date())
            vCellDts = value
        End Set
    End Property

    Public Property CellFile() As String
        Get
            Return vCellFile
        End Get
        Set(ByVal value As String)
            vCellFile = value
        End Set
    End Property

End Class
