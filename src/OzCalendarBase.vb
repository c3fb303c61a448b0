' Implements a month-calendar control that lays out the shown month, with days of the neighbouring
' months, as a 6×7 grid of cells. Each cell is a CellStsStrct value stored in DctCell under the
' key row*10+column, and RvsDctCell maps each shown date back to its key. _ChgMonth rebuilds that
' grid from WorkYear, WorkMonth and SunDStr, and in doing so discards all per-date cell content.
' _MakeBackImg then paints fills, pictures, day numbers, marks and text into BackBMP, _MakeForeImg
' paints grid lines and weekday labels into ForeBMP, and PB's Paint handler lays the second over
' the first. Sizes flow one way: _Inz sets fonts and band heights, _Inz2 derives cell sizes from
' PB and allocates BackBMP, and the image builders read those cached values. Property setters and
' the per-date public methods change state and then call the builders that state feeds, while
' mouse, drag and menu handlers turn PB coordinates into cell keys, move the active date and raise
' the control's events.
Imports Ionic.Zip
Imports System.IO
Imports System.Globalization

Partial Public Class OzCalendarBase

#Region " 変数/定数 "
    '割り算の=0除算例外対策
    Public Declare Function _controlfp Lib "msvcrt.dll" (ByVal IN_New As Integer, ByVal IN_Mask As Integer) As Integer
    ''' <summary>
    ''' _Inz passes this as the new control value and _EM_INVALID as the mask. _controlfp changes
    ''' only the masked bits, and &amp;H8001F And &amp;H10 = &amp;H10, so the invalid-operation
    ''' exception ends up masked while every other flag keeps its current state.
    ''' </summary>
    Private Const _MCW_EW As Integer = &H8001F       '例外マスク
    Private Const _EM_INVALID As Integer = &H10      '無効な操作例外の例外マスクコード

    ''' <summary>
    ''' This is a value type, so DctCell(Ky) hands back a copy. Every method here reads the cell,
    ''' changes the copy and stores it again with DctCell(Ky) = Cel; a change made without that
    ''' write-back is lost. There is one instance per grid position, and _ChgMonth replaces all of
    ''' them when it rebuilds the month.
    ''' </summary>
    Private Structure CellStsStrct
        ''' <summary>
        ''' Holds a date with no time part, so equality with ActDt, NActDt, Today and the SelDts
        ''' entries works in _MakeBackImg. _ChgMonth sets it, and nothing else changes it
        ''' afterwards.
        ''' </summary>
        Public Cell_Date As DateTime     'DateTime型
        ''' <summary>
        ''' _ChgMonth chooses this day-number colour from the weekday and from whether the day
        ''' belongs to the shown month. _SetDateColor overrides it, and at draw time both the active
        ''' colour and the holiday colour take precedence over it.
        ''' </summary>
        Public Cell_Day_ForeColor As Color    '日付の文字色

        ''' <summary>
        ''' Fills only the DayH-high band behind the day number, and only when it is not
        ''' Color.Empty, which is the value a new cell has. _SetDateBackColor sets it.
        ''' </summary>
        Public Cell_Day_BackColor As Color    '日付の背景色
        ''' <summary>
        ''' Combined with DayFnt at draw time. _ChgActD switches it to Bold for the active date and
        ''' back to Regular for the previous one; new cells start from BaseStyle.
        ''' </summary>
        Public Cell_Style As FontStyle  '日付のスタイル

        ''' <summary>
        ''' Set by _SetDateHoliday. Like an entry in HoliD, it colours the day with SunFCol only
        ''' while HolTxt is on and the date falls in WorkMonth, so a flagged neighbour-month day
        ''' shows no change.
        ''' </summary>
        Public Cell_Holiday As Boolean    'HolidayかFalse
        ''' <summary>
        ''' Drawn below the day band with SF2, and shown as the tooltip when UseToolTip is on. The
        ''' setters turn each %/% into a line break before storing the text.
        ''' </summary>
        Public Cell_Text As String    '文字内容
        Public Cell_Text_ForeColor As Color   '文字色
        ''' <summary>
        ''' Fill of the whole cell rectangle. _ChgMonth bakes InvBCol, VldBCol or TDBCol into it,
        ''' and _MakeBackImg can still replace it with VldBCol or ActDBCol while drawing.
        ''' </summary>
        Public Cell_BackColor As Color  'セルの背景色

        ''' <summary>
        ''' Full-size copy of the cell picture at 96 dpi, kept so the cell-sized version can be
        ''' rebuilt whenever the cell size or CellFit changes. A value other than Nothing is what
        ''' marks a cell as having a picture.
        ''' </summary>
        Public Cell_ForeImg As Bitmap 'Bitmap形式の前景の画像
        ''' <summary>
        ''' The picture fitted or cropped to the cell by _MakeResizeForeBMP. _MakeBackImg draws this
        ''' version at its own size, starting at the cell's top-left corner.
        ''' </summary>
        Public Cell_RszForeImg As Bitmap '再サイズ化Bitmap

        ''' <summary>
        ''' Drawn over the cell's top-left corner in a box of Cell_LeftMrkW by Cell_LeftMrkH, filled
        ''' with Cell_LeftMrkBCol. An empty string draws nothing.
        ''' </summary>
        Public Cell_LeftMrkStr As String 'マーク内容
        Public Cell_LeftMrkBCol As Color   'マーク背景色
        Public Cell_LeftMrkFCol As Color   'マーク文字色
        ''' <summary>
        ''' Taken from L_Mes.Width and L_Mes.Height right after L_Mes.Text is set to the mark, so
        ''' the box holds the size measured with whatever font L_Mes had at that moment.
        ''' </summary>
        Public Cell_LeftMrkW As Integer
        Public Cell_LeftMrkH As Integer

        ''' <summary>
        ''' Works like the left mark, except that the box is aligned to the cell's right edge and
        ''' starts at Rct.Right minus Cell_RightMrkW.
        ''' </summary>
        Public Cell_RightMrkStr As String 'マーク内容
        Public Cell_RightMrkBCol As Color   'マーク背景色
        Public Cell_RightMrkFCol As Color   'マーク文字色
        Public Cell_RightMrkW As Integer
        Public Cell_RightMrkH As Integer
    End Structure

    Private WorkYear As Integer     '内部用年
    Private WorkMonth As Integer '内部用月
    ''' <summary>
    ''' Equals WorkYear * 100 + WorkMonth after any _YM assignment. The buttons and menu items
    ''' change the parts and then assign _YM, so all three agree before _ChgMonth runs.
    ''' </summary>
    Private WorkYM As Integer   '内部用年月
    ''' <summary>
    ''' Number of leading cells given to the previous month, from 0 to 6. Cell index Idx shows
    ''' BaseDt plus (Idx − Offset) days.
    ''' </summary>
    Private Offset As Integer   '開始曜日オフセット値
    ''' <summary>
    ''' Header band height in pixels, equal to HdrFnt.Height + 4. Every row position adds it, so row
    ''' r starts at y = r*CellH + HdrH.
    ''' </summary>
    Private HdrH As Integer     'ヘッダの高さ
    ''' <summary>
    ''' Height of the day-number band at the top of each cell. Cell text and holiday names start
    ''' DayH pixels further down.
    ''' </summary>
    Private DayH As Integer     '日付の高さ
    ''' <summary>
    ''' Set in _Inz2 as CInt(PBW / 7), with CellH as CInt((PBH − HdrH) / 6). The last column and the
    ''' last row take whatever pixels remain, which can be more or fewer than these values.
    ''' </summary>
    Private CellW As Integer     'セルの幅
    Private CellH As Integer     'セルの高さ
    ''' <summary>
    ''' Cached size of PB from the last _Inz2 call that got past its guard. Comparing it with
    ''' PB.Width and PB.Height is how _Inz2(False) detects a resize.
    ''' </summary>
    Private PBW As Integer      'pictureboxの幅
    Private PBH As Integer      'pictureboxの高さ
    ''' <summary>
    ''' Stored in PB coordinates. _Cell_DragDrop converts the screen point of a drop with
    ''' PB.PointToClient before storing it here.
    ''' </summary>
    Private MCX As Integer      'クリック時のX点
    Private MCY As Integer		'クリック時のY点
    ''' <summary>
    ''' Distance in pixels, to the right and down, at which the shadow copy of the day number is
    ''' drawn. Me_Load sets it to 2.
    ''' </summary>
    Private ShdwWid As Integer      '影の幅
    ''' <summary>
    ''' Column and row of the cell the pointer was last over. −1 means none, which makes the next
    ''' move over any cell raise _CellEnter and no _CellLeave.
    ''' </summary>
    Private PrvPosX As Integer      'マウス移動時のX方向位置(1の位)
    Private PrvPosY As Integer      'マウス移動時のY方向位置(10の位)
    ''' <summary>
    ''' Date of that cell, passed as CellDate to _CellLeave when the pointer moves to another cell
    ''' or leaves PB.
    ''' </summary>
    Private PrvPosDt As DateTime  'マウス移動時の日付
    ''' <summary>
    ''' Count of meaningful entries in SelDts: 0 in single-select mode, 1 after a plain click in
    ''' multi-select mode, and the running total after Ctrl- or Shift-clicks.
    ''' </summary>
    Private SelDtCnt As Integer     '選択されている日付の数
    Private ForeImgFile As String       '前景の画像
    Private BackImgFile As String       '背景の画像
    ''' <summary>
    ''' Holds L or R for the button of the last press, and an empty string for any other button.
    ''' _Cell_Click raises _CellClick only for L.
    ''' </summary>
    Private PshBtn As String        'マウスクリックボタン
    ''' <summary>
    ''' Opacity as a fraction with 0 &lt; Opa &lt;= 1. The getter multiplies it back by 100.
    ''' </summary>
    Private Opa As Single       '透過率(%)

    Private Inzd As Boolean    '初期化済みの場合true
    ''' <summary>
    ''' True while a background picture is in use. It is set before the picture is decoded, and only
    ''' _SetBackImage called with an empty path clears it.
    ''' </summary>
    Private UseBackImg As Boolean   '背景の画像を使用する場合true
    Private UseTrans As Boolean     '透過モードの場合true
    ''' <summary>
    ''' Read at draw time; the shadow is drawn first, in ShdwCol, under the real day number.
    ''' </summary>
    Private UseShdw As Boolean      '影付きの場合
    ''' <summary>
    ''' The three grid setters keep at most one of UseGrid, UseVLine and UseHLine True. _MakeForeImg
    ''' draws vertical lines for UseGrid or UseVLine and horizontal lines for UseGrid or UseHLine.
    ''' </summary>
    Private UseGrid As Boolean      '罫線ありの場合True
    ''' <summary>
    ''' Selects how _MakeResizeBackBMP treats the picture. True fits the whole picture inside the
    ''' area under the header; False crops the picture's centre so it fills that area.
    ''' </summary>
    Private BakFit As Boolean       'True=背景画像をコントロールの大きさにあわせる, False=拡縮しない
    ''' <summary>
    ''' Makes the same choice as BakFit, but per cell, in _MakeResizeForeBMP.
    ''' </summary>
    Private CellFit As Boolean      'True=セル画像をセルの大きさにあわせる, False=拡縮しない
    ''' <summary>
    ''' Checked first in _Cell_DoubleClick. When False, a double click acts only as the single click
    ''' that precedes it.
    ''' </summary>
    Private EnbDblClk As Boolean    'True=ダブルクリックを有効にする, False=無効にする

    ''' <summary>
    ''' When True, a cell showing a picture gets its fill colour drawn again over the picture at
    ''' half alpha.
    ''' </summary>
    Private ImgOvrCol As Boolean '前景および背景色をしたに、背景色で上書きする場合True, False=ImgOvrColしない
    ''' <summary>
    ''' When True, _PB_MouseMove passes the hovered cell's text to TT.SetToolTip each time the
    ''' pointer moves to another cell.
    ''' </summary>
    Private UseToolTip As Boolean '作業日付ツールチップ使用
    ''' <summary>
    ''' True only inside Me_Load, from before its _YM assignment until the sizes are ready. While it
    ''' is True, _ChgMonth stops after clearing the cells and _MakeForeImg returns at once.
    ''' </summary>
    Private YetInz As Boolean   'まだ初期化していないならTrue
    Private UseVLine As Boolean     '縦罫線のみ使用
    Private UseHLine As Boolean     '横罫線のみ使用
    ''' <summary>
    ''' Multi-select mode. While it is off, every click resets SelDts, and the active date is the
    ''' only highlighted date.
    ''' </summary>
    Private MltSel As Boolean       '複数選択可能
    ''' <summary>
    ''' Captured in _PB_MouseDown and read in _Cell_Click. Ctrl is tested first, so with both keys
    ''' held only wCtrl is True.
    ''' </summary>
    Private wCtrl As Boolean       '複数選択で使用(CTRLキー押し下げ状態)
    Private wShift As Boolean       '複数選択で使用(Shiftキー押し下げ状態)
    ''' <summary>
    ''' Read at draw time. When True, holidays of the shown month get SunFCol, and their names come
    ''' from HoliD.
    ''' </summary>
    Private HolTxt As Boolean   '休日に表記を変更可能
    ''' <summary>
    ''' Decides in _Me_KeyUp whether PrintScreen calls PD.Print or raises _PrintRequested.
    ''' </summary>
    Private EnbPrt As Boolean     '印刷が可能
    ''' <summary>
    ''' Selects the era-based title in _ChgMonth instead of the Western year.
    ''' </summary>
    Private Wareki As Boolean   '和暦で表記
    ''' <summary>
    ''' Weekday labels are drawn in ForeBMP in kanji when True and as three-letter English names
    ''' when False.
    ''' </summary>
    Private JpHdr As Boolean   '曜日を日本語で表記
    ''' <summary>
    ''' Drives both the leading-cell Offset in _ChgMonth and the label order in _MakeForeImg. The
    ''' two must agree for each date to sit under its own weekday.
    ''' </summary>
    Private SunDStr As Boolean  '日曜開始カレンダーならTrue,月曜開始だとFalse
    Private ForceSetAct As Boolean　'Trueの時、強制的にactivedateが変更されたとき、_ChgMonth()を実施しない
    Private ForceResetAct As Boolean　'Trueの時、強制的にnonactivedateが変更されたとき、_ChgMonth()を実施しない
    ''' <summary>
    ''' Read only in _MakeBackImg. When True, ActDBCol is painted behind the active date and behind
    ''' every date in SelDts.
    ''' </summary>
    Private EnbActDBCol As Boolean　'Trueの時、ActiveDate専用背景色機能を有効にする
    ''' <summary>
    ''' Read only in _MakeBackImg. When False, today's cell is painted VldBCol if its baked fill
    ''' still equals TDBCol.
    ''' </summary>
    Private EnbTDBCol As Boolean　'Trueの時、TodayBackColor専用背景色機能を有効にする

    ''' <summary>
    ''' First day of the shown month; every cell date is derived from it by a day offset.
    ''' </summary>
    Private BaseDt As DateTime   'カレンダーの基本日付
    ''' <summary>
    ''' The active date, drawn in ActDCol and bold. Most public per-date methods make their date the
    ''' active one before working on it.
    ''' </summary>
    Private ActDt As DateTime   'アクティブな日付
    ''' <summary>
    ''' The active date before the latest change, whose cell _ChgActD returns to regular style.
    ''' _PB_MouseDown and the _ActiveDate setter record it, and _ChgMonth resets it to BaseDt.
    ''' </summary>
    Private PrvDt As DateTime   '前状態でのアクティブな日付
    ''' <summary>
    ''' _ChgActD resets it to the default DateTime.
    ''' </summary>
    Private NActDt As DateTime  '非アクティブな日付
    Private MinDt As DateTime   '最少日
    Private MaxDt As DateTime   '最大日
    ''' <summary>
    ''' Selected dates. Only the first SelDtCnt entries are meaningful, and _Cell_Click sorts the
    ''' array before raising _CellMultiClick.
    ''' </summary>
    Private SelDts() As DateTime   '選択されている日付の列挙
    ''' <summary>
    ''' _GetDate returns this when its lookup throws, so callers can tell that case apart from the
    ''' default DateTime it returns for a point in the header.
    ''' </summary>
    Private _NullDate As DateTime = DateValue("1900/1/1")

    ''' <summary>
    ''' Header font. _Inz and the _HeaderFont setter derive HdrH from it.
    ''' </summary>
    Private HdrFnt As Font      'ヘッダのフォント
    ''' <summary>
    ''' Day-number font. Each draw creates a copy of it per cell with that cell's Cell_Style, and
    ''' DayH is derived from it.
    ''' </summary>
    Private DayFnt As Font      '日付の文字フォント
    ''' <summary>
    ''' Shared by holiday names and cell text.
    ''' </summary>
    Private TxtFnt As Font      '日付の記事フォント
    Private MrkFnt As Font      'マークフォント
    ''' <summary>
    ''' Filled across the header band at the start of every _MakeBackImg; the labels drawn over it
    ''' come from ForeBMP.
    ''' </summary>
    Private HdrBCol As Color    'ヘッダの背景色
    ''' <summary>
    ''' Colour of the weekday labels, except Sunday and Saturday, which are always drawn red and
    ''' blue.
    ''' </summary>
    Private HdrFCol As Color    'ヘッダの文字色
    Private ShdwCol As Color    '影の色
    ''' <summary>
    ''' Fill baked into every current-month cell except today's. It is also the colour today falls
    ''' back to while EnbTDBCol is off.
    ''' </summary>
    Private VldBCol As Color    '有効日付背景色
    ''' <summary>
    ''' Fill for cells outside the shown month, and also the starting fill of every new cell.
    ''' </summary>
    Private InvBCol As Color    '無効日付背景色
    ''' <summary>
    ''' Day colour of current-month Saturdays. SunFCol plays the same role for Sundays and also
    ''' colours holidays and holiday names.
    ''' </summary>
    Private SatFCol As Color    '土曜日の文字色
    Private SunFCol As Color    '日曜日の文字色
    ''' <summary>
    ''' Day colour of current-month weekdays.
    ''' </summary>
    Private DtFCol As Color     '平日の文字色

    ''' <summary>
    ''' Starting day colour of every new cell. Only neighbour-month weekdays keep it, because their
    ''' Saturdays and Sundays switch to InvSatFCol and InvSunFCol.
    ''' </summary>
    Private InvDtFCol As Color    '無効日付文字色
    Private InvSatFCol As Color         '無効土曜日
    Private InvSunFCol As Color        '無効日曜日
    ''' <summary>
    ''' Day colour of the active date, applied at draw time ahead of both the holiday colour and the
    ''' cell's own colour.
    ''' </summary>
    Private ActDCol As Color    'アクティブ日の文字色
    ''' <summary>
    ''' Fill behind the active and selected dates while EnbActDBCol is on.
    ''' </summary>
    Private ActDBCol As Color   'アクティブ日の背景色
    ''' <summary>
    ''' Baked into today's cell by _ChgMonth and _ClearBackColor, and compared at draw time for the
    ''' EnbTDBCol test.
    ''' </summary>
    Private TDBCol As Color   '今日の背景色

    ''' <summary>
    ''' Placement of cell text; the _TextAlign setter turns it into SF2's two alignments.
    ''' </summary>
    Private TxtAli As ContentAlignment    '日付記事の配置
    Private BaseAli As ContentAlignment = ContentAlignment.MiddleCenter    '日付記事の配置
    Private BaseStyle As FontStyle = FontStyle.Regular    '基本の書体
    ''' <summary>
    ''' White bitmap of PB's size that carries only the grid lines and weekday labels; _MakeForeImg
    ''' rebuilds it.
    ''' </summary>
    Private ForeBMP As Bitmap    '前景のビットマップ
    ''' <summary>
    ''' Bitmap of PB's size that carries everything else: the header band and each cell's fill,
    ''' pictures, day number, marks and text. _Inz2 reallocates it and _MakeBackImg repaints it.
    ''' </summary>
    Private BackBMP As Bitmap    '背景のビットマップ
    ''' <summary>
    ''' The background picture as loaded, at its own pixel size and 96 dpi. Every refit starts from
    ''' this copy.
    ''' </summary>
    Private RqsBackBmp As Bitmap
    ''' <summary>
    ''' RqsBackBmp fitted or cropped to PB's size by _MakeResizeBackBMP. Each cell draws the piece
    ''' under its own rectangle, so the picture runs continuously across the grid.
    ''' </summary>
    Private RszBackBMP As Bitmap
    ''' <summary>
    ''' Centres text on both axes once _Inz has run. It is used for day numbers, weekday labels and
    ''' marks.
    ''' </summary>
    Private SF As New StringFormat()        'センタリング用変数
    ''' <summary>
    ''' Holds the alignments chosen by _TextAlign and is used only for cell text.
    ''' </summary>
    Private SF2 As New StringFormat()   '文字の配置用
    ''' <summary>
    ''' Scales alpha by Opa. IA carries this matrix into every picture drawn in _MakeBackImg, or
    ''' carries no matrix at 100%.
    ''' </summary>
    Private CM As New Imaging.ColorMatrix      '透過処理用カラーマトリクス
    Private IA As New Imaging.ImageAttributes  '透過処理用画像属性
    ''' <summary>
    ''' Supplies the era number and the year within the era for the titles of months that _ChgMonth
    ''' does not title directly.
    ''' </summary>
    Private JCal As New JapaneseCalendar
    ''' <summary>
    ''' Holiday dates read from Holiday.txt in Me_Load, each with a name. Unlike the per-cell
    ''' holiday flags, these survive month changes.
    ''' </summary>
    Private HoliD As New Dictionary(Of DateTime, String) '休日
    ''' <summary>
    ''' Keys of the cells that were given a picture, so that resizing and CellFit changes rebuild
    ''' only those cells. _Clear empties it together with DctCell.
    ''' </summary>
    Private ListImgCell As New List(Of Integer) 'image付きのcellを登録

    ''' <summary>
    ''' The reverse of DctCell: date to key for all 42 shown dates. A date outside the grid is
    ''' absent, which is why every per-date method does nothing for such a date.
    ''' </summary>
    Private RvsDctCell As New Dictionary(Of DateTime, Integer)     '逆変換する場合

    '画面表示展開用
    Private DctCell As New Dictionary(Of Integer, CellStsStrct) '表示用変数
    ''' <summary>
    ''' True once the spi folder has supplied at least one extension; only then can a picture be
    ''' read through _SPI.
    ''' </summary>
    Private _SpiEnb As Boolean
    ''' <summary>
    ''' Extensions reported by _SPI. The constructor replaces those already in _ExtList, and .dat,
    ''' with empty strings.
    ''' </summary>
    Private _SPIExtList() As String
    ''' <summary>
    ''' Extensions that are read directly. A .lnk file is followed to its target, and when the
    ''' target exists its own extension must pass the same test.
    ''' </summary>
    Private _ExtList() As String = New String() {".jpg", ".jpeg", ".bmp", ".png", ".gif", ".lnk"}
    ''' <summary>
    ''' Pattern list; the constructor appends ;*ext for each extension only the plug-in handles.
    ''' </summary>
    Private _Ptn As String = "*.jpg;*.bmp;*.jpeg;*.gif;*.png"
    Private _Zip As New ZipFile
    Private _SPI As OzSPI.OzSpi
    ''' <summary>
    ''' Resolves .lnk shortcuts to their target path for the two image setters.
    ''' </summary>
    Private _Shell As New IWshRuntimeLibrary.WshShell
    Private _shFile As Microsoft.Win32.SafeHandles.SafeFileHandle
#End Region

#Region " イベント "
    ''' <summary>
    ''' Raised on PrintScreen key-up while EnbPrt is False; e is the KeyEventArgs of that key.
    ''' </summary>
    Public Event _PrintRequested(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised for moves over both Ttl and PB. For PB the Y coordinate is increased by Ttl.Height;
    ''' Ttl's arguments pass through unchanged.
    ''' </summary>
    Public Event _MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' Raised for a left click without Ctrl or Shift; CellDate is the new active date.
    ''' </summary>
    Public Event _CellClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised in _PB_MouseDown, at the press itself and before any Click handling, after the
    ''' pressed cell's date has been made active.
    ''' </summary>
    Public Event _CellRightClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised instead of _CellClick whenever Ctrl or Shift was held at the press, with CellDates
    ''' set to the sorted SelDts.
    ''' </summary>
    Public Event _CellMultiClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised only after the input box returns non-empty text, which has already been stored and
    ''' drawn.
    ''' </summary>
    Public Event _CellDoubleClick(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised after a file dropped on PB has been passed to _SetForeImage for the cell under the
    ''' drop point.
    ''' </summary>
    Public Event _CellDropFile(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised as the pointer crosses from one cell to another. _CellLeave comes first, and only if
    ''' a previous cell is known; _CellEnter follows.
    ''' </summary>
    Public Event _CellEnter(ByVal sender As Object, ByVal e As OzCellEventArgs)
    Public Event _CellLeave(ByVal sender As Object, ByVal e As OzCellEventArgs)
    ''' <summary>
    ''' Raised after the month has already been rebuilt, and each is followed by _MonthChanged with
    ''' the same arguments.
    ''' </summary>
    Public Event _PrvButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    Public Event _NextButtonClick(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    ''' <summary>
    ''' Raised after a file dropped on Ttl has been passed to _SetBackImage.
    ''' </summary>
    Public Event _DropBackImageFile(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
    ''' <summary>
    ''' Raised by the two buttons and by the month menu items. Assigning _YM from code does not
    ''' raise it.
    ''' </summary>
    Public Event _MonthChanged(ByVal sender As Object, ByVal e As OzCalendarEventArgs)
#End Region

#Region " メソッド "

    'GetDeviceCaps用インデックス
    Private Const HORZSIZE As Int32 = 4
    Private Const VERTSIZE As Int32 = 6

    '---------------------------------------------------------------------------
    '   フォントオブジェクトの破棄
    '---------------------------------------------------------------------------
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Integer

    '---------------------------------------------------------------------------
    '   デバイス情報の取得
    '---------------------------------------------------------------------------
    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal Phdc As IntPtr, ByVal cindex As Integer) As Integer

    '---------------------------------------------------------------------------
    '   ビットマップイメージ転送
    '---------------------------------------------------------------------------
    Public Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, _
        ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
        ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, _
        ByVal dwRop As Integer) As Boolean

    '---------------------------------------------------------------------------
    '   指定した ウィンドウのクライアント領域を、指定したデバイスコンテキストの上に転送
    '---------------------------------------------------------------------------
    Public Declare Function PrintWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr, ByVal nFlags As Int32) As Boolean

    '---------------------------------------------------------------------------
    '   オブジェクトの選択
    '---------------------------------------------------------------------------
    Public Declare Function SelectObject Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr

    'ファイルを扱う定数
    Private Const FILE_SHARE_READ = 1
    Private Const FILE_SHARE_WRITE = 2

    ''' <summary>
    ''' Access flags for MapViewOfFile.
    ''' </summary>
    Private Const FILE_MAP_COPY = 1
    Private Const FILE_MAP_WRITE = 2
    Private Const FILE_MAP_READ = 4
    Private Const FILE_MAP_ALL_ACCESS = 983071

    Private Const GENERIC_READ = &H80000000
    Private Const GENERIC_WRITE = &H40000000

    ''' <summary>
    ''' Creation dispositions for the CreateDisposition argument of CreateFile.
    ''' </summary>
    Private Const CREATE_NEW = 1
    Private Const CREATE_ALWAYS = 2 ' 開く -> 存在したらファイルが切り捨てられる、存在しない場合は新規作成
    Private Const OPEN_EXISTING = 3
    Private Const OPEN_ALWAYS = 4 ' 既存を開く -> 存在しない場合作成される

    ''' <summary>
    ''' Page protections for the Protect argument of CreateFileMapping.
    ''' </summary>
    Private Const PAGE_READONLY = 2
    Private Const PAGE_READWRITE = 4
    Private Const PAGE_WRITECOPY = 8

    ''' <summary>
    ''' Standard GDI ternary raster-operation codes for the dwRop argument of BitBlt; SRCCOPY copies
    ''' the source unchanged.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020
    Private Const SRCPAINT As Integer = &HEE0086
    Private Const SRCAND As Integer = &H8800C6
    Private Const SRCINVERT As Integer = &H660046
    Private Const SRCERASE As Integer = &H440328
    Private Const NOTSRCCOPY As Integer = &H330008
    Private Const NOTSRCERASE As Integer = &H1100A6
    Private Const MERGECOPY As Integer = &HC000CA
    Private Const MERGEPAINT As Integer = &HBB0226
    Private Const PATCOPY As Integer = &HF00021
    Private Const PATPAINT As Integer = &HFB0A09
    Private Const PATINVERT As Integer = &H5A0049
    Private Const DSTINVERT As Integer = &H550009
    Private Const BLACKNESS As Integer = &H42
    Private Const WHITENESS As Integer = &HFF0062

    ''' <summary>
    ''' The value CreateFile returns when the call fails.
    ''' </summary>
    Private Const INVALID_HANDLE_VALUE As Integer = -1

#Region "Windows APIの定義"
    ''' <summary>
    ''' Binds the ANSI entry point CreateFileA, so FileName is marshalled as an ANSI string. The
    ''' handle comes back as a raw IntPtr that the caller must close.
    ''' </summary>
    Public Declare Function CreateFile Lib "kernel32.dll" Alias "CreateFileA" _
    (ByVal FileName As String, _
     ByVal desiredAccess As Integer, _
     ByVal ShareMode As Integer, _
     ByVal SecurityAtributes As Integer, _
     ByVal CreateDisposition As Integer, _
     ByVal FlagsAndAttributes As Integer, _
     ByVal TemplateFile As Integer _
     ) As IntPtr

    ''' <summary>
    ''' Uses the same entry point, but wraps the result in a SafeFileHandle, which closes the handle
    ''' when it is disposed or finalized.
    ''' </summary>
    Public Declare Function CreateFileS Lib "kernel32.dll" Alias "CreateFileA" _
    (ByVal FileName As String, _
     ByVal desiredAccess As Integer, _
     ByVal ShareMode As Integer, _
     ByVal SecurityAtributes As Integer, _
     ByVal CreateDisposition As Integer, _
     ByVal FlagsAndAttributes As Integer, _
     ByVal TemplateFile As Integer _
     ) As Microsoft.Win32.SafeHandles.SafeFileHandle

    ''' <summary>
    ''' ANSI CreateFileMappingA. The maximum size is split into high and low 32-bit halves, and
    ''' _Name names the mapping object.
    ''' </summary>
    Public Declare Function CreateFileMapping Lib "kernel32.dll" _
    Alias "CreateFileMappingA" (ByVal hFile As Integer, _
     ByVal FileMapingAttributes As Integer, _
     ByVal Protect As Integer, _
     ByVal MaximumSizeHight As Integer, _
     ByVal MaximumSizeLow As Integer, _
     ByVal _Name As String _
     ) As Integer

    ''' <summary>
    ''' Maps NumberOfBytesToMap bytes starting at the offset given as high and low halves. The
    ''' returned address stays valid until UnmapViewOfFile releases it.
    ''' </summary>
    Public Declare Function MapViewOfFile Lib "kernel32.dll" _
     (ByVal hFileMappingObject As Integer, _
     ByVal DesiredAccess As Integer, _
     ByVal FileOffsetHigh As Integer, _
     ByVal FileOffsetLow As Integer, _
     ByVal NumberOfBytesToMap As Integer _
     ) As IntPtr

    Public Declare Function UnmapViewOfFile Lib "kernel32.dll" _
    (ByVal BaseAddress As IntPtr) As Integer

    Public Declare Function CloseHandle Lib "kernel32.dll" (ByVal hObject As Integer) As Integer
#End Region

#End Region

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        'デザイナの初期化呼出し
        InitializeComponent()

        ' Each line below goes through a property setter rather than the field, so the setters'
        ' side effects run here. The first setter that calls _Inz2 also runs _Inz, provided PB
        ' already has a size. Setters that call _ChgMonth return early, because WorkYM is still 0.
        Try
            '初期設定
            '既存のプロパティにのせる
            '============================>
            _ButtonVisible = True

            _Opacity = 100
            _ValidDateBackColor = Color.White
            _InvalidDateBackColor = Color.Gray

            _BackImageOuterFit = False
            _CellImageOuterFit = True
            _DoubleClickEnabled = True
            _CellImageOverColor = True

            _TitleBackColor = Color.Blue
            _TitleForeColor = Color.White
            _HeaderBackColor = Color.LightGray
            _HeaderForeColor = Color.Black

            _DateForeColor = Color.Black
            _SaturdayForeColor = Color.Blue
            _SundayForeColor = Color.Red
            _InvalidDateForeColor = Color.LightGray
            _InvalidSaturdayForeColor = Color.MidnightBlue
            _InvalidSundayForeColor = Color.DarkRed
            _DateShadowEnabled = False
            _DateShadowColor = Color.White
            _ActiveDateColor = Color.OrangeRed
            _ActiveDateBackColor = Color.Orange
            _EnableActiveDateBackColor = True
            _EnableTodayBackColor = True
            _TodayBackColor = Color.Pink
            _TextAlign = ContentAlignment.MiddleCenter
            _MultiSelect = False
            _HolidayText = True
            _PrintKeyEnabled = False
            _VerticalLineOnly = False
            _HorizontalLineOnly = False
            _GridEnabled = True
            _JapaneseCalendar = True
            _SundayStart = True
            _JHeader = True
            _SpiEnb = False
            '============================>

            'SPIが存在するかを確認
            If System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\spi") Then
                'SPIがある場合:
                Try
                    ' Any failure of the plug-in loader ends in the inner, empty Catch, leaving
                    ' _SpiEnb False; the constructor carries on with the defaults set above.
                    _SPI = New OzSPI.OzSpi("\spi")
                    _SPIExtList = _SPI.CorrespondingType

                    If _SPI.CorrespondingType IsNot Nothing Then

                        ' A list of exactly one empty string means the plug-in offers no formats;
                        ' any other list turns plug-in loading on.
                        If _SPIExtList.Length > 1 OrElse _SPIExtList(0) <> "" Then
                            _SpiEnb = True

                            ' Extensions already in _ExtList, and .dat, are blanked so that only
                            ' formats handled by the plug-in alone remain. Each remaining
                            ' extension is appended to _Ptn; for example .pic appends ;*.pic.
                            For i As Integer = 0 To _SPIExtList.Length - 1
                                If Array.IndexOf(_ExtList, _SPIExtList(i)) = -1 AndAlso _SPIExtList(i) <> ".dat" Then
                                    _Ptn = _Ptn & ";" & "*" & _SPIExtList(i)
                                Else
                                    _SPIExtList(i) = ""
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' 前後の月ボタンの表示
    ''' </summary>
    Public Property _ButtonVisible() As Boolean
        Get
            ' Reports B_Prv only; the setter keeps both buttons equal.
            Return B_Prv.Visible
        End Get
        Set(ByVal value As Boolean)
            B_Prv.Visible = value
            B_Nxt.Visible = value
            ' The title's context menu is attached only while the buttons show. _CMS_Opening fills
            ' that menu with the 12 months before and the 12 months after the shown one.
            If B_Prv.Visible Then
                Ttl.ContextMenuStrip = CMS
            Else
                Ttl.ContextMenuStrip = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' ツールチップの表示
    ''' </summary>
    Public Property _ShowToolTip() As Boolean
        Get
            Return UseToolTip
        End Get
        Set(ByVal value As Boolean)
            ' Read in _PB_MouseMove at each change of cell. Turning it off leaves whatever tooltip
            ' text was set last.
            UseToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' 和暦表記
    ''' </summary>
    Public Property _JapaneseCalendar() As Boolean
        Get
            Return Wareki
        End Get
        Set(ByVal value As Boolean)
            Wareki = value
            ' Rebuilds the grid as well as the title, so per-date content is lost, as on any
            ' _ChgMonth.
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 透過率(%)
    ''' </summary>
    Public Property _Opacity() As Integer
        Get
            Return CInt(Opa * 100)
        End Get
        Set(ByVal value As Integer)
            ' 0 to 100 maps to 0.0 to 1.0, except that 0 becomes 1, fully opaque, and the getter
            ' then reports 100. With 40, Matrix33 scales every pixel's alpha to 40%. At 1 the
            ' matrix of an earlier value is cleared, so the pictures are drawn opaque again.
            Opa = CSng(value / 100)
            If Opa = 0 Then Opa = 1
            If Opa <> 1 Then
                CM.Matrix00 = 1
                CM.Matrix11 = 1
                CM.Matrix22 = 1
                CM.Matrix33 = Opa
                CM.Matrix44 = 1
                IA.SetColorMatrix(CM)
            Else
                IA.ClearColorMatrix()
            End If
            ' _Inz2(False) reallocates BackBMP only after a resize. The full redraw then passes
            ' the new IA to every picture.
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' ダブルクリックの有効/無効
    ''' </summary>
    Public Property _DoubleClickEnabled() As Boolean
        Get
            Return EnbDblClk
        End Get
        Set(ByVal value As Boolean)
            EnbDblClk = value
        End Set
    End Property

    ''' <summary>
    ''' マークのフォント
    ''' </summary>
    Public Property _MarkFont() As Font
        Get
            Return L_Mes.Font
        End Get
        Set(ByVal value As Font)
            ' L_Mes measures the mark boxes. Marks that are already set keep the box size measured
            ' with the earlier font, while their text is drawn with the new one.
            L_Mes.Font = value
            If L_Mes.Font Is Nothing Then L_Mes.Font = New Font("MS UI Gothic", 9)
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 複数選択
    ''' </summary>
    Public Property _MultiSelect() As Boolean
        Get
            Return MltSel
        End Get
        Set(ByVal value As Boolean)
            ' Read only by _Cell_Click and _ResetSelectedDts, so switching it affects the next
            ' click, not the current selection.
            MltSel = value
        End Set
    End Property

    ''' <summary>
    ''' 休日表記
    ''' </summary>
    Public Property _HolidayText() As Boolean
        Get
            Return HolTxt
        End Get
        Set(ByVal value As Boolean)
            ' Only a redraw is needed, because holiday colouring and names are decided while
            ' drawing.
            HolTxt = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 印刷キーの有効/無効
    ''' </summary>
    Public Property _PrintKeyEnabled() As Boolean
        Get
            Return EnbPrt
        End Get
        Set(ByVal value As Boolean)
            EnbPrt = value
        End Set
    End Property

    ''' <summary>
    ''' アクティブ日専用背景色の有効/無効
    ''' </summary>
    Public Property _EnableActiveDateBackColor() As Boolean
        Get
            Return EnbActDBCol
        End Get
        Set(ByVal value As Boolean)
            ' Read only while drawing, so a redraw without rebuilding the cells is enough.
            EnbActDBCol = value
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 今日専用背景色の有効/無効
    ''' </summary>
    Public Property _EnableTodayBackColor() As Boolean
        Get
            Return EnbTDBCol
        End Get
        Set(ByVal value As Boolean)
            EnbTDBCol = value
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 罫線あり
    ''' </summary>
    Public Property _GridEnabled() As Boolean
        Get
            Return UseGrid
        End Get
        Set(ByVal value As Boolean)
            ' Setting any of the three grid properties clears the other two, so assigning False to
            ' any of them leaves no lines at all. Only ForeBMP is rebuilt, and cell content stays.
            UseGrid = value
            UseVLine = False
            UseHLine = False
            _MakeForeImg()
        End Set
    End Property

    ''' <summary>
    ''' 縦罫線のみ
    ''' </summary>
    Public Property _VerticalLineOnly() As Boolean
        Get
            Return UseVLine
        End Get
        Set(ByVal value As Boolean)
            UseVLine = value
            UseHLine = False
            UseGrid = False
            _MakeForeImg()
        End Set
    End Property

    ''' <summary>
    ''' 横罫線のみ
    ''' </summary>
    Public Property _HorizontalLineOnly() As Boolean
        Get
            Return UseHLine
        End Get
        Set(ByVal value As Boolean)
            UseHLine = value
            UseVLine = False
            UseGrid = False
            _MakeForeImg()
        End Set
    End Property

    ''' <summary>
    ''' 背景画像をコントロールの大きさにあわせる
    ''' </summary>
    Public Property _BackImageOuterFit() As Boolean
        Get
            Return BakFit
        End Get
        Set(ByVal value As Boolean)
            ' _Inz2(True) reallocates BackBMP even at an unchanged size. The refit then applies
            ' the new mode before the redraw.
            BakFit = value
            _Inz2(True)
            _MakeResizeBackBMP()
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' セル画像をセルの大きさにあわせる
    ''' </summary>
    Public Property _CellImageOuterFit() As Boolean
        Get
            Return CellFit
        End Get
        Set(ByVal value As Boolean)
            ' Only the cells listed in ListImgCell are refitted from their full-size Cell_ForeImg,
            ' and each changed copy of the structure is written back.
            CellFit = value
            _Inz2(False)
            ' DctCell.Item throws for a key that is not in DctCell. _Clear empties both
            ' collections together, and _SetForeImage lists only keys taken from RvsDctCell.
            For Each tmpKey As Integer In ListImgCell
                Dim tmpCel As CellStsStrct = DctCell.Item(tmpKey)
                If tmpCel.Cell_ForeImg IsNot Nothing Then
                    tmpCel.Cell_RszForeImg = _MakeResizeForeBMP(tmpKey, tmpCel.Cell_ForeImg)
                    DctCell.Item(tmpKey) = tmpCel
                End If
            Next
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' セル画像の上に背景色を重ねる
    ''' </summary>
    Public Property _CellImageOverColor() As Boolean
        Get
            Return ImgOvrCol
        End Get
        Set(ByVal value As Boolean)
            ImgOvrCol = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 画像のドロップを許可する
    ''' </summary>
    Public Property _AllowImageDrop() As Boolean
        Get
            Return Ttl.AllowDrop
        End Get
        Set(ByVal value As Boolean)
            ' Drops on Ttl set the background picture, and drops on PB set a cell picture. The
            ' getter reports Ttl only, and Me_Load turns dropping on PB on regardless of this
            ' value.
            Ttl.AllowDrop = value
            PB.AllowDrop = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 表示年月(yyyyMM)
    ''' </summary>
    Public Property _YM() As Integer
        Get
            Return WorkYM
        End Get
        Set(ByVal value As Integer)
            WorkYM = value
            ' 0 stands for the current month, as when Me_Load runs and no month was set.
            If WorkYM = 0 Then WorkYM = Today.Year * 100 + Today.Month
            ' VB's / yields a Double and Int floors it, so everything above the last two digits
            ' becomes the year and the last two digits the month. No range check is made: a month
            ' outside 1 to 12 makes DateValue in _ChgMonth throw, which leaves the cells cleared.
            WorkYear = CInt(Int(WorkYM / 100))
            WorkMonth = WorkYM Mod 100
            ' Rebuilds the cells and title and resets the active date to the 1st. _MonthChanged is
            ' not raised here.
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 表示年
    ''' </summary>
    Public ReadOnly Property _Year() As Integer
        Get
            Return WorkYear
        End Get
    End Property

    ''' <summary>
    ''' 表示月
    ''' </summary>
    Public ReadOnly Property _Month() As Integer
        Get
            Return WorkMonth
        End Get
    End Property

    ''' <summary>
    ''' アクティブな日付
    ''' </summary>
    Public Property _ActiveDate() As DateTime
        Get
            Return ActDt
        End Get
        Set(ByVal value As DateTime)
            ForceSetAct = True
            ' PrvDt takes the old active date so that _ChgActD can remove its bold.
            PrvDt = ActDt
            ActDt = value.Date
            ' For a date that is not on the grid, ActDt still changes, but no style change or
            ' redraw happens.
            If RvsDctCell.Count > 0 AndAlso RvsDctCell.ContainsKey(ActDt) Then
                _ChgActD()
                Dim Ky As Integer = RvsDctCell(ActDt)
                If Ky > -1 Then
                    _Inz2(False)
                    ' The full redraw also repaints the old active cell in its normal colours.
                    _MakeBackImg(False, ActDt)
                End If
            End If
            ForceSetAct = False
        End Set
    End Property

    ''' <summary>
    ''' 非アクティブな日付
    ''' </summary>
    Public Property _NonActiveDate() As DateTime
        Get
            Return NActDt
        End Get
        Set(ByVal value As DateTime)
            ForceResetAct = True
            ' The cell loses its bold, and while the date is both NActDt and ActDt, _MakeBackImg
            ' draws it without the active look: a calendar that handed the active date over to
            ' another of the grid shows it no longer. _ChgActD ends that with a new active date.
            NActDt = value.Date
            If RvsDctCell.Count > 0 AndAlso RvsDctCell.ContainsKey(NActDt) Then
                Dim Ky As Integer = RvsDctCell(NActDt)
                If Ky > -1 Then
                    Dim Cel As CellStsStrct = DctCell(Ky)
                    Cel.Cell_Style = FontStyle.Regular
                    DctCell(Ky) = Cel
                    _MakeBackImg(False, NActDt)
                End If
            End If
            ForceResetAct = False
        End Set
    End Property

    ''' <summary>
    ''' 表示中の最少日
    ''' </summary>
    Public ReadOnly Property _MinDate() As DateTime
        Get
            ' _ChgMonth sets this from cell index 0, and MaxDt from index 41 (key 56), so the
            ' range always spans exactly 42 days.
            Return MinDt
        End Get
    End Property

    ''' <summary>
    ''' 表示中の最大日
    ''' </summary>
    Public ReadOnly Property _MaxDate() As DateTime
        Get
            Return MaxDt
        End Get
    End Property

    ''' <summary>
    ''' タイトルのフォント
    ''' </summary>
    Public Property _TitleFont() As Font
        Get
            Return Ttl.Font
        End Get
        Set(ByVal value As Font)
            Ttl.Font = value
            If Ttl.Font Is Nothing Then Ttl.Font = New Font("MS UI Gothic", 9)
            ' The title is its font height plus 4, and each button 80% of that: a font height of
            ' 12 gives a title of 16 and buttons of CInt(12.8) = 13.
            Ttl.Height = Ttl.Font.Height + 4
            B_Prv.Height = CInt(Ttl.Height * 0.8)
            B_Nxt.Height = CInt(Ttl.Height * 0.8)
        End Set
    End Property

    ''' <summary>
    ''' タイトルの背景色
    ''' </summary>
    Public Property _TitleBackColor() As Color
        Get
            Return Ttl.BackColor
        End Get
        Set(ByVal value As Color)
            Ttl.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' タイトルの文字色
    ''' </summary>
    Public Property _TitleForeColor() As Color
        Get
            Return Ttl.ForeColor
        End Get
        Set(ByVal value As Color)
            Ttl.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' ヘッダのフォント
    ''' </summary>
    Public Property _HeaderFont() As Font
        Get
            Return HdrFnt
        End Get
        Set(ByVal value As Font)
            HdrFnt = value
            If HdrFnt Is Nothing Then HdrFnt = New Font("MS UI Gothic", 9)
            ' HdrH moves the top of every row, so the foreground labels and lines and the
            ' background header band and cells are all redrawn with it.
            HdrH = HdrFnt.Height + 4
            _Inz2(False)
            _MakeForeImg()
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' ヘッダの背景色
    ''' </summary>
    Public Property _HeaderBackColor() As Color
        Get
            Return HdrBCol
        End Get
        Set(ByVal value As Color)
            ' The header band is painted into BackBMP, so a background redraw is needed here; the
            ' label colour lives in ForeBMP only.
            HdrBCol = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' ヘッダの文字色
    ''' </summary>
    Public Property _HeaderForeColor() As Color
        Get
            Return HdrFCol
        End Get
        Set(ByVal value As Color)
            ' The labels are part of ForeBMP, so only the foreground is rebuilt.
            HdrFCol = value
            _MakeForeImg()
        End Set
    End Property

    ''' <summary>
    ''' 曜日を日本語で表記
    ''' </summary>
    Public Property _JHeader() As Boolean
        Get
            Return JpHdr
        End Get
        Set(ByVal value As Boolean)
            ' The labels switch between kanji and English in ForeBMP.
            JpHdr = value
            _MakeForeImg()
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 日曜開始
    ''' </summary>
    Public Property _SundayStart() As Boolean
        Get
            Return SunDStr
        End Get
        Set(ByVal value As Boolean)
            ' Changes Offset, so the cells are rebuilt, which drops per-date content, before both
            ' images are redrawn in the new column order.
            SunDStr = value
            _ChgMonth()
            _MakeForeImg()
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 日付のフォント
    ''' </summary>
    Public Property _DateFont() As Font
        Get
            Return DayFnt
        End Get
        Set(ByVal value As Font)
            DayFnt = value
            If DayFnt Is Nothing Then DayFnt = New Font("MS UI Gothic", 9)
            L_Mes2.Font = DayFnt
            ' DayH is the font height plus 4; text and holiday names start that far below each
            ' cell's top.
            DayH = DayFnt.Height + 4
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 平日の文字色
    ''' </summary>
    Public Property _DateForeColor() As Color
        Get
            Return DtFCol
        End Get
        Set(ByVal value As Color)
            ' Day colours are baked into the cells, so this setter and the other colour setters
            ' that call _ChgMonth rebuild the whole grid. Texts, marks, pictures, per-date colours
            ' and holiday flags are dropped, and the active date returns to the 1st of the month.
            DtFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' アクティブ日の文字色
    ''' </summary>
    Public Property _ActiveDateColor() As Color
        Get
            Return ActDCol
        End Get
        Set(ByVal value As Color)
            ' ActDCol is read only at draw time, yet this setter rebuilds the grid as well.
            ActDCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' アクティブ日の背景色
    ''' </summary>
    Public Property _ActiveDateBackColor() As Color
        Get
            Return ActDBCol
        End Get
        Set(ByVal value As Color)
            ' Read at draw time like ActDCol; the rebuild likewise discards per-date content.
            ActDBCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 今日の背景色
    ''' </summary>
    Public Property _TodayBackColor() As Color
        Get
            Return TDBCol
        End Get
        Set(ByVal value As Color)
            ' TDBCol is both baked into today's fill and compared at draw time, so the two have to
            ' change together, which the rebuild provides.
            TDBCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 有効日付背景色
    ''' </summary>
    Public Property _ValidDateBackColor() As Color
        Get
            Return VldBCol
        End Get
        Set(ByVal value As Color)
            ' Baked into every current-month cell except today's.
            VldBCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 無効日付背景色
    ''' </summary>
    Public Property _InvalidDateBackColor() As Color
        Get
            Return InvBCol
        End Get
        Set(ByVal value As Color)
            ' Baked into every new cell, so the rebuild applies it to all neighbour-month cells.
            InvBCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 土曜日の文字色
    ''' </summary>
    Public Property _SaturdayForeColor() As Color
        Get
            Return SatFCol
        End Get
        Set(ByVal value As Color)
            ' Baked into current-month Saturdays.
            SatFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 日曜日の文字色
    ''' </summary>
    Public Property _SundayForeColor() As Color
        Get
            Return SunFCol
        End Get
        Set(ByVal value As Color)
            ' Baked into current-month Sundays; holidays and holiday names also read it at draw
            ' time.
            SunFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 無効日付の文字色
    ''' </summary>
    Public Property _InvalidDateForeColor() As Color
        Get
            Return InvDtFCol
        End Get
        Set(ByVal value As Color)
            ' Starting day colour of new cells; only neighbour-month weekdays keep it.
            InvDtFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 無効土曜日の文字色
    ''' </summary>
    Public Property _InvalidSaturdayForeColor() As Color
        Get
            Return InvSatFCol
        End Get
        Set(ByVal value As Color)
            ' Baked into neighbour-month Saturdays.
            InvSatFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 無効日曜日の文字色
    ''' </summary>
    Public Property _InvalidSundayForeColor() As Color
        Get
            Return InvSunFCol
        End Get
        Set(ByVal value As Color)
            ' Baked into neighbour-month Sundays.
            InvSunFCol = value
            _ChgMonth()
        End Set
    End Property

    ''' <summary>
    ''' 日付の影付き
    ''' </summary>
    Public Property _DateShadowEnabled() As Boolean
        Get
            Return UseShdw
        End Get
        Set(ByVal value As Boolean)
            ' Read at draw time: the day number is first drawn ShdwWid pixels to the right and
            ' down in ShdwCol, then drawn again in its real colour.
            UseShdw = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 影の色
    ''' </summary>
    Public Property _DateShadowColor() As Color
        Get
            Return ShdwCol
        End Get
        Set(ByVal value As Color)
            ShdwCol = value
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 日付記事のフォント
    ''' </summary>
    Public Property _TextFont() As Font
        Get
            Return TxtFnt
        End Get
        Set(ByVal value As Font)
            ' Shared by holiday names and cell text.
            TxtFnt = value
            If TxtFnt Is Nothing Then TxtFnt = New Font("MS UI Gothic", 9)
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

    ''' <summary>
    ''' 日付記事の配置
    ''' </summary>
    Public Property _TextAlign() As ContentAlignment
        Get
            Return TxtAli
        End Get
        Set(ByVal value As ContentAlignment)
            TxtAli = value
            ' The vertical part of the alignment goes to LineAlignment and the horizontal part to
            ' Alignment. Top and Left map to Near, Middle and Center to Center, and Bottom and
            ' Right to Far. Holiday names do not use it.
            Select Case TxtAli
                Case ContentAlignment.BottomCenter
                    SF2.LineAlignment = StringAlignment.Far
                    SF2.Alignment = StringAlignment.Center
                Case ContentAlignment.BottomLeft
                    SF2.LineAlignment = StringAlignment.Far
                    SF2.Alignment = StringAlignment.Near
                Case ContentAlignment.BottomRight
                    SF2.LineAlignment = StringAlignment.Far
                    SF2.Alignment = StringAlignment.Far
                Case ContentAlignment.MiddleCenter
                    SF2.LineAlignment = StringAlignment.Center
                    SF2.Alignment = StringAlignment.Center
                Case ContentAlignment.MiddleLeft
                    SF2.LineAlignment = StringAlignment.Center
                    SF2.Alignment = StringAlignment.Near
                Case ContentAlignment.MiddleRight
                    SF2.LineAlignment = StringAlignment.Center
                    SF2.Alignment = StringAlignment.Far
                Case ContentAlignment.TopCenter
                    SF2.LineAlignment = StringAlignment.Near
                    SF2.Alignment = StringAlignment.Center
                Case ContentAlignment.TopLeft
                    SF2.LineAlignment = StringAlignment.Near
                    SF2.Alignment = StringAlignment.Near
                Case ContentAlignment.TopRight
                    SF2.LineAlignment = StringAlignment.Near
                    SF2.Alignment = StringAlignment.Far
            End Select
            _Inz2(False)
            _MakeBackImg(True, ActDt)
        End Set
    End Property

