' A Windows Forms user control that tiles one or more OzCalendarBase month instances in a grid of
' up to seven columns by seven rows, with gaps that show the control's own back color. Every
' appearance setting is kept in a field here and pushed to each existing instance when set;
' _ReDraw copies the same fields into fresh instances whenever a change of rows, columns or count
' rebuilds them. Date-based methods find the instances whose date range holds the given date and
' forward the call to them. Instance events come back through the Cal_ handlers and are raised
' again with this control as sender. The three layout counts must be nonzero before the first
' _ReDraw, and the constructor sets them directly on their fields to ensure this.
Option Strict Off
Option Explicit On

Public Class OzCalendar
    Inherits System.Windows.Forms.UserControl

    '変数
    Private MaxCal As Integer
    Private MaxCol As Integer
    Private MaxRow As Integer
    ''' <summary>
    ''' Month of the first instance, as year * 100 + month. Instance Cnt shows the month Cnt steps
    ''' later, so StrYM together with MaxCal fixes every month on screen.
    ''' </summary>
    Private StrYM As Integer
    Private Opa As Integer
    Private SpW As Integer
    ''' <summary>
    ''' PrvRow, PrvCol and PrvCal hold the layout that Cals was last built for, so _ReDraw rebuilds
    ''' only when one of them differs. PrvYM holds the StartYM last handed out to the instances, so
    ''' months are assigned again only when it changes.
    ''' </summary>
    Private PrvRow As Integer
    Private PrvCol As Integer
    Private PrvCal As Integer
    Private PrvYM As Integer
    ''' <summary>
    ''' The Boolean, String, Color and Font fields below keep each appearance setting. Their
    ''' property setters push the value to the existing instances, and _ReDraw reads the same fields
    ''' when it builds new ones.
    ''' </summary>
    Private BV As Boolean
    Private STT As Boolean
    Private DCE As Boolean
    Private MS As Boolean
    Private HT As Boolean
    Private BIOF As Boolean
    Private CIOF As Boolean
    Private CIOC As Boolean
    Private AID As Boolean
    ''' <summary>
    ''' At most one of GE, VLO and HLO is True, because each of their setters clears the other two.
    ''' </summary>
    Private GE As Boolean
    Private VLO As Boolean
    Private HLO As Boolean
    Private DSE As Boolean
    Private EnbPrt As Boolean
    Private JCal As Boolean
    Private JHdr As Boolean
    Private SunStr As Boolean
    Private EADBC As Boolean
    Private ETBC As Boolean
    Private BGF As String
    Private ADC As System.Drawing.Color
    Private DFC As System.Drawing.Color
    Private DSC As System.Drawing.Color
    Private HBC As System.Drawing.Color
    Private HFC As System.Drawing.Color
    Private IDBC As System.Drawing.Color
    Private IDFC As System.Drawing.Color
    Private ISaFC As System.Drawing.Color
    Private ISuFC As System.Drawing.Color
    Private SaFC As System.Drawing.Color
    Private SuFC As System.Drawing.Color
    Private TtBC As System.Drawing.Color
    Private TtFC As System.Drawing.Color
    Private VDBC As System.Drawing.Color
    Private SpC As System.Drawing.Color
    Private ADBC As System.Drawing.Color
    Private TBC As System.Drawing.Color
    Private MF As System.Drawing.Font
    Private HF As System.Drawing.Font
    Private TF As System.Drawing.Font
    Private TtF As System.Drawing.Font
    Private DF As System.Drawing.Font
    Private TA As System.Drawing.ContentAlignment
    Private MOri As System.Windows.Forms.Orientation
    ''' <summary>
    ''' Starts with one empty slot. The first _ReDraw, reached from the constructor, replaces the
    ''' array. Instance i shows month StrYM + i, so index order is also ascending date order, which
    ''' MinDate and MaxDate rely on.
    ''' </summary>
    Private Cals(0) As OzCalendarBase
    ''' <summary>
    ''' PrvDt is the last active or clicked date. ActiveDate hands it to the instances as the old
    ''' active cell, and Cal_CellMultiClick uses it as the anchor of a range selection.
    ''' </summary>
    Private ActDt As Date
    Private PrvDt As Date
    ''' <summary>
    ''' Returned by GetDate when no cell lies under the point, so callers compare against it rather
    ''' than against Nothing.
    ''' </summary>
    Private _NullDate As Date = DateValue("1900/1/1")

    Declare Function PrintWindow Lib "user32.dll" Alias "PrintWindow" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Integer) As Boolean

    Declare Function GetDeviceCaps Lib "gdi32.dll" Alias "GetDeviceCaps" (ByVal Phdc As IntPtr, ByVal cindex As Integer) As Integer
    Const HORZSIZE As Integer = 4 ' 印刷可能領域の幅
    Const VERTSIZE As Integer = 6 ' 印刷可能領域の高さ