#End Region

#Region " 内部処理 "

    ''' <summary>
    ''' 月の変更(セル情報の再設定)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _ChgMonth()
        Dim EraIdx As Integer
        Dim Idx As Integer
        Dim Row As Integer
        Dim Col As Integer
        Dim Ky As Integer
        Dim LastDay As Integer
        Dim EraNames() As String
        Dim WrkDt As DateTime
        Dim Cel As CellStsStrct

        Try
            ' Indexed by JapaneseCalendar.GetEra − 1, since .NET numbers the eras from 1 in this
            ' order.
            EraNames = New String() {"明治", "大正", "昭和", "平成", "令和"}
            ' Starting from empty dictionaries drops everything set per date. It is also required
            ' because RvsDctCell.Add below throws on a date that is already present.
            _Clear()
            ' While Me_Load holds YetInz, only the clearing happens; Me_Load's own later call to
            ' _ChgMonth builds the grid.
            If YetInz Then Return

            ' Recomputes the cell sizes and reallocates BackBMP even when the size is unchanged.
            _Inz2(True)
            ' WorkYM stays 0 until _YM is first assigned, which is the case for every setter the
            ' constructor runs.
            If WorkYM = 0 OrElse Ttl Is Nothing Then Return

            Me.SuspendLayout()

            'タイトルの表記
            If Wareki Then
                WrkDt = DateValue(WorkYear.ToString & "/" & WorkMonth.ToString & "/1")
                ' From this cut-off date the title is computed directly, with year WorkYear −
                ' 2018. PadLeft(2) pads one-digit numbers with a space, so WorkYear 2025 and month
                ' 3 give 令和 7年 3月.
                If WrkDt >= DateValue("2019/05/01") Then
                    Ttl.Text = "令和" & (WorkYear - 2018).ToString.PadLeft(2) & "年" & WorkMonth.ToString.PadLeft(2) & "月"
                Else
                    EraIdx = JCal.GetEra(WrkDt)
                    ' An era number outside the name list leaves the title as it was.
                    If EraIdx >= 1 AndAlso EraIdx <= EraNames.Length Then
                        Ttl.Text = EraNames(EraIdx - 1) & JCal.GetYear(WrkDt).ToString & "年" & WorkMonth.ToString.PadLeft(2) & "月"
                    End If
                End If
            Else
                ' Western form: the year, then the month padded to two places; month 3 gives  3月.
                Ttl.Text = WorkYear.ToString & "年" & WorkMonth.ToString.PadLeft(2) & "月"
            End If

            BaseDt = DateValue(WorkYear.ToString & "/" & WorkMonth.ToString & "/1")
            ' A rebuild always makes the 1st of the month the active date, drawn in ActDCol. Its
            ' style stays regular, because _ChgActD is not called here.
            ActDt = BaseDt
            PrvDt = BaseDt

            '開始曜日オフセット
            If SunDStr Then
                Offset = BaseDt.DayOfWeek
            Else
                Offset = BaseDt.DayOfWeek - 1
                If Offset < 0 Then Offset = 6
            End If

            ' The day before the 1st of the next month, so a value from 28 to 31.
            LastDay = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, BaseDt)).Day

            ' 42 cells, six weeks, cover any month: at most 6 leading cells plus 31 days is 37.
            ' The key Row*10+Col lets callers recover the row with \ 10 and the column with Mod
            ' 10. Idx 23 gives row 3, column 2, key 32, and the keys run 0–6, 10–16 and so on up
            ' to 50–56.
            For Idx = 0 To 41
                ' Here / yields a Double and Int floors it, which gives the same result as \.
                Row = CInt(Int(Idx / 7))
                Col = Idx Mod 7
                Ky = Row * 10 + Col

                ' New cells start with neighbour-month defaults and with blue mark fills and white
                ' mark text. Current-month days then overwrite the fill and the day colour.
                If DctCell.ContainsKey(Ky) Then
                    Cel = DctCell(Ky)
                Else
                    Cel = New CellStsStrct
                    Cel.Cell_Style = BaseStyle
                    Cel.Cell_BackColor = InvBCol
                    Cel.Cell_Day_ForeColor = InvDtFCol
                    Cel.Cell_Text_ForeColor = Color.Black
                    Cel.Cell_LeftMrkBCol = Color.Blue
                    Cel.Cell_LeftMrkFCol = Color.White
                    Cel.Cell_RightMrkBCol = Color.Blue
                    Cel.Cell_RightMrkFCol = Color.White
                End If

                ' Leading cells count back from the 1st. With Offset 3, Idx 0 is three days before
                ' the 1st and Idx 2 is the day before it. Their weekdays keep InvDtFCol.
                If Idx < Offset Then
                    '前月
                    WrkDt = DateAdd(DateInterval.Day, (Offset - Idx) * -1, BaseDt)
                    Cel.Cell_Date = WrkDt
                    If WrkDt.DayOfWeek = DayOfWeek.Sunday Then
                        Cel.Cell_Day_ForeColor = InvSunFCol
                    ElseIf WrkDt.DayOfWeek = DayOfWeek.Saturday Then
                        Cel.Cell_Day_ForeColor = InvSatFCol
                    End If
                ElseIf Idx < LastDay + Offset Then
                    '当月
                    WrkDt = DateAdd(DateInterval.Day, Idx - Offset, BaseDt)
                    Cel.Cell_Date = WrkDt
                    ' Today's cell gets TDBCol baked in; _MakeBackImg swaps it back to VldBCol
                    ' while EnbTDBCol is off.
                    If WrkDt = Today Then
                        Cel.Cell_BackColor = TDBCol
                    Else
                        Cel.Cell_BackColor = VldBCol
                    End If
                    If WrkDt.DayOfWeek = DayOfWeek.Sunday Then
                        Cel.Cell_Day_ForeColor = SunFCol
                    ElseIf WrkDt.DayOfWeek = DayOfWeek.Saturday Then
                        Cel.Cell_Day_ForeColor = SatFCol
                    Else
                        Cel.Cell_Day_ForeColor = DtFCol
                    End If
                Else
                    '翌月
                    WrkDt = DateAdd(DateInterval.Day, Idx - Offset, BaseDt)
                    ' Trailing cells continue the same count past LastDay. With Offset 3 and
                    ' LastDay 30, Idx 33 is BaseDt + 30 days, which is the 1st of the next month.
                    Cel.Cell_Date = WrkDt
                    If WrkDt.DayOfWeek = DayOfWeek.Sunday Then
                        Cel.Cell_Day_ForeColor = InvSunFCol
                    ElseIf WrkDt.DayOfWeek = DayOfWeek.Saturday Then
                        Cel.Cell_Day_ForeColor = InvSatFCol
                    End If
                End If

                If Idx = 0 Then MinDt = WrkDt
                If Idx = 41 Then MaxDt = WrkDt

                If DctCell.ContainsKey(Ky) Then
                    ' RvsDctCell gets an entry only with a new key. 42 consecutive days never
                    ' repeat a date, so Add does not collide once the dictionaries have been
                    ' cleared.
                    DctCell(Ky) = Cel
                Else
                    DctCell.Add(Ky, Cel)
                    RvsDctCell.Add(WrkDt, Ky)
                End If
            Next

            ' Full redraw, which also ends in PB.Invalidate.
            _MakeBackImg(True, ActDt)
            Me.ResumeLayout()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' アクティブ日付属性の変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _ChgActD()
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ' The new active date shows as active again, also where _NonActiveDate named it.
            NActDt = Nothing
            ' PrvDt's cell, if it is still on the grid, goes back to regular style; a PrvDt from
            ' another month is simply not found.
            If RvsDctCell.ContainsKey(PrvDt) Then
                Ky = RvsDctCell(PrvDt)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_Style = FontStyle.Regular
                    DctCell(Ky) = Cel
                End If
            End If

            ' Only styles change here and nothing is redrawn; a caller that wants the change shown
            ' calls _MakeBackImg afterwards.
            If RvsDctCell.ContainsKey(ActDt) Then
                Ky = RvsDctCell(ActDt)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_Style = FontStyle.Bold
                    DctCell(Ky) = Cel
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' クリック位置のセル位置を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _GetCellPos() As Point
        Dim CX As Integer
        Dim CY As Integer

        Try
            ' Uses the point saved by _PB_MouseDown or _Cell_DragDrop, because Click and
            ' DoubleClick carry no position. With CellW 21, CellH 19 and HdrH 16, the point (45,
            ' 60) gives column 2, row 2, key 22. A point in the header gives row −1, whose key
            ' does not exist, so the caller's DctCell lookup throws. Flooring puts a boundary
            ' pixel in the cell below or to the right, while _GetDate and _PB_MouseMove put it in
            ' the cell above or to the left. The strip right of the sixth column or below the fifth
            ' row, wider than a cell from rounding, belongs to the last column or row.
            CX = Math.Min(CInt(Int(MCX / CellW)), 6)
            CY = Math.Min(CInt(Int((MCY - HdrH) / CellH)), 5)
            Return New Point(CX, CY)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        ' Nothing is Point (0, 0), so a failed computation maps to key 0, the first cell.
        Return Nothing
    End Function

    ''' <summary>
    ''' 前景イメージ(罫線と曜日)の作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub _MakeForeImg()
        Dim g As Graphics

        Try
            ' Before Load has built a month, or while PB has no area, there is nothing to lay out,
            ' and the previous ForeBMP, if any, stays.
            If YetInz OrElse WorkYM = 0 OrElse PBW = 0 OrElse PBH = 0 Then Return

            ' The old bitmap is disposed first, because each call creates a new one.
            If ForeBMP IsNot Nothing Then ForeBMP.Dispose()
            ForeBMP = New Bitmap(PBW, PBH)

            g = Graphics.FromImage(ForeBMP)
            Try
                ' The foreground is white with black lines and dark text because _PB_Paint lays it
                ' over the background with white as its colour key. White leaves the background
                ' pixel unchanged and the lines and text show over it.
                g.FillRectangle(Brushes.White, New Rectangle(0, 0, PBW, PBH))

                '縦罫線
                If UseGrid OrElse UseVLine Then
                    ' Six inner lines at CellW, 2·CellW and so on up to 6·CellW. With CellW 21
                    ' they fall at 21, 42, 63, 84, 105 and 126; no outer border is drawn.
                    g.DrawLine(Pens.Black, CellW, 0, CellW, PBH)
                    g.DrawLine(Pens.Black, CellW * 2, 0, CellW * 2, PBH)
                    g.DrawLine(Pens.Black, CellW * 3, 0, CellW * 3, PBH)
                    g.DrawLine(Pens.Black, CellW * 4, 0, CellW * 4, PBH)
                    g.DrawLine(Pens.Black, CellW * 5, 0, CellW * 5, PBH)
                    g.DrawLine(Pens.Black, CellW * 6, 0, CellW * 6, PBH)
                End If

                '横罫線
                If UseGrid OrElse UseHLine Then
                    ' Lines at HdrH + k·CellH for k from 0 to 5; the first one separates the
                    ' header from row 0.
                    g.DrawLine(Pens.Black, 0, HdrH, PBW, HdrH)
                    g.DrawLine(Pens.Black, 0, CellH + HdrH, PBW, CellH + HdrH)
                    g.DrawLine(Pens.Black, 0, CellH * 2 + HdrH, PBW, CellH * 2 + HdrH)
                    g.DrawLine(Pens.Black, 0, CellH * 3 + HdrH, PBW, CellH * 3 + HdrH)
                    g.DrawLine(Pens.Black, 0, CellH * 4 + HdrH, PBW, CellH * 4 + HdrH)
                    g.DrawLine(Pens.Black, 0, CellH * 5 + HdrH, PBW, CellH * 5 + HdrH)
                End If

                '曜日
                If JpHdr Then
                    ' The column order must match Offset in _ChgMonth. Sunday is always red and
                    ' Saturday blue, whatever SunFCol and SatFCol hold.
                    If SunDStr Then
                        g.DrawString("日", HdrFnt, Brushes.Red, New Rectangle(0, 0, CellW, HdrH), SF)
                        g.DrawString("月", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW, 0, CellW, HdrH), SF)
                        g.DrawString("火", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 2, 0, CellW, HdrH), SF)
                        g.DrawString("水", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 3, 0, CellW, HdrH), SF)
                        g.DrawString("木", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 4, 0, CellW, HdrH), SF)
                        g.DrawString("金", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 5, 0, CellW, HdrH), SF)
                        g.DrawString("土", HdrFnt, Brushes.Blue, New Rectangle(CellW * 6, 0, CellW, HdrH), SF)
                    Else
                        g.DrawString("月", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(0, 0, CellW, HdrH), SF)
                        g.DrawString("火", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW, 0, CellW, HdrH), SF)
                        g.DrawString("水", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 2, 0, CellW, HdrH), SF)
                        g.DrawString("木", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 3, 0, CellW, HdrH), SF)
                        g.DrawString("金", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 4, 0, CellW, HdrH), SF)
                        g.DrawString("土", HdrFnt, Brushes.Blue, New Rectangle(CellW * 5, 0, CellW, HdrH), SF)
                        g.DrawString("日", HdrFnt, Brushes.Red, New Rectangle(CellW * 6, 0, CellW, HdrH), SF)
                    End If
                Else
                    If SunDStr Then
                        g.DrawString("Sun", HdrFnt, Brushes.Red, New Rectangle(0, 0, CellW, HdrH), SF)
                        g.DrawString("Mon", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW, 0, CellW, HdrH), SF)
                        g.DrawString("Tue", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 2, 0, CellW, HdrH), SF)
                        g.DrawString("Wed", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 3, 0, CellW, HdrH), SF)
                        g.DrawString("Thu", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 4, 0, CellW, HdrH), SF)
                        g.DrawString("Fri", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 5, 0, CellW, HdrH), SF)
                        g.DrawString("Sat", HdrFnt, Brushes.Blue, New Rectangle(CellW * 6, 0, CellW, HdrH), SF)
                    Else
                        g.DrawString("Mon", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(0, 0, CellW, HdrH), SF)
                        g.DrawString("Tue", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW, 0, CellW, HdrH), SF)
                        g.DrawString("Wed", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 2, 0, CellW, HdrH), SF)
                        g.DrawString("Thu", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 3, 0, CellW, HdrH), SF)
                        g.DrawString("Fri", HdrFnt, New SolidBrush(HdrFCol), New Rectangle(CellW * 4, 0, CellW, HdrH), SF)
                        g.DrawString("Sat", HdrFnt, Brushes.Blue, New Rectangle(CellW * 5, 0, CellW, HdrH), SF)
                        g.DrawString("Sun", HdrFnt, Brushes.Red, New Rectangle(CellW * 6, 0, CellW, HdrH), SF)
                    End If
                End If
            Finally
                If g IsNot Nothing Then g.Dispose()
            End Try

            ' Only invalidates; PB's Paint handler composites the two bitmaps.
            PB.Invalidate()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 背景イメージ(セルの内容)の作成
    ''' </summary>
    ''' <param name="AllCell">Trueの場合、全セルを描画する</param>
    ''' <param name="Dt">描画が必要な日付</param>
    ''' <remarks></remarks>
    Private Sub _MakeBackImg(ByVal AllCell As Boolean, ByVal Dt As DateTime)
        Dim g As Graphics
        Dim Cel As CellStsStrct
        Dim Rct As Rectangle
        Dim DayRct As Rectangle
        Dim BCol As Color
        Dim FCol As Color
        Dim Act As Boolean
        Dim Hol As Boolean

        Try
            ' Before _Inz2 has allocated BackBMP, or while _ChgMonth has not built the cells, there
            ' is nothing to draw on or with.
            If BackBMP Is Nothing OrElse DctCell.Count = 0 Then Return

            g = Graphics.FromImage(BackBMP)
            Try
                ' The header band is filled first; the labels drawn over it come from ForeBMP at
                ' paint time.
                g.FillRectangle(New SolidBrush(HdrBCol), New Rectangle(0, 0, PBW, HdrH))

                ' Every cell is drawn, with False too: the per-date setters move ActDt without
                ' PrvDt, so the cell that lost the active look is not known here.
                For Each Ky As Integer In DctCell.Keys
                    ' A copy of the cell; nothing is written back during drawing.
                    Cel = DctCell(Ky)
                    ' The same rectangle as _GetBounds: the last column and the bottom row take
                    ' the remainder.
                    Rct = New Rectangle((Ky Mod 10) * CellW, (Ky \ 10) * CellH + HdrH, _
                                        If(Ky Mod 10 = 6, PBW - CellW * 6, CellW), If(Ky \ 10 = 5, PBH - CellH * 5 - HdrH, CellH))
                    ' The top band of the cell, DayH high, that holds the day number.
                    DayRct = New Rectangle(Rct.X, Rct.Y, Rct.Width, DayH)
                    Act = (Cel.Cell_Date = ActDt AndAlso ActDt <> NActDt)

                    '背景色
                    BCol = Cel.Cell_BackColor
                    ' Only the baked TDBCol on today's date is replaced; a fill set through
                    ' _SetBackColor that differs from TDBCol stays.
                    If Not EnbTDBCol AndAlso Cel.Cell_Date = Today AndAlso BCol = TDBCol Then BCol = VldBCol
                    ' With EnbActDBCol on, the active date and every date found in SelDts share
                    ' ActDBCol, which overrides any baked or per-date fill.
                    If EnbActDBCol AndAlso (Act OrElse (SelDts IsNot Nothing AndAlso Array.IndexOf(SelDts, Cel.Cell_Date) > -1)) Then BCol = ActDBCol
                    ' The fill goes down first, so it shows through pictures drawn at less than
                    ' full opacity.
                    g.FillRectangle(New SolidBrush(BCol), Rct)

                    '画像(透過率はIAで適用)
                    If UseBackImg AndAlso RszBackBMP IsNot Nothing Then
                        ' The source and destination rectangles are the same, so each cell shows
                        ' exactly the part of the PB-sized picture that lies beneath it.
                        g.DrawImage(RszBackBMP, Rct, Rct.X, Rct.Y, Rct.Width, Rct.Height, GraphicsUnit.Pixel, IA)
                    End If
                    If Cel.Cell_ForeImg IsNot Nothing Then
                        ' Drawn from the cell's top-left corner at the resized picture's own size.
                        g.DrawImage(Cel.Cell_RszForeImg, New Rectangle(Rct.X, Rct.Y, Cel.Cell_RszForeImg.Width, Cel.Cell_RszForeImg.Height), _
                                    0, 0, Cel.Cell_RszForeImg.Width, Cel.Cell_RszForeImg.Height, GraphicsUnit.Pixel, IA)
                    End If
                    ' The fill colour is laid again, half transparent, so that it stays visible on
                    ' a picture.
                    If ImgOvrCol AndAlso ((UseBackImg AndAlso RszBackBMP IsNot Nothing) OrElse Cel.Cell_ForeImg IsNot Nothing) Then
                        g.FillRectangle(New SolidBrush(Color.FromArgb(128, BCol)), Rct)
                    End If

                    '日付
                    If Not Cel.Cell_Day_BackColor.IsEmpty Then g.FillRectangle(New SolidBrush(Cel.Cell_Day_BackColor), DayRct)
                    ' Holidays of the shown month, from Holiday.txt or _SetDateHoliday, take the
                    ' Sunday colour while HolTxt is on.
                    Hol = HolTxt AndAlso Cel.Cell_Date.Month = WorkMonth AndAlso (Cel.Cell_Holiday OrElse HoliD.ContainsKey(Cel.Cell_Date))
                    ' Colour precedence: the active colour first, then the holiday colour, then
                    ' the cell's own day colour.
                    If Act Then
                        FCol = ActDCol
                    ElseIf Hol Then
                        FCol = SunFCol
                    Else
                        FCol = Cel.Cell_Day_ForeColor
                    End If
                    ' Creates one Font per cell with that cell's style, which is Bold for the
                    ' active date; Using disposes it after the two DrawString calls.
                    Using Fnt As New Font(DayFnt, Cel.Cell_Style)
                        If UseShdw Then
                            g.DrawString(Cel.Cell_Date.Day.ToString, Fnt, New SolidBrush(ShdwCol), New Rectangle(DayRct.X + ShdwWid, DayRct.Y + ShdwWid, DayRct.Width, DayRct.Height), SF)
                        End If
                        g.DrawString(Cel.Cell_Date.Day.ToString, Fnt, New SolidBrush(FCol), DayRct, SF)
                    End Using

                    'マーク(L_Mesで計測したフォントで描画)
                    If Cel.Cell_LeftMrkStr <> "" Then
                        ' The box sits at the top-left corner, overlapping the day band, with the
                        ' size measured when the mark was set.
                        Dim MrkRct As New Rectangle(Rct.X, Rct.Y, Cel.Cell_LeftMrkW, Cel.Cell_LeftMrkH)
                        g.FillRectangle(New SolidBrush(Cel.Cell_LeftMrkBCol), MrkRct)
                        g.DrawString(Cel.Cell_LeftMrkStr, L_Mes.Font, New SolidBrush(Cel.Cell_LeftMrkFCol), MrkRct, SF)
                    End If
                    If Cel.Cell_RightMrkStr <> "" Then
                        ' Right-aligned: the box starts at the cell's right edge minus its
                        ' measured width.
                        Dim MrkRct As New Rectangle(Rct.Right - Cel.Cell_RightMrkW, Rct.Y, Cel.Cell_RightMrkW, Cel.Cell_RightMrkH)
                        g.FillRectangle(New SolidBrush(Cel.Cell_RightMrkBCol), MrkRct)
                        g.DrawString(Cel.Cell_RightMrkStr, L_Mes.Font, New SolidBrush(Cel.Cell_RightMrkFCol), MrkRct, SF)
                    End If

                    '休日名と日付記事(日付の下)
                    Dim TxtRct As New Rectangle(Rct.X, Rct.Y + DayH, Rct.Width, Rct.Height - DayH)
                    ' Holiday names come only from HoliD. The name is drawn at the top-left of the
                    ' text area without a format, while cell text goes into the same area with
                    ' SF2, so the two can overlap.
                    If Hol AndAlso HoliD.ContainsKey(Cel.Cell_Date) Then
                        g.DrawString(HoliD(Cel.Cell_Date), TxtFnt, New SolidBrush(SunFCol), TxtRct)
                    End If
                    If Cel.Cell_Text <> "" Then
                        g.DrawString(Cel.Cell_Text, TxtFnt, New SolidBrush(Cel.Cell_Text_ForeColor), TxtRct, SF2)
                    End If
                Next
            Finally
                If g IsNot Nothing Then g.Dispose()
            End Try

            ' Invalidating makes the next Paint show the new BackBMP.
            PB.Invalidate()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Inz()
        Try
            ' Default fonts. The constructor assigns none, so these stay in use until a font
            ' setter replaces them.
            HdrFnt = New Font("MS UI Gothic", 9)
            DayFnt = New Font("MS UI Gothic", 12)
            TxtFnt = New Font("MS UI Gothic", 9)
            MrkFnt = New Font("MS UI Gothic", 9)
            HdrBCol = Color.LightGray
            HdrFCol = Color.Black
            ActDBCol = Color.Red
            ActDCol = Color.OrangeRed
            TDBCol = Color.Pink
            TxtAli = BaseAli

            ' A font height of 12 gives an HdrH of 16, leaving about two pixels above and below
            ' the centred labels.
            HdrH = HdrFnt.Height + 4
            DayH = DayFnt.Height + 4

            SF.Alignment = StringAlignment.Center
            SF.LineAlignment = StringAlignment.Center

            PrvPosX = -1
            PrvPosY = -1
            ' Inzd stops _Inz2 and Me_Load from calling _Inz again.
            Inzd = True
            ' _controlfp changes the floating-point control word of the calling thread, so the
            ' setting applies to all code on the UI thread, not only to this control. It comes
            ' last, since where msvcrt.dll lacks it the call throws.
            _controlfp(_MCW_EW, _EM_INVALID)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' サイズ関連の初期化
    ''' </summary>
    ''' <param name="Frc">Trueの場合、サイズに変化がなくても実施する</param>
    ''' <remarks></remarks>
    Private Sub _Inz2(ByVal Frc As Boolean)
        Try
            ' Runs only when forced, or when PB's size differs from the cached PBW and PBH, so
            ' repeated unforced calls do nothing.
            If Not (PB IsNot Nothing AndAlso (Frc OrElse PB.Width <> PBW OrElse PB.Height <> PBH)) Then Return

            ' The first call that passes the guard, whether from a setter or from Load, also
            ' applies _Inz's defaults.
            If Not Inzd Then _Inz()

            PBW = PB.Width
            PBH = PB.Height
            ' CInt rounds halves to even. PBW 150 gives CellW 21 and a last column of 24; PBW 153
            ' gives 22 and a last column of 21. PBH 130 with HdrH 16 gives CellH 19, and a last
            ' row of 130 − 95 − 16 = 19.
            CellH = CInt((PBH - HdrH) / 6)
            CellW = CInt(PBW / 7)

            ' The sizes are cached even when zero, but a Bitmap of zero width or height cannot be
            ' created, so BackBMP keeps its last value.
            If PBW = 0 OrElse PBH = 0 Then Return

            If BackBMP IsNot Nothing Then BackBMP.Dispose()
            BackBMP = New Bitmap(PBW, PBH)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 再サイズ化した背景ビットマップの作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _MakeResizeBackBMP()
        Dim DstRect As Rectangle
        Dim ImgH As Integer
        Dim SrcX As Integer
        Dim SrcY As Integer
        Dim ImgW As Integer
        Dim g As Graphics

        Try
            ' There is nothing to fit until _SetBackImage has loaded a picture.
            If RqsBackBmp Is Nothing Then Return

            If RszBackBMP IsNot Nothing Then RszBackBMP.Dispose()
            ' The bitmap has PB's full size, though only the area below the header is drawn into.
            RszBackBMP = New Bitmap(PBW, PBH)
            g = Graphics.FromImage(RszBackBMP)
            Try
                ' Fit mode compares height/width ratios to find the side that limits the scale. A
                ' 400×300 picture (0.75) in a 150×114 area (0.76) is width-limited: it becomes
                ' 150×112, since CInt(112.5) rounds to even, and is centred at y = 1 + 16 = 17.
                If BakFit Then
                    If RqsBackBmp.Height / RqsBackBmp.Width > (PBH - HdrH) / PBW Then
                        ImgH = PBH - HdrH
                        ImgW = CInt((PBH - HdrH) * RqsBackBmp.Width / RqsBackBmp.Height)
                    Else
                        ImgW = PBW
                        ImgH = CInt(PBW * RqsBackBmp.Height / RqsBackBmp.Width)
                    End If
                    DstRect = New Rectangle(CInt((PBW - ImgW) / 2), CInt((PBH - HdrH - ImgH) / 2) + HdrH, ImgW, ImgH)
                    g.DrawImage(RqsBackBmp, DstRect)
                Else
                    ' Crop mode cuts the largest centred region with the area's aspect from the
                    ' picture and stretches it over the area. For 400×300 into 150×114 the region
                    ' is 395×300, starting at x = CInt(2.5) = 2.
                    If RqsBackBmp.Height / RqsBackBmp.Width > (PBH - HdrH) / PBW Then
                        ImgW = RqsBackBmp.Width
                        ImgH = CInt(RqsBackBmp.Width * (PBH - HdrH) / PBW)
                    Else
                        ImgH = RqsBackBmp.Height
                        ImgW = CInt(RqsBackBmp.Height * PBW / (PBH - HdrH))
                    End If
                    DstRect = New Rectangle(0, HdrH, PBW, PBH - HdrH)
                    SrcX = CInt((RqsBackBmp.Width - ImgW) / 2)
                    SrcY = CInt((RqsBackBmp.Height - ImgH) / 2)
                    g.DrawImage(RqsBackBmp, DstRect, SrcX, SrcY, ImgW, ImgH, GraphicsUnit.Pixel)
                End If
            Finally
                If g IsNot Nothing Then g.Dispose()
            End Try
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' セル用に再サイズ化した前景ビットマップの作成
    ''' </summary>
    ''' <param name="SrcKey">セルのキー</param>
    ''' <param name="SrcBMP">元画像</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _MakeResizeForeBMP(ByVal SrcKey As Integer, ByVal SrcBMP As Bitmap) As Bitmap
        Dim DstRect As Rectangle
        Dim ImgH As Integer
        Dim SrcX As Integer
        Dim SrcY As Integer
        Dim Row As Integer
        Dim DstBMP As Bitmap
        Dim ImgW As Integer
        Dim g As Graphics

        Try
            DstBMP = Nothing
            ' Key \ 10 gives the row. Only the bottom row uses the remaining height; the width is
            ' always CellW.
            Row = CInt(Int(SrcKey / 10))
            If Row = 5 Then
                DstBMP = New Bitmap(CellW, PBH - CellH * 5 - HdrH)
            Else
                DstBMP = New Bitmap(CellW, CellH)
            End If

            g = Graphics.FromImage(DstBMP)
            Try
                ' The same fit and crop arithmetic as in _MakeResizeBackBMP, applied to one cell.
                ' Fit centres the whole picture with empty margins; crop fills the cell from the
                ' picture's centre.
                If CellFit Then
                    If SrcBMP.Height / SrcBMP.Width > DstBMP.Height / DstBMP.Width Then
                        ImgH = DstBMP.Height
                        ImgW = CInt(DstBMP.Height * SrcBMP.Width / SrcBMP.Height)
                    Else
                        ImgW = DstBMP.Width
                        ImgH = CInt(DstBMP.Width * SrcBMP.Height / SrcBMP.Width)
                    End If
                    DstRect = New Rectangle(CInt((DstBMP.Width - ImgW) / 2), CInt((DstBMP.Height - ImgH) / 2), ImgW, ImgH)
                    g.DrawImage(SrcBMP, DstRect)
                    Return DstBMP
                Else
                    If SrcBMP.Height / SrcBMP.Width > DstBMP.Height / DstBMP.Width Then
                        ImgW = SrcBMP.Width
                        ImgH = CInt(SrcBMP.Width * DstBMP.Height / DstBMP.Width)
                    Else
                        ImgH = SrcBMP.Height
                        ImgW = CInt(SrcBMP.Height * DstBMP.Width / DstBMP.Height)
                    End If
                    DstRect = New Rectangle(0, 0, DstBMP.Width, DstBMP.Height)
                    SrcX = CInt((SrcBMP.Width - ImgW) / 2)
                    SrcY = CInt((SrcBMP.Height - ImgH) / 2)
                    g.DrawImage(SrcBMP, DstRect, SrcX, SrcY, ImgW, ImgH, GraphicsUnit.Pixel)
                    Return DstBMP
                End If
            Finally
                If g IsNot Nothing Then g.Dispose()
            End Try
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        ' Reached only after an exception, such as a cell of zero width or height.
        Return Nothing
    End Function

#End Region

#Region " 公開メソッド "

    ''' <summary>
    ''' 選択日付の設定
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <remarks></remarks>
    Public Sub _SetSelectedDts(ByVal Dt() As DateTime)
        Dim Idx As Integer

        Try
            ' The last element becomes the active date. An empty array throws on Dt(−1) before
            ' anything changes.
            ActDt = Dt(Dt.Length - 1)
            ' _ChgActD makes the new active date bold and returns whatever date PrvDt holds to
            ' regular style.
            _ChgActD()

            ' Copied element by element, so later changes to the caller's array do not reach
            ' SelDts. Entries are used as given, and an entry with a time of day matches no cell
            ' when highlighting.
            ReDim SelDts(Dt.Length - 1)
            For Idx = 0 To Dt.Length - 1
                SelDts(Idx) = Dt(Idx)
            Next
            ' The count follows, so that a later Ctrl-click adds to the whole list.
            SelDtCnt = Dt.Length
            _MakeBackImg(True, ActDt)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 選択日付の解除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub _ResetSelectedDts()
        Try
            ' In multi-select mode the active date stays selected as the single anchor, so a
            ' following Shift-click ranges from it; otherwise the count drops to 0.
            If MltSel Then
                SelDtCnt = 1
                ReDim SelDts(0)
                SelDts(0) = ActDt
            Else
                SelDtCnt = 0
                ReDim SelDts(0)
            End If
            _MakeBackImg(True, ActDt)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 背景画像の設定
    ''' </summary>
    ''' <param name="_ImgFile">画像ファイル(""で解除)</param>
    ''' <remarks></remarks>
    Public Sub _SetBackImage(ByVal _ImgFile As String)
        Dim Ext As String
        Dim Img As Image
        Dim Sc As IWshRuntimeLibrary.IWshShortcut
        Dim Buf() As Byte
        Dim MS As MemoryStream
        Dim g As Graphics

        Try
            Img = Nothing

            ' An empty path turns the background off, and _Inz2(True) provides a fresh BackBMP
            ' before the redraw.
            If _ImgFile = "" Then
                UseBackImg = False
                RqsBackBmp = Nothing
                RszBackBMP = Nothing
                _Inz2(True)
                _MakeBackImg(True, ActDt)
            ElseIf File.Exists(_ImgFile) Then
                Ext = Path.GetExtension(_ImgFile).ToLower
                ' A file with an unsupported extension is ignored and nothing changes.
                If Array.IndexOf(_ExtList, Ext) = -1 AndAlso Array.IndexOf(_SPIExtList, Ext) = -1 Then Return

                'ショートカットの場合はリンク先を使用
                If Ext = ".lnk" Then
                    ' A shortcut is followed once. When the target exists, the path switches to it
                    ' and the target's own extension is checked again.
                    Sc = CType(_Shell.CreateShortcut(_ImgFile), IWshRuntimeLibrary.IWshShortcut)
                    If File.Exists(Sc.TargetPath) Then
                        _ImgFile = Sc.TargetPath
                        If Not File.Exists(_ImgFile) Then Return
                        Ext = Path.GetExtension(_ImgFile).ToLower
                        If Array.IndexOf(_ExtList, Ext) = -1 AndAlso Array.IndexOf(_SPIExtList, Ext) = -1 Then Return
                    End If
                End If

                ' UseBackImg is set before decoding. If the decoder throws, the Catch is reached
                ' with the previous RqsBackBmp unchanged.
                UseBackImg = True

                ' Plug-in formats go through _SPI. Natively handled extensions were blanked from
                ' _SPIExtList in the constructor, so .jpg and the like are read directly here.
                If _SpiEnb AndAlso Array.IndexOf(_SPIExtList, Ext) > -1 Then
                    'SPIで読込み
                    If _SpiEnb Then Img = _SPI.GetPicture(_ImgFile)
                Else
                    If Array.IndexOf(_ExtList, Ext) > -1 Then
                        'ファイルを読込み
                        ' The file is read whole into Buf. The image is then decoded from memory,
                        ' so the file is not held open afterwards.
                        Buf = File.ReadAllBytes(_ImgFile)

                        MS = New MemoryStream(Buf)
                        Img = Image.FromStream(MS)
                    End If
                End If

                ' Image.FromStream needs its stream for as long as the image lives, so the pixels
                ' are first copied into a new Bitmap; only after that can Img and MS be disposed.
                RqsBackBmp = New Bitmap(Img.Width, Img.Height)
                ' Drawing at the image's own pixel size copies it pixel for pixel, whatever
                ' resolution it records (Mono reports 0 for BMP files, which SetResolution refuses).
                g = Graphics.FromImage(RqsBackBmp)
                Try
                    g.DrawImage(Img, 0, 0, Img.Width, Img.Height)
                Finally
                    If g IsNot Nothing Then g.Dispose()
                End Try
                Img.Dispose()
                If MS IsNot Nothing Then MS.Dispose()
                ' SetResolution only relabels the copy as 96 dpi; its pixels stay as drawn.
                RqsBackBmp.SetResolution(96, 96)

                ' A forced size pass, a refit to PB's size, and then the redraw.
                _Inz2(True)
                _MakeResizeBackBMP()
                _MakeBackImg(True, ActDt)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付記事の取得
    ''' </summary>
    Public Function _GetText(ByVal SetDate As DateTime) As String
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ' Reading also makes SetDate the active date and makes it bold. Nothing is redrawn
            ' here, so that change shows at the next _MakeBackImg.
            ActDt = SetDate.Date
            _ChgActD()
            ' A date that is not on the grid returns an empty string.
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Return Cel.Cell_Text
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 座標から日付を取得
    ''' </summary>
    Public Function _GetDate(ByVal Pnt As Point) As DateTime
        Dim Ky As Integer
        Dim CX As Integer
        Dim CY As Integer
        Dim Cel As CellStsStrct

        Try
            ' A point in the header returns Nothing, the default DateTime, without touching the
            ' active date.
            If Pnt.Y < HdrH Then Return Nothing

            ' With CellH 19 and HdrH 16, y 35 gives row 0 and y 36 gives row 1; every y beyond 111
            ' gives row 5.
            If Pnt.Y <= CellH + HdrH Then
                CY = 0
            ElseIf Pnt.Y <= CellH * 2 + HdrH Then
                CY = 1
            ElseIf Pnt.Y <= CellH * 3 + HdrH Then
                CY = 2
            ElseIf Pnt.Y <= CellH * 4 + HdrH Then
                CY = 3
            ElseIf Pnt.Y <= CellH * 5 + HdrH Then
                CY = 4
            Else
                CY = 5
            End If

            ' With CellW 21, x 21 gives column 0 and x 22 gives column 1; every x beyond 126 gives
            ' column 6.
            If Pnt.X <= CellW Then
                CX = 0
            ElseIf Pnt.X <= CellW * 2 Then
                CX = 1
            ElseIf Pnt.X <= CellW * 3 Then
                CX = 2
            ElseIf Pnt.X <= CellW * 4 Then
                CX = 3
            ElseIf Pnt.X <= CellW * 5 Then
                CX = 4
            ElseIf Pnt.X <= CellW * 6 Then
                CX = 5
            Else
                CX = 6
            End If

            Ky = CY * 10 + CX
            ' Before Load has built the grid this lookup throws, and the Catch returns _NullDate.
            Cel = DctCell(Ky)
            Return Cel.Cell_Date
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Return _NullDate
        End Try
    End Function

    ''' <summary>
    ''' 日付のセル範囲を取得
    ''' </summary>
    Public Function _GetBounds(ByVal SetDate As DateTime) As Rectangle
        Dim Ht As Integer
        Dim Wd As Integer
        Dim Ky As Integer
        Dim Col As Integer
        Dim Row As Integer

        Try
            ' Like the text and mark getters, this makes SetDate the active date.
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Row = CInt(Int(Ky / 10))
                    Col = Ky Mod 10
                    ' Computes the same rectangle _MakeBackImg draws: with PBW 150 and CellW 21,
                    ' key 56 gives x 126 and width 24.
                    If Col = 6 Then
                        Wd = PBW - CellW * 6
                    Else
                        Wd = CellW
                    End If
                    If Row = 5 Then
                        Ht = PBH - CellH * 5 - HdrH
                    Else
                        Ht = CellH
                    End If
                    Return New Rectangle(Col * CellW, Row * CellH + HdrH, Wd, Ht)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        ' Nothing is an empty Rectangle, returned for a date not on the grid or after an
        ' exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' 左マークの取得
    ''' </summary>
    Public Function _GetLeftMarked(ByVal SetDate As DateTime) As String
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ' Reading moves the active date, as in _GetText.
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Return Cel.Cell_LeftMrkStr
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 右マークの取得
    ''' </summary>
    Public Function _GetRightMarked(ByVal SetDate As DateTime) As String
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Return Cel.Cell_RightMrkStr
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 日付記事の設定(%/%で改行)
    ''' </summary>
    Public Sub _SetText(ByVal SetDate As DateTime, ByVal SetData As String)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Each %/% becomes CrLf, so a%/%b is stored as two lines.
                    Cel.Cell_Text = SetData.Replace("%/%", vbCrLf)
                    DctCell(Ky) = Cel
                    ' The unforced _Inz2 picks up a size change before the redraw; every per-date
                    ' setter ends with this same pair of calls.
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付記事の追加(%/%で改行)
    ''' </summary>
    Public Sub _AppendText(ByVal SetDate As DateTime, ByVal SetData As String, ByVal NewLine As Boolean)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' With NewLine, a line break is put between the old and the new text only when
                    ' old text exists: empty plus x gives x, while a plus x gives a, CrLf, x.
                    If NewLine Then
                        If Cel.Cell_Text = "" Then
                            Cel.Cell_Text = Cel.Cell_Text & SetData.Replace("%/%", vbCrLf)
                        Else
                            Cel.Cell_Text = Cel.Cell_Text & vbCrLf & SetData.Replace("%/%", vbCrLf)
                        End If
                    Else
                        Cel.Cell_Text = Cel.Cell_Text & SetData.Replace("%/%", vbCrLf)
                    End If
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付の文字色の設定
    ''' </summary>
    Public Sub _SetDateColor(ByVal SetDate As DateTime, ByVal SetData As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' At draw time the active colour overrides this, and for holidays SunFCol
                    ' does.
                    Cel.Cell_Day_ForeColor = SetData
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付の背景色の設定
    ''' </summary>
    Public Sub _SetDateBackColor(ByVal SetDate As DateTime, ByVal SetData As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Colours only the day band; Color.Empty removes it again.
                    Cel.Cell_Day_BackColor = SetData
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付記事の文字色の設定
    ''' </summary>
    Public Sub _SetForeColor(ByVal SetDate As DateTime, ByVal SetData As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Colour of the cell text; holiday names keep SunFCol.
                    Cel.Cell_Text_ForeColor = SetData
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' セルの背景色の設定
    ''' </summary>
    Public Sub _SetBackColor(ByVal SetDate As DateTime, ByVal SetData As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Sets the fill of the whole cell. While EnbActDBCol is on, the date this call
                    ' makes active shows ActDBCol instead, until another date becomes active.
                    Cel.Cell_BackColor = SetData
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 休日の設定
    ''' </summary>
    Public Sub _SetDateHoliday(ByVal SetDate As DateTime, ByVal SetData As Boolean)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Takes effect only while HolTxt is on, and only for days of the shown month;
                    ' no name appears unless HoliD has one.
                    Cel.Cell_Holiday = SetData
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' セル画像の設定
    ''' </summary>
    ''' <param name="_SetDate">日付</param>
    ''' <param name="_ImgFile">画像ファイル(""で解除)</param>
    ''' <remarks></remarks>
    Public Sub _SetForeImage(ByVal _SetDate As DateTime, ByVal _ImgFile As String)
        Dim Ext As String
        Dim Img As Image
        Dim Ky As Integer
        Dim Sc As IWshRuntimeLibrary.IWshShortcut
        Dim FBMP As Bitmap
        Dim Cel As CellStsStrct
        Dim Buf() As Byte
        Dim MS As MemoryStream
        Dim g As Graphics

        Try
            Img = Nothing
            Ext = ""

            ' An empty path skips the extension test and later clears the cell's picture.
            If _ImgFile <> "" Then
                Ext = Path.GetExtension(_ImgFile).ToLower
                If Array.IndexOf(_ExtList, Ext) = -1 AndAlso Array.IndexOf(_SPIExtList, Ext) = -1 Then Return
            End If

            'ショートカットの場合はリンク先を使用
            If Ext = ".lnk" Then
                ' Handles shortcuts the same way _SetBackImage does.
                Sc = CType(_Shell.CreateShortcut(_ImgFile), IWshRuntimeLibrary.IWshShortcut)
                If File.Exists(Sc.TargetPath) Then
                    _ImgFile = Sc.TargetPath
                    If Not File.Exists(_ImgFile) Then Return
                    Ext = Path.GetExtension(_ImgFile).ToLower
                    If Array.IndexOf(_ExtList, Ext) = -1 AndAlso Array.IndexOf(_SPIExtList, Ext) = -1 Then Return
                End If
            End If

            ' The active date moves only now, after the path has passed its checks.
            ActDt = _SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(_SetDate.Date) Then
                Ky = RvsDctCell(_SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' Clearing drops the full-size picture, so _MakeBackImg draws no picture for
                    ' the cell.
                    If _ImgFile = "" Then
                        Cel.Cell_ForeImg = Nothing
                        ListImgCell.Remove(Ky)
                    ElseIf File.Exists(_ImgFile) Then
                        If _SpiEnb AndAlso Array.IndexOf(_SPIExtList, Ext) > -1 Then
                            'SPIで読込み
                            If _SpiEnb Then Img = _SPI.GetPicture(_ImgFile)
                        Else
                            If Array.IndexOf(_ExtList, Ext) > -1 Then
                                'ファイルを読込み
                                Buf = File.ReadAllBytes(_ImgFile)

                                MS = New MemoryStream(Buf)
                                Img = Image.FromStream(MS)
                            End If
                        End If

                        ' Copied for the same reason as in _SetBackImage, so that the decoded
                        ' image and its stream can be released.
                        FBMP = New Bitmap(Img.Width, Img.Height)
                        g = Graphics.FromImage(FBMP)
                        Try
                            g.DrawImage(Img, 0, 0, Img.Width, Img.Height)
                        Finally
                            If g IsNot Nothing Then g.Dispose()
                        End Try
                        Img.Dispose()
                        If MS IsNot Nothing Then MS.Dispose()
                        FBMP.SetResolution(96, 96)

                        Cel.Cell_ForeImg = FBMP
                        ' Both versions are kept: the original for later refits and the fitted one
                        ' for drawing.
                        Cel.Cell_RszForeImg = _MakeResizeForeBMP(Ky, FBMP)
                    End If

                    DctCell(Ky) = Cel
                    ' Listed only once, so that a resize refits this cell.
                    If Not ListImgCell.Contains(Ky) Then ListImgCell.Add(Ky)
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 左マークの設定
    ''' </summary>
    Public Sub _SetLeftMark(ByVal SetDate As DateTime, ByVal WkStr As String)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            ' L_Mes gets the text before the date lookup, and its Width and Height are then read
            ' as the mark box, so the box follows L_Mes's current font.
            L_Mes.Text = WkStr
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_LeftMrkStr = WkStr
                    Cel.Cell_LeftMrkW = L_Mes.Width
                    Cel.Cell_LeftMrkH = L_Mes.Height
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 右マークの設定
    ''' </summary>
    Public Sub _SetRightMark(ByVal SetDate As DateTime, ByVal WkStr As String)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            L_Mes.Text = WkStr
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_RightMrkStr = WkStr
                    Cel.Cell_RightMrkW = L_Mes.Width
                    Cel.Cell_RightMrkH = L_Mes.Height
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 左マークの背景色の設定
    ''' </summary>
    Public Sub _SetLeftMarkBackColor(ByVal SetDate As DateTime, ByVal WkCol As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    ' New cells start with a blue mark fill and white mark text; each of these
                    ' four setters changes one of those colours.
                    Cel.Cell_LeftMrkBCol = WkCol
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 右マークの背景色の設定
    ''' </summary>
    Public Sub _SetRightMarkBackColor(ByVal SetDate As DateTime, ByVal WkCol As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_RightMrkBCol = WkCol
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 左マークの文字色の設定
    ''' </summary>
    Public Sub _SetLeftMarkForeColor(ByVal SetDate As DateTime, ByVal WkCol As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_LeftMrkFCol = WkCol
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 右マークの文字色の設定
    ''' </summary>
    Public Sub _SetRightMarkForeColor(ByVal SetDate As DateTime, ByVal WkCol As Color)
        Dim Ky As Integer
        Dim Cel As CellStsStrct

        Try
            ActDt = SetDate.Date
            _ChgActD()
            If RvsDctCell.ContainsKey(SetDate.Date) Then
                Ky = RvsDctCell(SetDate.Date)
                If Ky > -1 Then
                    Cel = DctCell(Ky)
                    Cel.Cell_RightMrkFCol = WkCol
                    DctCell(Ky) = Cel
                    _Inz2(False)
                    _MakeBackImg(False, ActDt)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' セル情報のクリア
    ''' </summary>
    Public Sub _Clear()
        Try
            ' All three are emptied together, so no key or date can point at a missing cell.
            ' Nothing is redrawn, and _MakeBackImg does nothing while DctCell is empty, so PB
            ' keeps showing the last picture until _ChgMonth rebuilds.
            DctCell.Clear()
            RvsDctCell.Clear()
            ListImgCell.Clear()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' セルの背景色を初期状態に戻す
    ''' </summary>
    Public Sub _ClearBackColor()
        Dim Row As Integer
        Dim Col As Integer
        Dim Ky As Integer
        Dim Cel As CellStsStrct
        Dim Idx As Integer

        Try
            For Idx = 0 To 41
                Row = CInt(Int(Idx / 7))
                Col = Idx Mod 7
                Ky = Row * 10 + Col
                If DctCell.ContainsKey(Ky) Then
                    Cel = DctCell(Ky)
                    ' _YM Mod 100 is WorkMonth. The choice matches _ChgMonth's: InvBCol outside
                    ' the month, TDBCol for today, VldBCol otherwise. All other content stays.
                    If Cel.Cell_Date.Month <> _YM Mod 100 Then
                        Cel.Cell_BackColor = InvBCol
                    ElseIf Cel.Cell_Date = Today Then
                        Cel.Cell_BackColor = TDBCol
                    Else
                        Cel.Cell_BackColor = VldBCol
                    End If
                    DctCell(Ky) = Cel
                End If
            Next
            _MakeBackImg(True, ActDt)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 日付記事とマークのクリア
    ''' </summary>
    Public Sub _ClearText()
        Dim Row As Integer
        Dim Col As Integer
        Dim Ky As Integer
        Dim Cel As CellStsStrct
        Dim Idx As Integer

        Try
            For Idx = 0 To 41
                Row = CInt(Int(Idx / 7))
                Col = Idx Mod 7
                Ky = Row * 10 + Col
                If DctCell.ContainsKey(Ky) Then
                    Cel = DctCell(Ky)
                    ' Clears the texts and both mark strings. Mark sizes and colours stay, and
                    ' holiday names, which come from HoliD, are unaffected.
                    Cel.Cell_Text = ""
                    Cel.Cell_LeftMrkStr = ""
                    Cel.Cell_RightMrkStr = ""
                    DctCell(Ky) = Cel
                End If
            Next
            _MakeBackImg(True, ActDt)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Load/SizeChanged "

    ''' <summary>
    ''' 初回ロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' SelDts starts with one element and a count of 0, the same state a single-select
            ' click leaves.
            ReDim SelDts(0)
            SelDtCnt = 0

            YetInz = True   'まだ初期化してません
            ' Keeps a month set before Load, and gives the current month (0) to a calendar whose
            ' month nobody set; the cell build this would start is held back by YetInz.
            _YM = WorkYM
            ShdwWid = 2
            ' _ChgMonth, called below, sets ActDt back to the 1st of the month.
            ActDt = Today
            PB.AllowDrop = True
            ' _Inz runs here only if no setter has run it yet, so fonts, header colours, ActDBCol,
            ' ActDCol and TDBCol assigned before Load, by the constructor or by a host form, stay.
            If Not Inzd Then _Inz()
            ' The forced size pass allocates BackBMP at PB's current size before any drawing.
            _Inz2(True)
            YetInz = False  '初期化しました

            '休日リスト設定
            HoliD.Clear()
            '休日ファイルの読込み
            If IO.File.Exists("Holiday.txt") Then
                ' Read as code page 932 (Shift_JIS). Each non-empty line is "date name" split on
                ' single spaces, for example "2024/01/01 元日"; only the first word after the date
                ' is kept. A line without a name gives the date an empty one, and a repeated date
                ' keeps its last name.
                Dim SR As New IO.StreamReader("Holiday.txt", System.Text.Encoding.GetEncoding(932))
                Dim RL As String
                Dim SpD() As String        '休日リスト読込み用

                Try
                    ' A date that does not parse throws. The Finally closes the file, then the
                    ' outer Catch skips _ChgMonth and _MakeForeImg, so the grid is not built.
                    Do While SR.Peek >= 0
                        RL = Trim$(SR.ReadLine)
                        '空でない場合のみ処理する
                        If RL <> "" Then
                            '文字列の分割
                            SpD = RL.Split(" ")
                            '追加処理
                            HoliD(DateValue(SpD(0))) = If(SpD.Length > 1, SpD(1), "")
                        End If
                    Loop

                Finally
                    If SR IsNot Nothing Then SR.Dispose()
                End Try
            End If

            ' Cells and BackBMP come first, then ForeBMP; _PB_Paint draws nothing until both
            ' bitmaps exist.
            _ChgMonth()             'DCTを設定
            _MakeForeImg()          '前景イメージを作成する
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' リサイズ時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB.SizeChanged
        Try
            ' Sizes come first, because every step after this reads PBW, PBH, CellW and CellH.
            _Inz2(True)

            _MakeForeImg()      '前景イメージを作成する
            For Each tmpKey As Integer In ListImgCell
                Dim tmpCel As CellStsStrct = DctCell.Item(tmpKey)
                If tmpCel.Cell_ForeImg IsNot Nothing Then

                    ' The old fitted picture is disposed before its replacement is made at the new
                    ' cell size.
                    If tmpCel.Cell_RszForeImg IsNot Nothing Then tmpCel.Cell_RszForeImg.Dispose()
                    tmpCel.Cell_RszForeImg = _MakeResizeForeBMP(tmpKey, tmpCel.Cell_ForeImg)
                    DctCell.Item(tmpKey) = tmpCel
                End If
            Next
            ' The background is refitted, then everything is redrawn with the refreshed pieces.
            _MakeResizeBackBMP()      '再サイズ化した背景ビットマップ
            _MakeBackImg(True, ActDt)      '背景イメージを作成する
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " DragEnter "

    ''' <summary>
    ''' （自分自身へのDrag処理）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Me_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Ttl.DragEnter, PB.DragEnter
        Try
            ' Any file list is accepted as a copy here; the extension check happens at drop time.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Ttl_MouseMove "

    ''' <summary>
    ''' ヘッダのマウス移動処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _Ttl_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ttl.MouseMove
        ' Ttl's coordinates pass through unchanged.
        RaiseEvent _MouseMove(Me, e)
    End Sub

#End Region

#Region " PB_MouseEnter "

    ''' <summary>
    ''' マウス入場処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _PB_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB.MouseEnter
        Try
            ' Focus moves to the control on entry; _Me_KeyUp is where the control listens for
            ' PrintScreen.
            Me.Focus()
            ' Resetting the hover state makes the next move raise _CellEnter, even on the cell
            ' left earlier, and no _CellLeave.
            PrvPosX = -1
            PrvPosY = -1

        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PB_MouseDown "

    ''' <summary>
    ''' マウス押し下げ時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _PB_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB.MouseDown
        Try
            MCX = e.X
            MCY = e.Y
            ' A press, left or right, moves the active date in Click; PrvDt keeps the one it leaves
            ' so that _ChgActD takes the bold off it.
            PrvDt = ActDt

            wShift = False
            wCtrl = False

            ' Ctrl is tested first, so with both Ctrl and Shift held the click is treated as a
            ' Ctrl-click.
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                wCtrl = True
            ElseIf (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                wShift = True
            End If

            If e.Button = Windows.Forms.MouseButtons.Left Then
                PshBtn = "L"
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                ' A right press moves ActDt here but leaves styles and drawing to _Cell_Click,
                ' which follows with PshBtn set to R and raises no _CellClick.
                PshBtn = "R"

                Dim p As Point = _GetCellPos()

                Dim ky As Integer = p.Y * 10 + p.X
                Dim Cel As CellStsStrct = DctCell(ky)
                ActDt = Cel.Cell_Date

                Dim myargs As New OzCellEventArgs
                ' _YM is the shown month, which can differ from the month of a clicked
                ' neighbour-month date.
                myargs.CellYM = _YM
                myargs.CellDate = ActDt

                RaiseEvent _CellRightClick(Me, myargs)
            Else
                PshBtn = ""
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PB_MouseMove "

    ''' <summary>
    ''' マウス移動時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _PB_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB.MouseMove
        Try
            Dim EvtArgs As New MouseEventArgs(e.Button, e.Clicks, e.X, e.Y + Ttl.Height, e.Delta)
            RaiseEvent _MouseMove(Me, EvtArgs)

            Dim CX As Integer
            Dim CY As Integer

            ' Over the header no cell events fire, and the hover state stays as it was.
            If e.Y < HdrH Then Return
            If e.Y <= CellH + HdrH Then
                CY = 0
            ElseIf e.Y <= CellH * 2 + HdrH Then
                CY = 1
            ElseIf e.Y <= CellH * 3 + HdrH Then
                CY = 2
            ElseIf e.Y <= CellH * 4 + HdrH Then
                CY = 3
            ElseIf e.Y <= CellH * 5 + HdrH Then
                CY = 4
            Else
                CY = 5
            End If

            If e.X <= CellW Then
                CX = 0
            ElseIf e.X <= CellW * 2 Then
                CX = 1
            ElseIf e.X <= CellW * 3 Then
                CX = 2
            ElseIf e.X <= CellW * 4 Then
                CX = 3
            ElseIf e.X <= CellW * 5 Then
                CX = 4
            ElseIf e.X <= CellW * 6 Then
                CX = 5
            Else
                CX = 6
            End If

            ' Events fire only when the pointer moves to another cell: _CellLeave for the previous
            ' cell if one is known, then _CellEnter.
            If CX <> PrvPosX OrElse CY <> PrvPosY Then
                Dim ky As Integer = CY * 10 + CX
                ' This lookup throws before Load has built the cells, and the Catch ends the
                ' handler.
                Dim Cel As CellStsStrct = DctCell(ky)

                ' One args object serves both events: after _CellLeave returns, its column, row
                ' and date are overwritten for _CellEnter.
                Dim myargs As New OzCellEventArgs
                myargs.CellYM = _YM

                If UseToolTip Then
                    If Cel.Cell_Text <> "" Then
                        TT.SetToolTip(PB, Cel.Cell_Text)
                    Else
                        TT.SetToolTip(PB, "")
                    End If
                End If

                If PrvPosX > -1 AndAlso PrvPosY > -1 Then
                    myargs.CellColumn = PrvPosX
                    myargs.CellRow = PrvPosY
                    myargs.CellDate = PrvPosDt

                    RaiseEvent _CellLeave(Me, myargs)
                End If

                myargs.CellColumn = CX
                myargs.CellRow = CY
                myargs.CellDate = Cel.Cell_Date

                RaiseEvent _CellEnter(Me, myargs)
                PrvPosX = CX
                PrvPosY = CY
                PrvPosDt = Cel.Cell_Date
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PB_MouseLeave "

    Private Sub _PB_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB.MouseLeave
        Try
            ' Reports the last hovered cell. If no cell was entered since the last reset, the
            ' column and row are −1.
            Dim myargs As New OzCellEventArgs
            myargs.CellYM = _YM
            myargs.CellColumn = PrvPosX
            myargs.CellRow = PrvPosY
            myargs.CellDate = PrvPosDt

            RaiseEvent _CellLeave(Me, myargs)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PB_Paint "

    ''' <summary>
    ''' 表示処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _PB_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PB.Paint
        Try
            ' Nothing is painted until Load has produced both bitmaps.
            If BackBMP Is Nothing OrElse ForeBMP Is Nothing Then Return

            '下地を最初にコピー
            e.Graphics.DrawImage(BackBMP, 0, 0, BackBMP.Width, BackBMP.Height)

            '前景を後からコピー
            ' ForeBMP is white with black lines and dark labels. White is its colour key, so it
            ' leaves the background as it is, as an AND of the two would, and the lines and
            ' labels show over it.
            Using KeyIA As New Imaging.ImageAttributes
                KeyIA.SetColorKey(Color.White, Color.White)
                e.Graphics.DrawImage(ForeBMP, New Rectangle(0, 0, ForeBMP.Width, ForeBMP.Height), 0, 0, ForeBMP.Width, ForeBMP.Height, GraphicsUnit.Pixel, KeyIA)
            End Using
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PrintRequested "

    ''' <summary>
    ''' 印刷決定イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _PD_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PD.PrintPage
        Try
            ' The page's Graphics is the print controller's, which disposes of it after the page;
            ' disposing of it here breaks the page.
            Dim g As Graphics = e.Graphics
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            ' With millimetre units, page coordinates match the printable area, taken in
            ' millimetres from its hundredths of an inch; where the printer reports none, as
            ' under Mono, the page is taken.
            g.PageUnit = GraphicsUnit.Millimeter
            Dim Area As RectangleF = e.PageSettings.PrintableArea
            If Area.IsEmpty Then Area = e.PageBounds

            ' Each side loses 5 mm: the size shrinks by 10 mm and the image is placed at (5, 5).
            Dim PrntWidth As Integer = CInt(Area.Width * 0.254) - 10
            Dim PrntHeight As Integer = CInt(Area.Height * 0.254) - 10

            ' The capture takes the screen pixels where the control sits, so the control must be
            ' visible, and any window covering it is captured as well.
            Dim tmpBMP As New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
            Dim tmpG As Graphics = Graphics.FromImage(tmpBMP)
            Try
                tmpG.CopyFromScreen(Me.PointToScreen(Point.Empty), Point.Empty, tmpBMP.Size)
            Finally
                If tmpG IsNot Nothing Then tmpG.Dispose()
            End Try

            Dim OutWidth As Integer
            Dim OutHeight As Integer

            Dim ImgOrgWidth As Single = tmpBMP.Width
            Dim ImgOrgHeight As Single = tmpBMP.Height

            ' Fits the capture into the page while keeping its aspect. A 150×150 capture on a
            ' device reporting 210×297 mm gives PrntWidth 200 and PrntHeight 287; the ratio 1
            ' is ≤ 1.435, so it prints at 200×200 mm.
            If ImgOrgHeight / ImgOrgWidth <= PrntHeight / PrntWidth Then
                OutWidth = PrntWidth
                OutHeight = Int(ImgOrgHeight * PrntWidth / ImgOrgWidth)
            Else
                OutHeight = PrntHeight
                OutWidth = Int(ImgOrgWidth * PrntHeight / ImgOrgHeight)
            End If

            g.DrawImage(tmpBMP, New Rectangle(5, 5, OutWidth, OutHeight))
            tmpBMP.Dispose()

        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    Private Sub _Me_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Try
            If e.KeyCode = Keys.PrintScreen Then    '印刷
                ' PD.Print leads to _PD_PrintPage; otherwise the host receives _PrintRequested
                ' with the key's KeyEventArgs.
                If EnbPrt Then PD.Print() Else RaiseEvent _PrintRequested(Me, e)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " PrvButtonClick "

    ''' <summary>
    ''' 前の月ボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _B_Prv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Prv.Click
        Try
            ' January wraps to December of the year before.
            If WorkMonth = 1 Then
                WorkYear -= 1
                WorkMonth = 12
            Else
                WorkMonth -= 1
            End If
            ' Assigning _YM rebuilds the grid, so both events see the new month's cells; they
            ' share one args object.
            _YM = WorkYear * 100 + WorkMonth

            Dim EvtArgs As New OzCalendarEventArgs
            EvtArgs.CalendarYM = _YM

            RaiseEvent _PrvButtonClick(Me, EvtArgs)
            RaiseEvent _MonthChanged(Me, EvtArgs)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " NextButtonClick "

    ''' <summary>
    ''' 次の月ボタンクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _B_Nxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Nxt.Click
        Try
            ' December wraps to January of the next year.
            If WorkMonth = 12 Then
                WorkYear += 1
                WorkMonth = 1
            Else
                WorkMonth += 1
            End If
            _YM = WorkYear * 100 + WorkMonth

            Dim EvtArgs As New OzCalendarEventArgs
            EvtArgs.CalendarYM = _YM

            RaiseEvent _NextButtonClick(Me, EvtArgs)
            RaiseEvent _MonthChanged(Me, EvtArgs)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Cell_Click "

    ''' <summary>
    ''' セルクリック時イベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _Cell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB.Click
        Dim Cel As CellStsStrct
        Dim I As Integer
        Dim J As Integer

        Try
            ForceSetAct = True

            ' The cell is taken from the point saved at mouse-down.
            Dim p As Point = _GetCellPos()

            Dim ky As Integer = p.Y * 10 + p.X
            Cel = DctCell(ky)
            ' A neighbour-month cell becomes active too; the shown month does not change.
            ActDt = Cel.Cell_Date

            ' PrvDt was set at mouse-down, so the bold moves away from the date that was active
            ' before this press.
            _ChgActD()                  'アクティブ日付属性の変更

            If MltSel Then      '複数選択可能?
                ' Ctrl appends the date, even one that is already present, and redraws. With a
                ' count of 0 it falls through to the plain-click branch.
                If wCtrl AndAlso SelDtCnt >= 1 Then
                    SelDtCnt += 1
                    ReDim Preserve SelDts(SelDtCnt - 1)
                    SelDts(SelDtCnt - 1) = ActDt
                    _MakeBackImg(False, ActDt)                  '背景画像として作成する
                ElseIf wShift AndAlso SelDtCnt = 1 Then
                    If SelDts(0) < ActDt Then
                        I = DateDiff(DateInterval.Day, SelDts(0), ActDt)
                        SelDtCnt += I
                        ReDim Preserve SelDts(SelDtCnt - 1)

                        For J = 1 To I
                            SelDts(J) = DateAdd(DateInterval.Day, J, SelDts(0))
                        Next
                        _MakeBackImg(True, ActDt)                  '背景画像として作成する
                    Else
                        I = DateDiff(DateInterval.Day, ActDt, SelDts(0))
                        SelDtCnt += I
                        ReDim Preserve SelDts(SelDtCnt - 1)

                        For J = 1 To I
                            SelDts(J) = DateAdd(DateInterval.Day, J - 1, ActDt)
                        Next
                        _MakeBackImg(True, ActDt)                  '背景画像として作成する
                    End If
                Else
                    ' A plain click makes the clicked date the only selection and the new anchor.
                    SelDtCnt = 1
                    ReDim SelDts(0)
                    SelDts(0) = ActDt
                    _MakeBackImg(True, ActDt)                  '背景画像として作成する
                End If
            Else        '単一選択
                ' Single-select mode keeps no selection; only the active date is highlighted.
                SelDtCnt = 0
                ReDim SelDts(0)
                _MakeBackImg(False, ActDt)                  '背景画像として作成する
            End If


            ' This test does not look at MltSel, so in single-select mode a Ctrl- or Shift-click
            ' raises _CellMultiClick with the one-element SelDts instead of _CellClick.
            If wCtrl OrElse wShift Then
                Array.Sort(SelDts)
                Dim EvtArgs As New OzCellEventArgs
                EvtArgs.CellYM = _YM
                EvtArgs.CellDates = SelDts

                RaiseEvent _CellMultiClick(Me, EvtArgs)
            Else
                ' A right press already raised _CellRightClick at mouse-down.
                If PshBtn = "R" Then
                ElseIf PshBtn = "L" Then
                    Dim EvtArgs As New OzCellEventArgs
                    EvtArgs.CellYM = _YM
                    EvtArgs.CellDate = ActDt

                    RaiseEvent _CellClick(Me, EvtArgs)
                End If
            End If

            ForceSetAct = False
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Cell_DoubleClick "

    ''' <summary>
    ''' セルダブルクリック時イベント処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _Cell_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB.DoubleClick
        Try
            ' The preceding click has already run _Cell_Click, moving the active date and raising
            ' its event.
            If Not EnbDblClk Then Return

            Dim p As Point = _GetCellPos()

            Dim ky As Integer = p.Y * 10 + p.X
            Dim Cel As CellStsStrct = DctCell(ky)
            ActDt = Cel.Cell_Date
            _ChgActD()                  'アクティブ日付属性の変更

            Dim Txt As String = Cel.Cell_Text
            ' InputBox returns an empty string on cancel, so cancelling, like erasing the text,
            ' leaves the stored text unchanged and raises nothing.
            Txt = InputBox(ActDt.ToString("yyyy/MM/dd") & "のデータ", "データ入力", Txt)
            If Txt <> "" Then
                Cel.Cell_Text = Txt
                DctCell(ky) = Cel
                _MakeBackImg(False, ActDt)

                Dim EvtArgs As New OzCellEventArgs
                EvtArgs.CellYM = _YM
                EvtArgs.CellDate = ActDt

                RaiseEvent _CellDoubleClick(Me, EvtArgs)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " _Cell_DragDrop(自分以外へのDrag処理) "

    Private Sub _Cell_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles PB.DragDrop
        Try
            ' Drop coordinates are screen-based; converted into PB's space, they feed _GetCellPos
            ' just as a mouse press does.
            MCX = PB.PointToClient(New Point(e.X, e.Y)).X
            MCY = PB.PointToClient(New Point(e.X, e.Y)).Y

            ' Only the first file of the drop is used.
            Dim fileName() As String = e.Data.GetData(DataFormats.FileDrop, False)
            Dim tmp As String = fileName(0)
            Dim ext As String = Path.GetExtension(tmp).ToLower

            If Array.IndexOf(_ExtList, ext) <> -1 OrElse Array.IndexOf(_SPIExtList, ext) <> -1 Then
                Dim p As Point = _GetCellPos()
                Dim ky As Integer = p.Y * 10 + p.X

                ' A drop on the header gives a negative key, which this test rejects.
                If DctCell.ContainsKey(ky) Then

                    Dim Cel As CellStsStrct = DctCell(ky)
                    ActDt = Cel.Cell_Date
                    _ChgActD()                  'アクティブ日付属性の変更

                    ' _SetForeImage repeats the checks, loads the picture and redraws; the event
                    ' follows whether or not the load succeeded.
                    _SetForeImage(ActDt, tmp)

                    Dim EvtArgs As New OzCellEventArgs
                    EvtArgs.CellYM = _YM
                    EvtArgs.CellFile = tmp
                    EvtArgs.CellDate = ActDt

                    RaiseEvent _CellDropFile(Me, EvtArgs)
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " _Me_DragDrop "

    Private Sub _Me_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Ttl.DragDrop

        Try
            Dim fileName() As String = e.Data.GetData(DataFormats.FileDrop, False)
            Dim tmp As String = fileName(0)
            Dim ext As String = Path.GetExtension(tmp).ToLower

            ' Unlike the cell drop, this one also checks that the file exists; only the first file
            ' counts.
            If File.Exists(tmp) AndAlso (Array.IndexOf(_ExtList, ext) > -1 OrElse Array.IndexOf(_SPIExtList, ext) > -1) Then
                _SetBackImage(tmp)

                Dim EvtArgs As New OzCalendarEventArgs
                EvtArgs.CalendarYM = _YM
                EvtArgs.CalendarFile = tmp

                RaiseEvent _DropBackImageFile(Me, EvtArgs)
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region " _MI_Click "
    Private Sub _MI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_m12.Click, _
                                                                                          MI_m11.Click, _
                                                                                          MI_m10.Click, _
                                                                                          MI_m09.Click, _
                                                                                          MI_m08.Click, _
                                                                                          MI_m07.Click, _
                                                                                          MI_m06.Click, _
                                                                                          MI_m05.Click, _
                                                                                          MI_m04.Click, _
                                                                                          MI_m03.Click, _
                                                                                          MI_m02.Click, _
                                                                                          MI_m01.Click, _
                                                                                          MI_p01.Click, _
                                                                                          MI_p02.Click, _
                                                                                          MI_p03.Click, _
                                                                                          MI_p04.Click, _
                                                                                          MI_p05.Click, _
                                                                                          MI_p06.Click, _
                                                                                          MI_p07.Click, _
                                                                                          MI_p08.Click, _
                                                                                          MI_p09.Click, _
                                                                                          MI_p10.Click, _
                                                                                          MI_p11.Click, _
                                                                                          MI_p12.Click

        Try
            ' The item text, written as yyyy/MM by _CMS_Opening, loses its slash and parses as the
            ' yyyyMM integer _YM expects.
            Dim wrk As Integer = CType(CType(sender, ToolStripMenuItem).Text.Replace("/", ""), Integer)
            _YM = wrk

            Dim EvtArgs As New OzCalendarEventArgs
            EvtArgs.CalendarYM = wrk

            ' Only _MonthChanged is raised, after the rebuild.
            RaiseEvent _MonthChanged(Me, EvtArgs)
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

#Region " CMS_Opening "

    Private Sub _CMS_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS.Opening
        Try
            ' The item texts are rebuilt from the shown month each time the menu opens.
            Dim CalDt As DateTime = DateValue(WorkYear.ToString & "/" & WorkMonth.ToString & "/1")
            Dim ItemDt As DateTime

            ' m01 to m12 lie 1 to 12 months back and p01 to p12 lie 1 to 12 months ahead. DateAdd
            ' carries across years, so from month 2, three months back gives month 11 of the year
            ' before. Two-digit months keep the parse in _MI_Click exact.
            ItemDt = DateAdd(DateInterval.Month, -1, CalDt)
            MI_m01.Text = ItemDt.Year.ToString & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -2, CalDt)
            MI_m02.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -3, CalDt)
            MI_m03.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -4, CalDt)
            MI_m04.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -5, CalDt)
            MI_m05.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -6, CalDt)
            MI_m06.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -7, CalDt)
            MI_m07.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -8, CalDt)
            MI_m08.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -9, CalDt)
            MI_m09.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -10, CalDt)
            MI_m10.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -11, CalDt)
            MI_m11.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, -12, CalDt)
            MI_m12.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")

            ItemDt = DateAdd(DateInterval.Month, 1, CalDt)
            MI_p01.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 2, CalDt)
            MI_p02.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 3, CalDt)
            MI_p03.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 4, CalDt)
            MI_p04.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 5, CalDt)
            MI_p05.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 6, CalDt)
            MI_p06.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 7, CalDt)
            MI_p07.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 8, CalDt)
            MI_p08.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 9, CalDt)
            MI_p09.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 10, CalDt)
            MI_p10.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 11, CalDt)
            MI_p11.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")
            ItemDt = DateAdd(DateInterval.Month, 12, CalDt)
            MI_p12.Text = ItemDt.Year & "/" & ItemDt.Month.ToString("00")

        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

End Class