#Region " イベント宣言 "
    ''' <summary>
    ''' Instance events are raised again under these names with this control as sender, and the
    ''' instance's own argument object is passed on unchanged. PrvButtonClick, NextButtonClick and
    ''' MonthChanged reach here only while there is a single instance, because _ReDraw wires those
    ''' three handlers only in that case.
    ''' </summary>
    Public Event PrintRequested(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellRightClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellMultiClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellDoubleClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellDropFile(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellEnter(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event CellLeave(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event ActiveDateChanged(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    Public Event PrvButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    Public Event NextButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    Public Event DropBackImageFile(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    Public Event MonthChanged(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
#End Region

#Region " プロパティ "

#Region " インスタンス用プロパティ "
    ''' <summary>
    ''' With more than one instance the value is dropped: BV becomes False and every instance hides
    ''' its buttons. To show the buttons, set MaxCals to 1 first and then set this property.
    ''' </summary>
    Public Property ButtonVisible() As Boolean
        Get
            Return BV
        End Get
        Set(ByVal _Val As Boolean)
            If MaxCals = 1 Then
                BV = _Val
                Cals(0)._ButtonVisible = BV
            Else
                BV = False
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt)._ButtonVisible = False
                Next
            End If
        End Set
    End Property
    Public Property ShowToolTip() As Boolean
        Get
            Return STT
        End Get
        Set(ByVal _Val As Boolean)
            STT = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._ShowToolTip = STT
            Next
        End Set
    End Property
    Public Property JapaneseCalendar() As Boolean
        Get
            Return JCal
        End Get
        Set(ByVal _Val As Boolean)
            JCal = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._JapaneseCalendar = JCal
            Next
        End Set
    End Property
    ''' <summary>
    ''' A value of 0 is read as 100. Every other value is passed to the instances as it is, with no
    ''' clamping.
    ''' </summary>
    Public Property Opacity() As Integer
        Get
            Return Opa
        End Get
        Set(ByVal _Val As Integer)
            Opa = _Val
            If Opa = 0 Then Opa = 100
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._Opacity = Opa
            Next
        End Set
    End Property
    Public Property DoubleClickEnabled() As Boolean
        Get
            Return DCE
        End Get
        Set(ByVal _Val As Boolean)
            DCE = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._DoubleClickEnabled = DCE
            Next
        End Set
    End Property
    ''' <summary>
    ''' Nothing falls back to a new 9-point font. The title, header, date and text font setters do
    ''' the same, so none of the font fields is ever left as Nothing.
    ''' </summary>
    Public Property MarkFont() As System.Drawing.Font
        Get
            Return MF
        End Get
        Set(ByVal Val As System.Drawing.Font)
            MF = Val
            If MF Is Nothing Then MF = New System.Drawing.Font("MS UI Gothic", 9.0!)
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._MarkFont = MF
            Next
        End Set
    End Property
    Public Property MultiSelect() As Boolean
        Get
            Return MS
        End Get
        Set(ByVal _Val As Boolean)
            MS = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._MultiSelect = MS
            Next
        End Set
    End Property
    Public Property HolidayText() As Boolean
        Get
            Return HT
        End Get
        Set(ByVal _Val As Boolean)
            HT = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._HolidayText = HT
            Next
        End Set
    End Property
    ''' <summary>
    ''' The value is only stored here and is read by Cal_PrintRequested. Each instance's own
    ''' print-key flag is always set to False in _ReDraw, whatever this value is.
    ''' </summary>
    Public Property PrintKeyEnabled() As Boolean
        Get
            Return EnbPrt
        End Get
        Set(ByVal _Val As Boolean)
            EnbPrt = _Val
        End Set
    End Property
    Public Property EnableActiveDateBackColor() As Boolean
        Get
            Return EADBC
        End Get
        Set(ByVal _Val As Boolean)
            EADBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._EnableActiveDateBackColor = EADBC
            Next
        End Set
    End Property
    Public Property EnableTodayBackColor() As Boolean
        Get
            Return ETBC
        End Get
        Set(ByVal _Val As Boolean)
            ETBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._EnableTodayBackColor = ETBC
            Next
        End Set
    End Property
    Public Property CellImageOuterFit() As Boolean
        Get
            Return CIOF
        End Get
        Set(ByVal _Val As Boolean)
            CIOF = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._CellImageOuterFit = CIOF
            Next
        End Set
    End Property
    Public Property CellImageOverColor() As Boolean
        Get
            Return CIOC
        End Get
        Set(ByVal _Val As Boolean)
            CIOC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._CellImageOverColor = CIOC
            Next
        End Set
    End Property
    Public Property AllowImageDrop() As Boolean
        Get
            Return AID
        End Get
        Set(ByVal _Val As Boolean)
            AID = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._AllowImageDrop = AID
            Next
        End Set
    End Property
    Public Property BackImageFile() As String
        Get
            Return BGF
        End Get
        Set(ByVal _Val As String)
            BGF = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._SetBackImage(BGF)
            Next
        End Set
    End Property
    Public Property BackImageOuterFit() As Boolean
        Get
            Return BIOF
        End Get
        Set(ByVal _Val As Boolean)
            BIOF = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._BackImageOuterFit = BIOF
            Next
        End Set
    End Property
    ''' <summary>
    ''' Setting this property, to either True or False, turns both line-only modes off. GridEnabled
    ''' = False therefore leaves no line mode on at all, and the instances receive all three flags
    ''' as False.
    ''' </summary>
    Public Property GridEnabled() As Boolean
        Get
            Return GE
        End Get
        Set(ByVal _Val As Boolean)
            GE = _Val
            VLO = False : HLO = False
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._VerticalLineOnly = VLO
                Cals(Cnt)._HorizontalLineOnly = HLO
                Cals(Cnt)._GridEnabled = GE
            Next
        End Set
    End Property
    ''' <summary>
    ''' Clears GE and HLO, so this mode replaces either of the other two line modes instead of
    ''' combining with them.
    ''' </summary>
    Public Property VerticalLineOnly() As Boolean
        Get
            Return VLO
        End Get
        Set(ByVal _Val As Boolean)
            VLO = _Val
            GE = False : HLO = False
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._HorizontalLineOnly = HLO
                Cals(Cnt)._GridEnabled = GE
                Cals(Cnt)._VerticalLineOnly = VLO
            Next
        End Set
    End Property
    ''' <summary>
    ''' Clears GE and VLO, the mirror of VerticalLineOnly.
    ''' </summary>
    Public Property HorizontalLineOnly() As Boolean
        Get
            Return HLO
        End Get
        Set(ByVal _Val As Boolean)
            HLO = _Val
            GE = False : VLO = False
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._VerticalLineOnly = VLO
                Cals(Cnt)._GridEnabled = GE
                Cals(Cnt)._HorizontalLineOnly = HLO
            Next
        End Set
    End Property
    ''' <summary>
    ''' The width in pixels of each gap between instances and of the border around them. _ReDraw
    ''' lays the instances out with the new width at once, without rebuilding them.
    ''' </summary>
    Public Property SeparatorWidth() As Integer
        Get
            Return SpW
        End Get
        Set(ByVal Value As Integer)
            SpW = Value
            _ReDraw()
        End Set
    End Property
    ''' <summary>
    ''' The separators are simply the control's own surface showing between the instances, which is
    ''' why the color is stored as BackColor before the layout is redrawn.
    ''' </summary>
    Public Property SeparatorColor() As System.Drawing.Color
        Get
            Return SpC
        End Get
        Set(ByVal Value As System.Drawing.Color)
            SpC = Value
            Me.BackColor = SpC
            _ReDraw()
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 through 7. If the new grid has fewer cells than MaxCal, _ReDraw
    ''' lowers MaxCal, and raising the column count again later does not bring those instances back.
    ''' </summary>
    Public Property MaxColumns() As Integer
        Get
            Return MaxCol
        End Get
        Set(ByVal _Val As Integer)
            Try
                MaxCol = _Val
                If MaxCol < 1 Then MaxCol = 1
                If MaxCol > 7 Then MaxCol = 7
                _ReDraw()
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Clamped to the range 1 through 7, with the same effect on MaxCal as MaxColumns.
    ''' </summary>
    Public Property MaxRows() As Integer
        Get
            Return MaxRow
        End Get
        Set(ByVal _Val As Integer)
            Try
                MaxRow = _Val
                If MaxRow < 1 Then MaxRow = 1
                If MaxRow > 7 Then MaxRow = 7
                _ReDraw()
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' 0 becomes 1, and any other value is passed to _ReDraw as given. _ReDraw caps the count at
    ''' MaxColumns * MaxRows as they stand at that moment, so set columns and rows first. For
    ''' example, with one column and one row, MaxCals = 3 leaves MaxCal at 1, and a later MaxColumns
    ''' = 3 does not raise it again.
    ''' </summary>
    Public Property MaxCals() As Integer
        Get
            Return MaxCal
        End Get
        Set(ByVal _Val As Integer)
            Try
                MaxCal = _Val
                If MaxCal = 0 Then MaxCal = 1
                _ReDraw()
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Takes year * 100 + month, and 0 means the current month. Instance Cnt gets StartYM + Cnt.
    ''' Each time the month part passes 12, adding 88 moves the value on one year and back twelve
    ''' months. Starting at Y*100 + 11 with three instances, the third gets Y*100 + 13, which
    ''' becomes (Y+1)*100 + 1. PrvYM is not updated here, so the next _ReDraw hands out the same
    ''' months once more.
    ''' </summary>
    Public Property StartYM() As Integer
        Get
            Return StrYM
        End Get
        Set(ByVal _Val As Integer)
            Try
                StrYM = _Val
                If StrYM = 0 Then StrYM = Date.Today.Year * 100 + Date.Today.Month
                Dim YM As Integer
                For Cnt As Integer = 0 To MaxCal - 1
                    YM = StrYM + Cnt
                    While YM Mod 100 > 12 : YM += 88 : End While
                    Cals(Cnt)._YM = YM
                Next
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Horizontal fills each row from left to right before moving down. Vertical fills each column
    ''' from top to bottom before moving right. _ReDraw applies the choice at once.
    ''' </summary>
    Public Property MonthOrientation() As System.Windows.Forms.Orientation
        Get
            Return MOri
        End Get
        Set(ByVal _Val As System.Windows.Forms.Orientation)
            MOri = _Val
            _ReDraw()
        End Set
    End Property
    ''' <summary>
    ''' For each instance, the old date is handed over as non-active before the new date is marked
    ''' active. When the old and new dates are equal, the cell is therefore marked non-active and
    ''' then active again, in that order.
    ''' </summary>
    Public Property ActiveDate() As Date
        Get
            Return ActDt
        End Get
        Set(ByVal _Val As Date)
            Dim e As OzCalendarEventArgs
            ' Only the date part is kept, so comparisons with each instance's _MinDate and
            ' _MaxDate are not thrown off by a time of day.
            ActDt = _Val.Date
            For Cnt As Integer = 0 To MaxCal - 1
                ' Every instance whose date range holds the date is updated, which can be more
                ' than one if ranges overlap. ActiveDateChanged is raised even when no instance
                ' matches and even when the date is unchanged.
                ' PrvDt is also set by cell clicks, so the date handed over as non-active may be a
                ' clicked cell rather than the previous ActiveDate. Every instance that shows it is
                ' told, also one of another month than the new date.
                If PrvDt >= Cals(Cnt)._MinDate AndAlso PrvDt <= Cals(Cnt)._MaxDate Then Cals(Cnt)._NonActiveDate = PrvDt
                If ActDt >= Cals(Cnt)._MinDate AndAlso ActDt <= Cals(Cnt)._MaxDate Then
                    Cals(Cnt)._ActiveDate = ActDt
                End If
            Next
            PrvDt = ActDt
            e = New OzCalendarEventArgs
            e.ActiveDate = ActDt
            RaiseEvent ActiveDateChanged(Me, e)
        End Set
    End Property
    ''' <summary>
    ''' Reads instance 0, which shows the earliest month because StartYM and _ReDraw assign months
    ''' in ascending order. MaxDate reads the last instance for the same reason.
    ''' </summary>
    Public ReadOnly Property MinDate() As Date
        Get
            Return Cals(0)._MinDate
        End Get
    End Property
    Public ReadOnly Property MaxDate() As Date
        Get
            Return Cals(MaxCal - 1)._MaxDate
        End Get
    End Property
#End Region


#Region " タイトル用プロパティ "
    Public Property TitleFont() As System.Drawing.Font
        Get
            Return TtF
        End Get
        Set(ByVal Val As System.Drawing.Font)
            TtF = Val
            If TtF Is Nothing Then TtF = New System.Drawing.Font("MS UI Gothic", 9.0!)
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TitleFont = TtF
            Next
        End Set
    End Property
    Public Property TitleBackColor() As System.Drawing.Color
        Get
            Return TtBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            TtBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TitleBackColor = TtBC
            Next
        End Set
    End Property
    Public Property TitleForeColor() As System.Drawing.Color
        Get
            Return TtFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            TtFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TitleForeColor = TtFC
            Next
        End Set
    End Property
#End Region

#Region " 見出し用プロパティ "
    Public Property JapaneseHeader() As Boolean
        Get
            Return JHdr
        End Get
        Set(ByVal _Val As Boolean)
            JHdr = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._JHeader = JHdr
            Next
        End Set
    End Property
    Public Property HeaderFont() As System.Drawing.Font
        Get
            Return HF
        End Get
        Set(ByVal Val As System.Drawing.Font)
            HF = Val
            If HF Is Nothing Then HF = New System.Drawing.Font("MS UI Gothic", 9.0!)
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._HeaderFont = HF
            Next
        End Set
    End Property
    Public Property HeaderBackColor() As System.Drawing.Color
        Get
            Return HBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            HBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._HeaderBackColor = HBC
            Next
        End Set
    End Property
    Public Property HeaderForeColor() As System.Drawing.Color
        Get
            Return HFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            HFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._HeaderForeColor = HFC
            Next
        End Set
    End Property
#End Region

#Region " 日付セル用プロパティ "
    Public Property SundayStart() As Boolean
        Get
            Return SunStr
        End Get
        Set(ByVal _Val As Boolean)
            SunStr = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._SundayStart = SunStr
            Next
        End Set
    End Property
    Public Property DateFont() As System.Drawing.Font
        Get
            Return DF
        End Get
        Set(ByVal Val As System.Drawing.Font)
            DF = Val
            If DF Is Nothing Then DF = New System.Drawing.Font("MS UI Gothic", 9.0!)
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._DateFont = DF
            Next
        End Set
    End Property
    Public Property DateForeColor() As System.Drawing.Color
        Get
            Return DFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            DFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._DateForeColor = DFC
            Next
        End Set
    End Property
    Public Property ActiveDateColor() As System.Drawing.Color
        Get
            Return ADC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            ADC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._ActiveDateColor = ADC
            Next
        End Set
    End Property
    Public Property ActiveDateBackColor() As System.Drawing.Color
        Get
            Return ADBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            ADBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._ActiveDateBackColor = ADBC
            Next
        End Set
    End Property
    Public Property TodayBackColor() As System.Drawing.Color
        Get
            Return TBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            TBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TodayBackColor = TBC
            Next
        End Set
    End Property
    Public Property SaturdayForeColor() As System.Drawing.Color
        Get
            Return SaFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            SaFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._SaturdayForeColor = SaFC
            Next
        End Set
    End Property
    Public Property SundayForeColor() As System.Drawing.Color
        Get
            Return SuFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            SuFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._SundayForeColor = SuFC
            Next
        End Set
    End Property
    Public Property InvalidDateForeColor() As System.Drawing.Color
        Get
            Return IDFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            IDFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._InvalidDateForeColor = IDFC
            Next
        End Set
    End Property
    Public Property InvalidSaturdayForeColor() As System.Drawing.Color
        Get
            Return ISaFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            ISaFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._InvalidSaturdayForeColor = ISaFC
            Next
        End Set
    End Property
    Public Property InvalidSundayForeColor() As System.Drawing.Color
        Get
            Return ISuFC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            ISuFC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._InvalidSundayForeColor = ISuFC
            Next
        End Set
    End Property
    Public Property DateShadowEnabled() As Boolean
        Get
            Return DSE
        End Get
        Set(ByVal value As Boolean)
            DSE = value
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._DateShadowEnabled = DSE
            Next
        End Set
    End Property
    Public Property DateShadowColor() As System.Drawing.Color
        Get
            Return DSC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            DSC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._DateShadowColor = DSC
            Next
        End Set
    End Property
    Public Property ValidDateBackColor() As System.Drawing.Color
        Get
            Return VDBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            VDBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._ValidDateBackColor = VDBC
            Next
        End Set
    End Property
    Public Property InvalidDateBackColor() As System.Drawing.Color
        Get
            Return IDBC
        End Get
        Set(ByVal _Val As System.Drawing.Color)
            IDBC = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._InvalidDateBackColor = IDBC
            Next
        End Set
    End Property
#End Region

#Region " テキスト用プロパティ "
    Public Property TextFont() As System.Drawing.Font
        Get
            Return TF
        End Get
        Set(ByVal Val As System.Drawing.Font)
            TF = Val
            If TF Is Nothing Then TF = New System.Drawing.Font("MS UI Gothic", 9.0!)
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TextFont = TF
            Next
        End Set
    End Property
    Public Property TextAlign() As System.Drawing.ContentAlignment
        Get
            Return TA
        End Get
        Set(ByVal _Val As System.Drawing.ContentAlignment)
            TA = _Val
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._TextAlign = TA
            Next
        End Set
    End Property
#End Region

#End Region

#Region " メソッド "

#Region " インスタンス用メソッド "
    ''' <summary>
    ''' An Index of -1 means every instance. Any other index outside 0 to MaxCals - 1 throws, and
    ''' the exception is only written to the debug output.
    ''' </summary>
    Public Sub SetBackImage(ByVal Index As Integer, ByVal ImgFile As String)
        Try
            If Index = -1 Then
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt)._SetBackImage(ImgFile)
                Next
            Else
                Cals(Index)._SetBackImage(ImgFile)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only the first instance, in index order, whose range holds the date answers. Where two
    ''' adjacent months both show a day, the earlier instance's text is returned. Assigning to the
    ''' function name and then calling Exit Function returns that value. With no match, or after an
    ''' error, the final Return gives an empty string.
    ''' </summary>
    Public Function GetText(ByVal SetDate As Date) As String
        Try
            GetText = ""
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then
                    GetText = Cals(Cnt)._GetText(SetDate)
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' The lookup works as in GetText: the first matching instance answers, and an empty string is
    ''' returned otherwise.
    ''' </summary>
    Public Function GetLeftMarked(ByVal SetDate As Date) As String
        Try
            GetLeftMarked = ""
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then
                    GetLeftMarked = Cals(Cnt)._GetLeftMarked(SetDate)
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' The lookup works as in GetText, but reads the right mark instead.
    ''' </summary>
    Public Function GetRightMarked(ByVal SetDate As Date) As String
        Try
            GetRightMarked = ""
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then
                    GetRightMarked = Cals(Cnt)._GetRightMarked(SetDate)
                    Exit Function
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function
    '+ 2007.07.15
    '+ [GetIndex]を追加
    Public Function GetIndex(ByVal YM As Integer) As Integer
        Try
            GetIndex = -1
            If YM > 200000 Then
                For Cnt As Integer = 0 To MaxCal - 1
                    If Cals(Cnt)._YM = YM Then
                        GetIndex = Cnt
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return -1
    End Function
    Public Function GetDate(ByVal Pnt As Point) As Date
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                ' The point is moved from control coordinates into the instance's picture box
                ' coordinates, below its title. A point on a separator or outside every instance
                ' returns _NullDate.
                If Cals(Cnt).Bounds.Contains(Pnt.X, Pnt.Y) Then
                    Pnt = New Point(Pnt.X - Cals(Cnt).Location.X, Pnt.Y - Cals(Cnt).Location.Y - Cals(Cnt).Ttl.Height)
                    Return Cals(Cnt)._GetDate(Pnt)
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return _NullDate
    End Function
    ''' <summary>
    ''' Index is checked before Cals(Index) is read, because OrElse stops at the first True test. An
    ''' index out of range, or a date outside that instance's range, returns Nothing, which is an
    ''' empty Rectangle.
    ''' </summary>
    Public Function GetBounds(ByVal Index As Integer, ByVal SetDate As Date) As System.Drawing.Rectangle
        Try
            Dim Rct As System.Drawing.Rectangle = Nothing
            If Index <= -1 OrElse Index >= MaxCal OrElse SetDate < Cals(Index)._MinDate OrElse SetDate > Cals(Index)._MaxDate Then Return Nothing
            Rct = Cals(Index)._GetBounds(SetDate)
            ' The rectangle is moved back from the instance's picture box coordinates, below its
            ' title, to control coordinates.
            Rct = New Rectangle(Rct.X + Cals(Index).Location.X, Rct.Y + Cals(Index).Location.Y + Cals(Index).Ttl.Height, Rct.Width, Rct.Height)
            Return Rct
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike GetText, this writes to every instance whose range holds the date. A day shown both
    ''' at the end of one month and at the start of the next therefore gets the same text in both
    ''' instances.
    ''' </summary>
    Public Sub SetText(ByVal SetDate As Date, ByVal SetData As String)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetText(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' NewLine is passed on to each instance unchanged. As in SetText, every instance that shows
    ''' the date receives the call.
    ''' </summary>
    Public Sub AppendText(ByVal SetDate As Date, ByVal SetData As String, ByVal NewLine As Boolean)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._AppendText(SetDate, SetData, NewLine)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' This setter and the per-date setters after it follow SetText: each instance whose range
    ''' holds the date receives the call, and any exception is only logged.
    ''' </summary>
    Public Sub SetDateColor(ByVal SetDate As Date, ByVal SetData As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetDateColor(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetDateBackColor(ByVal SetDate As Date, ByVal SetData As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetDateBackColor(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetForeColor(ByVal SetDate As Date, ByVal SetData As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetForeColor(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other per-date setters, this one changes only the instance whose own month is the
    ''' date's month, unless ForceSet is True. A day of month M that also appears as a trailing cell
    ''' in the month M - 1 instance is colored only in month M's instance, unless ForceSet extends
    ''' the color to both.
    ''' </summary>
    Public Sub SetBackColor(ByVal SetDate As Date, ByVal SetData As System.Drawing.Color, ByVal ForceSet As Boolean)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate AndAlso (Cals(Cnt)._YM = SetDate.Year * 100 + SetDate.Month OrElse ForceSet) Then Cals(Cnt)._SetBackColor(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetDateHoliday(ByVal SetDate As Date, ByVal SetData As Boolean)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetDateHoliday(SetDate, SetData)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetForeImage(ByVal SetDate As Date, ByVal ImgFile As String)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetForeImage(SetDate, ImgFile)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetLeftMark(ByVal SetDate As Date, ByVal WkStr As String)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetLeftMark(SetDate, WkStr)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetRightMark(ByVal SetDate As Date, ByVal WkStr As String)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetRightMark(SetDate, WkStr)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetLeftMarkBackColor(ByVal SetDate As Date, ByVal WkCol As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetLeftMarkBackColor(SetDate, WkCol)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetRightMarkBackColor(ByVal SetDate As Date, ByVal WkCol As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetRightMarkBackColor(SetDate, WkCol)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetLeftMarkForeColor(ByVal SetDate As Date, ByVal WkCol As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetLeftMarkForeColor(SetDate, WkCol)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub SetRightMarkForeColor(ByVal SetDate As Date, ByVal WkCol As System.Drawing.Color)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                If SetDate >= Cals(Cnt)._MinDate AndAlso SetDate <= Cals(Cnt)._MaxDate Then Cals(Cnt)._SetRightMarkForeColor(SetDate, WkCol)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub Clear(ByVal Index As Integer)
        Try
            ' -1 clears every instance. Any other index outside range throws and is only logged.
            ' Setting the month again builds the cleared cells anew and draws them.
            If Index = -1 Then
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt)._Clear()
                    Cals(Cnt)._YM = Cals(Cnt)._YM
                Next
            Else
                Cals(Index)._Clear()
                Cals(Index)._YM = Cals(Index)._YM
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same -1 rule as Clear, but the month is not set again afterward, so the cells are
    ''' not rebuilt.
    ''' </summary>
    Public Sub ClearBackColor(ByVal Index As Integer)
        Try
            If Index = -1 Then
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt)._ClearBackColor()
                Next
            Else
                Cals(Index)._ClearBackColor()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same -1 rule as ClearBackColor.
    ''' </summary>
    Public Sub ClearText(ByVal Index As Integer)
        Try
            If Index = -1 Then
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt)._ClearText()
                Next
            Else
                Cals(Index)._ClearText()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region
#End Region

#Region " イベント（自身） "
    ''' <summary>
    ''' Every resize lays the instances out again. They are rebuilt only when rows, columns or count
    ''' have changed since the last build.
    ''' </summary>
    Private Sub OzCalendar_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Try
            _ReDraw()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

#Region " その他 "
    Private Sub _ReDraw()
        Try
            ' Until the constructor has set all three counts, this returns without doing anything,
            ' because the size arithmetic below divides by MaxCol and MaxRow.
            If MaxCol = 0 OrElse MaxRow = 0 OrElse MaxCal = 0 Then Exit Sub
            Dim CalCol, CalRow As Integer
            Dim CalH, CalHE, CalHC As Integer
            Dim CalW, CalWE, CalWC As Integer
            Dim YM, YMCnt As Integer

            Me.SuspendLayout()
            ' Caps the count to the cells of the grid before any sizes or indices are worked out.
            If MaxCal > MaxCol * MaxRow Then
                MaxCal = MaxCol * MaxRow
            End If

            ' Each column but the last gets CalWE, and the last column takes the remainder. For
            ' example, Width 300, SpW 1 and MaxCol 3 give CalWE = Int(296 / 3) = 98 and CalWC =
            ' 296 - 196 = 100. Column 2 then starts at 3 + 196 = 199 and ends at 298, leaving the
            ' 1-pixel border at 299. Rows are worked out the same way.
            CalWE = Int((Me.Width - SpW * (MaxCol + 1)) / MaxCol)
            CalWC = Me.Width - SpW * (MaxCol + 1) - CalWE * (MaxCol - 1)
            CalHE = Int((Me.Height - SpW * (MaxRow + 1)) / MaxRow)
            CalHC = Me.Height - SpW * (MaxRow + 1) - CalHE * (MaxRow - 1)

            ' Only a change of rows, columns or count rebuilds the instances. A change of size,
            ' separator or orientation only moves and resizes the existing ones in the loop below.
            If MaxRow <> PrvRow OrElse MaxCol <> PrvCol OrElse MaxCal <> PrvCal Then
                ' Every instance is built anew, so PrvYM is reset for the month assignment below to
                ' run and give the new instances their _YM.
                PrvYM = 0
                PrvRow = MaxRow : PrvCol = MaxCol : PrvCal = MaxCal
                For Cnt As Integer = 0 To Cals.Length - 1
                    If Not Cals(Cnt) Is Nothing Then Me.Controls.Remove(Cals(Cnt)) : Cals(Cnt).Dispose()
                Next
                ' The old instances are removed from Controls and disposed of. The new ones start
                ' from the settings copied below, so any per-instance setting added to a property
                ' setter must also be copied here.
                ReDim Cals(MaxCal - 1)
                For Cnt As Integer = 0 To MaxCal - 1
                    Cals(Cnt) = New OzCalendarBase
                    With Cals(Cnt)
                        .Name = "Cal" + (Cnt + 1).ToString("00")
                        ._ButtonVisible = False
                        ' All instances share these handlers. Handlers that must know which
                        ' instance fired find it by matching the sender's _YM against Cals.
                        AddHandler ._DropBackImageFile, AddressOf Cal_DropBackImageFile
                        AddHandler ._CellDropFile, AddressOf Cal_CellDropFile
                        AddHandler ._CellDoubleClick, AddressOf Cal_CellDoubleClick
                        AddHandler ._CellClick, AddressOf Cal_CellClick
                        AddHandler ._CellRightClick, AddressOf Cal_CellRightClick
                        AddHandler ._CellMultiClick, AddressOf Cal_CellMultiClick
                        AddHandler ._CellEnter, AddressOf Cal_CellEnter
                        AddHandler ._CellLeave, AddressOf Cal_CellLeave
                        AddHandler ._PrintRequested, AddressOf Cal_PrintRequested
                        AddHandler ._MouseMove, AddressOf Cal_MouseMove
                        ._PrintKeyEnabled = False
                        ._ActiveDateBackColor = ADBC
                        ._ActiveDateColor = ADC
                        ._AllowImageDrop = AID
                        ._BackImageOuterFit = BIOF
                        ._CellImageOuterFit = CIOF
                        ._CellImageOverColor = CIOC
                        ._DateFont = DF
                        ._DateForeColor = DFC
                        ._DateShadowColor = DSC
                        ._DateShadowEnabled = DSE
                        ._DoubleClickEnabled = DCE
                        ._EnableActiveDateBackColor = EADBC
                        ._EnableTodayBackColor = ETBC
                        ._HeaderBackColor = HBC
                        ._HeaderFont = HF
                        ._HeaderForeColor = HFC
                        ._HolidayText = HT
                        ._InvalidDateBackColor = IDBC
                        ._InvalidDateForeColor = IDFC
                        ._InvalidSaturdayForeColor = ISaFC
                        ._InvalidSundayForeColor = ISuFC
                        ._JHeader = JHdr
                        ._MarkFont = MF
                        ._MultiSelect = MS
                        ._Opacity = Opa
                        ._SaturdayForeColor = SaFC
                        ._ShowToolTip = STT
                        ._SundayForeColor = SuFC
                        ._SundayStart = SunStr
                        ._TextAlign = TA
                        ._TextFont = TF
                        ._TitleBackColor = TtBC
                        ._TitleFont = TtF
                        ._TitleForeColor = TtFC
                        ._TodayBackColor = TBC
                        ._ValidDateBackColor = VDBC
                        ._JapaneseCalendar = JCal
                        ' Only one line mode is passed on, with GE checked first. The setters keep
                        ' at most one of the three True, and when all are False the instance
                        ' receives GridEnabled = False.
                        If GE Then
                            ._GridEnabled = GE
                        ElseIf HLO Then
                            ._HorizontalLineOnly = HLO
                        ElseIf VLO Then
                            ._VerticalLineOnly = VLO
                        Else
                            ' VerticalLineOnly, HorizontalLineOnly, GridEnabled
                            ._GridEnabled = GE
                        End If
                    End With
                    Me.Controls.Add(Cals(Cnt))
                Next
                ' The month buttons are shown only with a single calendar, and only then are their
                ' three events wired to this control, also while hidden, for ButtonVisible to show
                ' them later.
                If MaxCal = 1 Then
                    Cals(0)._ButtonVisible = BV
                    AddHandler Cals(0)._NextButtonClick, AddressOf Cal_NextButtonClick
                    AddHandler Cals(0)._PrvButtonClick, AddressOf Cal_PrvButtonClick
                    AddHandler Cals(0)._MonthChanged, AddressOf Cal_MonthChanged
                End If
            End If

            ' Cnt maps to a grid cell according to the orientation. With MaxRow 2 and MaxCol 3,
            ' Cnt 4 goes to row 0, column 2 when Vertical, and to row 1, column 1 when Horizontal.
            For Cnt As Integer = 0 To MaxCal - 1
                If MOri = Windows.Forms.Orientation.Vertical Then
                    CalRow = Cnt Mod MaxRow : CalCol = Cnt \ MaxRow
                Else
                    CalCol = Cnt Mod MaxCol : CalRow = Cnt \ MaxCol
                End If
                ' The last column and the last row take CalWC and CalHC, which absorb the rounding
                ' remainder. Left and Top always step by CalWE and CalHE, which keeps the
                ' instances in the last column and row aligned with the gaps.
                If CalCol = MaxCol - 1 Then Cals(Cnt).Width = CalWC Else Cals(Cnt).Width = CalWE
                If CalRow = MaxRow - 1 Then Cals(Cnt).Height = CalHC Else Cals(Cnt).Height = CalHE
                Cals(Cnt).Left = SpW * (CalCol + 1) + CalWE * CalCol
                Cals(Cnt).Top = SpW * (CalRow + 1) + CalHE * CalRow
            Next

            ' Months are handed out only when StartYM has changed since the last hand-out, or when
            ' the rebuild above has just reset PrvYM to 0.
            If StrYM <> PrvYM Then
                PrvYM = StrYM
                For Cnt As Integer = 0 To MaxCal - 1
                    YM = StrYM + Cnt
                    While YM Mod 100 > 12 : YM += 88 : End While
                    Cals(Cnt)._YM = YM
                Next
            End If
            Me.ResumeLayout()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The three counts are set on their fields, not through their properties, so the first
    ''' _ReDraw, reached through the MonthOrientation setter, finds them nonzero and builds Cals(0).
    ''' Every later setter then reaches that instance. ButtonVisible comes last and sees MaxCals =
    ''' 1, so the buttons are shown.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()
        MaxCol = 1
        MaxRow = 1
        MaxCal = 1
        MonthOrientation = Windows.Forms.Orientation.Horizontal
        StartYM = Date.Today.Year * 100 + Date.Today.Month
        PrintKeyEnabled = True
        ' PrvDt still holds Date's default value at this point, and no instance range holds that
        ' date, so only the new date is marked.
        ActiveDate = Date.Today
        ActiveDateColor = Drawing.Color.OrangeRed
        ActiveDateBackColor = Drawing.Color.Orange
        AllowImageDrop = True
        BackImageOuterFit = False
        CellImageOuterFit = True
        CellImageOverColor = True
        DateFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        DateForeColor = Drawing.Color.Black
        DateShadowColor = Drawing.Color.White
        DateShadowEnabled = False
        DoubleClickEnabled = True
        EnableActiveDateBackColor = True
        EnableTodayBackColor = True
        HeaderBackColor = Drawing.Color.LightGray
        HeaderFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        HeaderForeColor = Drawing.Color.Black
        HolidayText = True
        InvalidDateBackColor = Drawing.Color.Gray
        InvalidDateForeColor = Drawing.Color.LightGray
        InvalidSaturdayForeColor = Drawing.Color.MidnightBlue
        InvalidSundayForeColor = Drawing.Color.DarkRed
        JapaneseHeader = True
        MarkFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        MultiSelect = False
        Opacity = 100
        SaturdayForeColor = Drawing.Color.Blue
        ShowToolTip = False
        SundayForeColor = Drawing.Color.Red
        SundayStart = True
        TextAlign = Drawing.ContentAlignment.MiddleCenter
        TextFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        TitleBackColor = Drawing.Color.Blue
        TitleFont = New System.Drawing.Font("MS UI Gothic", 9.0!)
        TitleForeColor = Drawing.Color.White
        TodayBackColor = Drawing.Color.LightCyan
        ValidDateBackColor = Drawing.Color.White
        ' SeparatorWidth and SeparatorColor each call _ReDraw, so the layout ends up drawn with
        ' the final separator settings.
        SeparatorWidth = 1
        SeparatorColor = Drawing.Color.LightGray
        ' Setting the two line-only modes to False before GridEnabled = True leaves grid lines as
        ' the only line mode.
        HorizontalLineOnly = False
        VerticalLineOnly = False
        GridEnabled = True
        ButtonVisible = True
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

#Region " その他（ＣＡＬ） "
    ''' <summary>
    ''' The sender's position is found by matching its _YM against Cals. That position is added to
    ''' the mouse coordinates to turn them into this control's coordinates before MouseMove is
    ''' raised again. If no instance matches, the offsets stay 0. The button, click count and wheel
    ''' delta are passed on unchanged.
    ''' </summary>
    Private Sub Cal_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim Cal As OzCalendarBase = sender
            Dim ActDelta_X, ActDelta_Y As Integer
            For Cnt As Integer = 0 To MaxCal - 1
                If Cal._YM = Cals(Cnt)._YM Then
                    ActDelta_X = Cals(Cnt).Location.X
                    ActDelta_Y = Cals(Cnt).Location.Y
                    Exit For
                End If
            Next
            Dim Meve As New System.Windows.Forms.MouseEventArgs(e.Button, e.Clicks, e.X + ActDelta_X, e.Y + ActDelta_Y, e.Delta)
            RaiseEvent MouseMove(Me, Meve)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Captures the control as it is shown into a bitmap, then scales it to fit the printable area
    ''' of the page while keeping its aspect ratio.
    ''' </summary>
    Private Sub PD_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PD.PrintPage
        Try
            Dim MdfWid, MdfHgh As Integer
            ' The page's Graphics is the print controller's, which disposes of it after the page.
            With e.Graphics
                Dim PrntWidth, PrntHeight As Integer
                Dim PrntGraph As System.Drawing.Graphics
                ' 長さの単位をミリメートル単位として、印刷領域の幅と高さを取得 
                .InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                .PageUnit = Drawing.GraphicsUnit.Millimeter
                ' The printable area comes in hundredths of an inch and is taken in millimetres;
                ' where the printer reports none, as under Mono, the page is taken. Taking off 10
                ' leaves room for the 5 mm offset used in DrawImage.
                Dim PrntArea As RectangleF = e.PageSettings.PrintableArea
                If PrntArea.IsEmpty Then PrntArea = e.PageBounds
                ' Multiplying by 0.254 turns hundredths of an inch into millimetres. For example,
                ' 850 hundredths is 215.9 mm, CInt rounds that to 216, and taking off 10 gives
                ' 206.
                PrntWidth = CInt(PrntArea.Width * 0.254) - 10
                PrntHeight = CInt(PrntArea.Height * 0.254) - 10
                ' A control with zero width or height makes this Bitmap constructor throw. The
                ' exception is only logged, and nothing is drawn on the page.
                Dim PrntImage As New Bitmap(MyClass.ClientRectangle.Width, MyClass.ClientRectangle.Height)
                PrntGraph = System.Drawing.Graphics.FromImage(PrntImage)
                Try
                    ' This copies the control as shown on screen, with all its instances, into
                    ' a bitmap the size of the client area.
                    PrntGraph.CopyFromScreen(Me.PointToScreen(Point.Empty), Point.Empty, PrntImage.Size)
                Finally
                    If Not PrntGraph Is Nothing Then
                        PrntGraph.Dispose()
                    End If
                End Try
                Dim ImgOrgWidth As Single = PrntImage.Width
                Dim ImgOrgHeight As Single = PrntImage.Height
                ' The image is compared with the page by height-to-width ratio, and the side that
                ' fills first sets the scale. For example, an image 400 wide and 300 high (0.75)
                ' on a 190 by 277 mm area (about 1.46) fits by width: it is drawn 190 mm wide and
                ' Int(300 * 190 / 400) = 142 mm high.
                If ImgOrgHeight / ImgOrgWidth <= PrntHeight / PrntWidth Then
                    MdfWid = PrntWidth
                    MdfHgh = Int(ImgOrgHeight * PrntWidth / ImgOrgWidth)
                Else
                    MdfHgh = PrntHeight
                    MdfWid = Int(ImgOrgWidth * PrntHeight / ImgOrgHeight)
                End If
                ' The rectangle is in millimetres because PageUnit was set to Millimeter above.
                ' The image is drawn 5 mm in from the origin of the page's Graphics.
                .DrawImage(PrntImage, New Rectangle(5, 5, MdfWid, MdfHgh))
                PrntImage.Dispose()
            End With
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub Cal_PrintRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' PrintKeyEnabled decides whether a request from any instance prints; otherwise it is
            ' handed on to the host.
            If EnbPrt Then PD.Print() Else RaiseEvent PrintRequested(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the next only forward the event. StrYM is left as it is here, so StartYM
    ''' keeps returning the value it was last set to.
    ''' </summary>
    Private Sub Cal_PrvButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
        Try
            RaiseEvent PrvButtonClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_NextButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
        Try
            RaiseEvent NextButtonClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' A plain click ends any multi-selection in every instance, not only in the sender. It also
    ''' records the clicked date in PrvDt as the anchor for a later multi-click. ActiveDate itself
    ''' is not changed here.
    ''' </summary>
    Private Sub Cal_CellClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            For Cnt As Integer = 0 To MaxCal - 1
                Cals(Cnt)._ResetSelectedDts()
            Next
            PrvDt = e.CellDate
            RaiseEvent CellClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_CellRightClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            RaiseEvent CellRightClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_CellMultiClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            ' An empty CellDates array throws at this line. The exception is only logged, and
            ' CellMultiClick is not raised.
            Dim DT As Date = e.CellDates(0) ' 日付
            ' A single date that is not Date's default (year 1) and lies in a different month from
            ' PrvDt becomes every day from the earlier of the two dates to the later, both
            ' included. ReDim to the day difference n gives n + 1 elements. From PrvDt on day 30
            ' of a 31-day month to day 2 of the next month, n is 3 and the dates are 30, 31, 1 and
            ' 2.
            If e.CellDates.Length = 1 AndAlso DT.Year <> 1 AndAlso (DT.Month <> PrvDt.Month OrElse DT.Year <> PrvDt.Year) Then
                If PrvDt < DT Then
                    ' FirstDayOfWeek has no effect on a count in days. It is only a required
                    ' argument in this overload.
                    ReDim e.CellDates(DateDiff(DateInterval.Day, PrvDt, DT, Microsoft.VisualBasic.FirstDayOfWeek.Sunday))
                    For Cnt As Integer = 0 To e.CellDates.Length - 1
                        e.CellDates(Cnt) = DateAdd(DateInterval.Day, Cnt, PrvDt)
                    Next
                Else
                    ReDim e.CellDates(DateDiff(DateInterval.Day, DT, PrvDt, Microsoft.VisualBasic.FirstDayOfWeek.Sunday))
                    For Cnt As Integer = 0 To e.CellDates.Length - 1
                        e.CellDates(Cnt) = DateAdd(DateInterval.Day, Cnt, DT)
                    Next
                End If
            Else
                ' 変更なし
            End If
            ' The array is taken as ascending, with its first and last elements as the range
            ' bounds. An instance receives the selection when the first date falls in its range,
            ' when its whole range lies inside the selection, or when the last date falls in its
            ' range. Any other instance is skipped.
            For Cnt As Integer = 0 To MaxCal - 1
                If e.CellDates(0) >= Cals(Cnt)._MinDate AndAlso e.CellDates(0) <= Cals(Cnt)._MaxDate Then
                ElseIf e.CellDates(0) < Cals(Cnt)._MinDate AndAlso e.CellDates(e.CellDates.Length - 1) > Cals(Cnt)._MaxDate Then
                ElseIf e.CellDates(e.CellDates.Length - 1) >= Cals(Cnt)._MinDate AndAlso e.CellDates(e.CellDates.Length - 1) <= Cals(Cnt)._MaxDate Then
                Else
                    Continue For
                End If
                Cals(Cnt)._SetSelectedDts(e.CellDates)
            Next
            ' Host handlers see the widened array, because e is the instance's own argument object
            ' and it was changed in place above.
            RaiseEvent CellMultiClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The text of the double-clicked date is read from the sender, found by its _YM, and then
    ''' written through SetText to every instance that shows the date. This keeps the copies of a
    ''' day shown in two adjacent months in step.
    ''' </summary>
    Private Sub Cal_CellDoubleClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            Dim Str As String = ""
            Dim Cal As OzCalendarBase = sender
            For Cnt As Integer = 0 To MaxCal - 1
                If Cal._YM = Cals(Cnt)._YM Then
                    Str = Cals(Cnt)._GetText(e.CellDate)
                    Exit For
                End If
            Next
            ' Empty text is not copied, so the other instances keep whatever text they already
            ' hold for that date.
            If Str <> "" Then SetText(e.CellDate, Str)
            RaiseEvent CellDoubleClick(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' This handler and the handlers after it only re-raise the event, with this control as sender
    ''' and the same argument object.
    ''' </summary>
    Private Sub Cal_CellDropFile(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            RaiseEvent CellDropFile(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_CellEnter(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            RaiseEvent CellEnter(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_CellLeave(ByVal sender As Object, ByVal e As OzCellEventArgs)
        Try
            RaiseEvent CellLeave(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub Cal_DropBackImageFile(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
        Try
            RaiseEvent DropBackImageFile(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
    '+ 2007.07.15
    '+ [MonthChanged]を追加
    Private Sub Cal_MonthChanged(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
        Try
            RaiseEvent MonthChanged(Me, e)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region
End Class
