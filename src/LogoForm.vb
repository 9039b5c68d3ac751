' Lets the user pick a logo image, shows a preview, decides whether the file can be sent unchanged
' or must be converted first, writes the converted temp file and asks the owner to transfer it.
' Loading runs from cboSelFile or cmdOpen through ImageFileView, which fills m_SelPicInfo and
' sizes LdView. TransOptionInit then chooses between the original and a converted file,
' MakeTempImageFile and SaveImageFile write the temp file, and DispTransImageFileSize shows its
' size. cmdTrans raises VRTUserAction with the file GetLogoFName names. Profile and AppCtlInf must
' be set before the form loads, and LocalProc keeps every handler from running nested.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility

Public Class LogoForm

    Inherits System.Windows.Forms.Form

    'ロゴ加工処理で発生する可能性のあるエラー
    ''' <summary>
    ''' LEAD error codes, matched against Err.Number in ImageFileView and SaveImageFile.
    ''' </summary>
    Public Enum LEAD_ERROR
        LERR_FAILURE = 20000 ' failed to perform general types of functions
        LERR_NO_MEMORY = 20001   ' failed to allocate memory for cell objects
        LERR_NO_BITMAP = 20002   ' failed since no image loaded
        LERR_MEMORY_TOO_LOW = 20003   ' failed because not enough memory was available
        LERR_FILE_LSEEK = 20004   ' failed because could not locate tag in file
        LERR_FILE_WRITE = 20005   ' failed because write operation to the disk failed
        LERR_FILE_GONE = 20006   ' failed because the file was not found or did not exist
        LERR_FILE_READ = 20007   ' failed because no data was read when expected
        LERR_INV_FILENAME = 20008   ' failed because invalid characters in the file name
        LERR_FILE_FORMAT = 20009   ' failed because the file had an invalid format
        LERR_FILE_NOT_FOUND = 20010   ' failed because the file does not exist
        LERR_INV_RANGE = 20011   ' failed because of invalid range in function call
        LERR_IMAGE_TYPE = 20012   ' failed because of invalid image state
        LERR_INV_PARAMETER = 20013   ' failed because of invalid parameter in call
        LERR_FILE_OPEN = 20014   ' failed because the file is currently open by another application
        LERR_UNKNOWN_COMP = 20015   ' failed because unknown compression algorithm
        LERR_NOT_SUPPORTED = 20016   ' failed because function or algorithm is not supported
        LERR_NOT_256_COLOR = 20017   ' failed because bitmap must contain 256 colors
        LERR_PRINTER = 20018   ' failed because of miscellaneous printing error
        LERR_CRC_CHECK = 20019   ' failed because of corrupted data
        LERR_QFACTOR = 20020   ' failed because of invalid quality factor
        LERR_TARGAINSTALL = 20021   ' failed because TARGA reader not installed
        LERR_OutputType = 20022   ' failed because bMonochrome cannot be set
        LERR_XORIGIN = 20023   ' failed because lXOrigin cannot be set
        LERR_YORIGIN = 20024   ' failed because lYOrigin cannot be set
        LERR_VIDEOTYPE = 20025   ' failed because vtVideoType cannot be set
        LERR_BITPERPIXEL = 20026   ' failed because bBitsPerPixel cannot be set
        LERR_WINDOWSIZE = 20027   ' failed because of zero window width
        LERR_NORMAL_ABORT = 20028
    End Enum

    ''' <summary>
    ''' Raised to ask the owner to act. The action is LogoTransExecute with a LogoActionEventArgs,
    ''' ViewHelp with the help key, or ViewLogoPasswordSettings.
    ''' </summary>
    Public Delegate Sub VRTUserActionDelegate(ByVal sender As Object, ByVal e As VRTActionEventArgs)
    Public Event VRTUserAction As VRTUserActionDelegate

    ''' <summary>
    ''' The owner answers through the ByRef flag. IsProcessing and IsLogoTransProcessing read it.
    ''' </summary>
    Public Delegate Sub ProcessingStatusDelegate(ByRef Status As Boolean)
    Public Event ProcessingStatus As ProcessingStatusDelegate

    Public Delegate Sub LogoTransProcessingStatusDelegate(ByRef Status As Boolean)
    Public Event LogoTransProcessingStatus As LogoTransProcessingStatusDelegate

    ''' <summary>
    ''' Bits per pixel, passed to LdView.Save, LdWork1.Save and LdWork1.CreateBitmap, and compared
    ''' with nBits and InfoBits.
    ''' </summary>
    Public Const PALETTE_2COLOR As Short = 1
    Public Const PALETTE_16COLOR As Short = 4
    Public Const PALETTE_256COLOR As Short = 8
    Public Const PALETTE_FULLCOLOR As Short = 24

    ''' <summary>
    ''' Passed as option_val to Save for the three JPEG choices; the other formats pass -1.
    ''' </summary>
    Public Const COMMP_QUALITY_PRIORITY As Short = 2
    Public Const COMMP_STANDARD As Short = 10
    Public Const COMMP_RATE_PRIORITY As Short = 45

    ''' <summary>
    ''' Format choices stored in ComboItem.FormatType and mapped by SaveImageFile to a file format,
    ''' bit depth and option. IMG_FORMAT_MAX equals the highest of them.
    ''' </summary>
    Public Const GIF_256COLORS As Short = 1
    Public Const PNG_256COLORS As Short = 2
    Public Const PNG_FULLCOLORS As Short = 3
    Public Const JPG_QUALITY_PRIORITY As Short = 4
    Public Const JPG_COMMP_STANDARD As Short = 5
    Public Const JPG_COMMP_RATE_PRIORITY As Short = 6
    Public Const BMP_2COLORS As Short = 7
    Public Const BMP_16COLORS As Short = 8
    Public Const BMP_256COLORS As Short = 9
    Public Const BMP_FULLCOLORS As Short = 10
    Public Const IMG_FORMAT_MAX As Short = 10

    ''' <summary>
    ''' Left, top, width and height, in pixels (ScaleMode 3), of the box LdView is fitted into.
    ''' ImageFileView shrinks one side to keep the aspect ratio and centres the image along that
    ''' side.
    ''' </summary>
    Private Const IMAGEOFFSETX As Integer = 8
    Private Const IMAGEOFFSETY As Integer = 44
    Private Const IMAGEVIEWX As Integer = 262
    Private Const IMAGEVIEWY As Integer = 200
    ''' <summary>
    ''' &amp;H10000 is 65536 bytes. It is the size limit with run-length encoding. Without it the
    ''' limit is 65532 for SizeLimit64k and 262140 (four times the value, minus 4) otherwise, in
    ''' both cmdTrans and DispTransImageFileSize.
    ''' </summary>
    Private Const MAX_RUNLENGTHENCODING_LOGO_SIZE As Integer = &H10000
    ''' <summary>
    ''' Width and height must be multiples of this when LogoRestrict is MultipleTwo.
    ''' IsMultipleResolutionLimit tests for it and SaveImageFile pads to it.
    ''' </summary>
    Private Const RESOLUTION_MULTIPLES_SIZE As Integer = 2

    ''' <summary>
    ''' Or'ed together as the operation flags of LdWork1.Combine in SaveImageFile.
    ''' </summary>
    Private Const CB_DST_0 As Short = &H20
    Private Const CB_OP_ADD As Short = &H300

    ''' <summary>
    ''' ImageFileView fills this from LdView's file info for the loaded image. TransOptionInit reads
    ''' nFormat, nBits, nCompress, sFileName and blAnimation to decide whether the file can be sent
    ''' unchanged.
    ''' </summary>
    Public Structure SELECT_PICFILE_INFO
        Dim nFormat As Short        '画像ファイルのフォーマット番号
        Dim nLeadWidth As Short     '横幅
        Dim nLeadHeight As Short    '縦幅
        Dim nBits As Short          '階調情報
        Dim nXRes As Short          '横画素密度
        Dim nYRes As Short          '縦画素密度
        Dim nPage As Short          'ページ数
        Dim nSizeDisk As Integer    'ファイルサイズ（バイト数)
        Dim nSizeMem As Integer     'メモリー上のファイルサイズ
        Dim nCompress As String     '圧縮形態
        Dim sFileName As String     'ファイル名

        Dim blAnimation As Boolean  'アニメGIFか否か
    End Structure

    ''' <summary>
    ''' An entry of cmbFormat. ToString supplies the shown text and FormatType holds one of the
    ''' GIF_, PNG_, JPG_ or BMP_ constants. Because it is a structure, CType(SelectedItem,
    ''' ComboItem) yields a copy, so changing that copy's FormatType leaves the item in the list
    ''' unchanged.
    ''' </summary>
    Private Structure ComboItem
        Public ItemText As String
        Public FormatType As Integer

        Public Overrides Function ToString() As String
            Return Me.ItemText
        End Function

        Public Sub New(ByVal Name As String, ByVal Type As Integer)
            ItemText = Name
            FormatType = Type
        End Sub
    End Structure

    ''' <summary>
    ''' True while cmdOpen_Click runs, so cboSelFile_SelectedIndexChanged skips reloading the image
    ''' cmdOpen_Click has already loaded.
    ''' </summary>
    Private m_cmdOpenProc As Boolean
    Private m_SelPicInfo As SELECT_PICFILE_INFO
    ''' <summary>
    ''' Base temp path. The converted files are this name plus .gif, .png, .jpg or .bmp, and
    ''' FormClosing deletes all four.
    ''' </summary>
    Private m_LogoTempFName As String
    Private m_LogoFileOpenPath As String
    Private m_PreviewForm As LogoPreviewForm = Nothing

    Private m_AppCtlInf As AppControlInfo = Nothing
    Private m_Profile As ProfileModel = Nothing
    Private m_Resources As New ResourceAccess("VirtualRemoteTool")

    Public Property cmdOpenProc() As Boolean
        Set(ByVal Value As Boolean)
            m_cmdOpenProc = Value
        End Set
        Get
            cmdOpenProc = m_cmdOpenProc
        End Get
    End Property

    Public Property SelPicInfo() As SELECT_PICFILE_INFO
        Set(ByVal Value As SELECT_PICFILE_INFO)
            m_SelPicInfo = Value
        End Set
        Get
            SelPicInfo = m_SelPicInfo
        End Get
    End Property

    Public Property LogoTempFName() As String
        Set(ByVal Value As String)
            m_LogoTempFName = Value
        End Set
        Get
            LogoTempFName = m_LogoTempFName
        End Get
    End Property

    Public Property LogoFileOpenPath() As String
        Set(ByVal Value As String)
            m_LogoFileOpenPath = Value
        End Set
        Get
            LogoFileOpenPath = m_LogoFileOpenPath
        End Get
    End Property

    Public Property PreviewForm() As LogoPreviewForm
        Set(ByVal Value As LogoPreviewForm)
            m_PreviewForm = Value
        End Set
        Get
            PreviewForm = m_PreviewForm
        End Get
    End Property

    Public Property AppCtlInf() As AppControlInfo
        Set(ByVal Value As AppControlInfo)
            m_AppCtlInf = Value
        End Set
        Get
            AppCtlInf = m_AppCtlInf
        End Get
    End Property

    Public Property Profile() As ProfileModel
        Set(ByVal Value As ProfileModel)
            m_Profile = Value
        End Set
        Get
            Profile = m_Profile
        End Get
    End Property

    ''' <summary>
    ''' Asks the owner through ProcessingStatus whether other work is running; the handler sets the
    ''' ByRef flag. With no handler attached the flag stays False, so the form counts as idle.
    ''' </summary>
    Private ReadOnly Property IsProcessing() As Boolean
        Get
            Dim Status As Boolean
            RaiseEvent ProcessingStatus(Status)
            IsProcessing = Status
        End Get
    End Property

    ''' <summary>
    ''' Same pattern for a running logo transfer. Nearly every handler, and FormClosing for a user
    ''' close, returns early while it is True.
    ''' </summary>
    Private ReadOnly Property IsLogoTransProcessing() As Boolean
        Get
            Dim Status As Boolean
            RaiseEvent LogoTransProcessingStatus(Status)
            IsLogoTransProcessing = Status
        End Get
    End Property

    ''' <summary>
    ''' Each event handler returns at once while this is set, sets it for its own work and clears it
    ''' on each exit path. This keeps handlers raised by DoEvents, message boxes or SelectedIndex
    ''' assignments from running nested.
    ''' </summary>
    Private m_LocalProc As Boolean
    Public Property LocalProc() As Boolean
        Get
            Return m_LocalProc
        End Get
        Set(ByVal value As Boolean)
            m_LocalProc = value
        End Set
    End Property

    ''' <summary>
    ''' Native routines that take a 4-bytes-per-pixel buffer of w by h pixels. MakeTempImageFile
    ''' calls countcolor first, calls makelogo2 when the count is 2 and makelogo otherwise, and
    ''' treats the return value as the number of bytes to copy back out of the same buffer.
    ''' </summary>
    Public Declare Function makelogo Lib "logo.dll" (ByVal data As IntPtr, ByVal w As Integer, ByVal h As Integer, _
                                                     ByVal location As Integer, ByVal protect As Integer) As Integer
    Public Declare Function makelogo2 Lib "logo.dll" (ByVal data As IntPtr, ByVal w As Integer, ByVal h As Integer, _
                                                      ByVal location As Integer, ByVal protect As Integer) As Integer
    Public Declare Function countcolor Lib "logo.dll" (ByVal data As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化情報設定
        m_cmdOpenProc = False
        m_SelPicInfo = Nothing
        m_LogoTempFName = Nothing
        m_LogoFileOpenPath = Nothing
        m_PreviewForm = Nothing
        m_LocalProc = False
    End Sub

    ''' <summary>
    ''' Builds the format list, reads the file history and puts the controls in their no-image
    ''' state. The option buttons, format combo, preview and transfer stay disabled until an image
    ''' loads in cboSelFile_SelectedIndexChanged.
    ''' </summary>
    Private Sub LogoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim itm As ComboItem
        '画面項目名の設定
        ' CommonFontName, CommonFontSize
        Dim objFont As Font = New Font(m_Resources.GetString("CommonFontName"), Single.Parse(m_Resources.GetString("CommonFontSize")), FontStyle.Regular)
        CommonLib.FormFontInit(Me, objFont)
        Me.StartPosition = FormStartPosition.Manual
        ' Reads Me.Owner.Location, so the form must be shown with an owner set.
        CommonLib.FormCenteringPoint(Me, Me.Owner.Location)

        fraLogoProc.Text = ""
        lblTransSizeD.Text = ""

        ' Without run-length encoding, the Jpeg support type offers only JPEG; otherwise the full
        ' list. The order of the Add calls sets the combo order.
        If Not Profile.Func.UseLogoRunLengthEncoding _
                AndAlso Profile.Func.LogoSupportImageType = ImageSupportType.Jpeg Then
            itm = New ComboItem( _
                    m_Resources.GetString("RES_12107"), JPG_COMMP_STANDARD)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12108"), JPG_QUALITY_PRIORITY)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12109"), JPG_COMMP_RATE_PRIORITY)
            cmbFormat.Items.Add(itm)
        Else
            itm = New ComboItem( _
                    m_Resources.GetString("RES_12103"), BMP_2COLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12104"), BMP_16COLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12105"), BMP_256COLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12106"), BMP_FULLCOLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12107"), JPG_COMMP_STANDARD)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12108"), JPG_QUALITY_PRIORITY)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12109"), JPG_COMMP_RATE_PRIORITY)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12110"), PNG_256COLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12111"), PNG_FULLCOLORS)
            cmbFormat.Items.Add(itm)

            itm = New ComboItem( _
                    m_Resources.GetString("RES_12112"), GIF_256COLORS)
            cmbFormat.Items.Add(itm)
        End If

        LdView.UnlockSupport(1, "YOUR_LEAD_UNLOCK_KEY")

        ' Must run before any image is loaded, because every temp file name is built from it.
        LogoTempFName = CommonLib.TempPathFname("logo.tmp")
        LogoParamLoad()

        ' With run-length encoding the converted 256-color BMP is the only choice. Option 1 is
        ' checked and the combo moves to the BMP_256COLORS entry, which only the full list built
        ' above contains.
        If Profile.Func.UseLogoRunLengthEncoding Then
            _optType_1.Checked = True
            Dim indx As Integer
            ' Finds the entry by its type rather than by position, so reordering the Add calls
            ' above still selects the right item.
            For indx = 0 To cmbFormat.Items.Count
                itm = CType(cmbFormat.Items.Item(indx), ComboItem)
                If itm.FormatType = BMP_256COLORS Then
                    Exit For
                End If
            Next indx
            cmbFormat.SelectedIndex = indx
        Else
            _optType_0.Checked = True
        End If

        If Profile.Func.LogoPasswordSettings Then
            btnPasswordSettings.Visible = True
        Else
            btnPasswordSettings.Visible = False
        End If
        ' All conversion controls start disabled. cboSelFile_SelectedIndexChanged enables them
        ' once LdView holds a bitmap.
        _optType_0.Enabled = False
        _optType_1.Enabled = False
        cmbFormat.Enabled = False
        cmdPreview.Enabled = False
        cmdTrans.Enabled = False

        ' LdView is the visible preview. LdWork1 and LdWork2 stay hidden and serve only as scratch
        ' bitmaps for the even-size padding in SaveImageFile.
        LdView.ScaleMode = 3
        LdView.Left = IMAGEOFFSETX
        LdView.Top = IMAGEOFFSETY
        LdView.Width = IMAGEVIEWX
        LdView.Height = IMAGEVIEWY
        '縦横比を保った状態で幅または高さを自動調整する
        LdView.PaintDither = 1
        LdView.PaintPalette = 0
        LdView.AutoRepaint = True
        LdView.CtlAutoSize = False
        LdView.AutoSetRects = True
        LdView.PaintSizeMode = 1
        LdView.Enabled = False

        LdWork1.ScaleMode = 3
        LdWork1.BorderStyle = 0
        LdWork1.Enabled = False
        LdWork1.Visible = False
        LdWork2.ScaleMode = 3
        LdWork2.BorderStyle = 0
        LdWork2.Enabled = False
        LdWork2.Visible = False
    End Sub

    ''' <summary>
    ''' A user close is refused while a transfer or a local step runs; closes for other reasons go
    ''' ahead. On close the four temp files are removed and the file history is written back to
    ''' AppCtlInf.
    ''' </summary>
    Private Sub LogoForm_FormClosing(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles MyBase.FormClosing

        If (e.CloseReason = CloseReason.UserClosing) AndAlso (IsLogoTransProcessing) Then
            e.Cancel = True
            Exit Sub
        End If

        If (e.CloseReason = CloseReason.UserClosing) AndAlso (LocalProc) Then
            e.Cancel = True
            Exit Sub
        End If
        ' Set so that any handler fired during cleanup does nothing.
        LocalProc = True
        '一時ファイルのクリア
        DeleteLogoTempFile(LogoTempFName & ".jpg")
        DeleteLogoTempFile(LogoTempFName & ".bmp")
        DeleteLogoTempFile(LogoTempFName & ".png")
        DeleteLogoTempFile(LogoTempFName & ".gif")

        LogoParamSave()
        LocalProc = False
    End Sub

    ''' <summary>
    ''' Loads the chosen history file, decides the send mode and writes the temp file. If the file
    ''' cannot be shown or converted, it is removed from the history list and the view is cleared.
    ''' </summary>
    Private Sub cboSelFile_SelectedIndexChanged(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
            Handles cboSelFile.SelectedIndexChanged
        ' Static, so the value survives between calls. It is reset to -1 on every exit.
        Static PrevIndex As Integer = -1
        Dim fname As String

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        ' Setting SelectedIndex to -1, as DeleteViewImage and cmdOpen_Click do, raises this
        ' handler; nothing is loaded in that case.
        If cboSelFile.SelectedIndex < 0 Then
            Exit Sub
        End If
        LocalProc = True
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        PrevIndex = cboSelFile.SelectedIndex

        fname = VB6.GetItemString(cboSelFile, PrevIndex)
        ' cmdOpen_Click has already loaded the file before selecting it, so it is not loaded a
        ' second time.
        If Not cmdOpenProc Then
            ' Lets the combo repaint before the load. LocalProc keeps any events that DoEvents
            ' dispatches from nesting.
            System.Windows.Forms.Application.DoEvents()
            ImageFileView(fname)
        End If

        ' ImageFileView leaves LdView.Bitmap at 0 when the file could not be loaded, because it
        ' clears the bitmap before loading.
        If LdView.Bitmap > 0 Then
            ' With run-length encoding these stay disabled, since TransOptionInit fixes the
            ' choice.
            If Not Profile.Func.UseLogoRunLengthEncoding Then
                _optType_0.Enabled = True
                _optType_1.Enabled = True
                cmbFormat.Enabled = True
            End If
            cmdPreview.Enabled = True
            cmdTrans.Enabled = True

            ' Must come before MakeTempImageFile, because it sets the option button and the
            ' cmbFormat selection that decide which temp file gets written.
            TransOptionInit()

            If Not MakeTempImageFile() Then
                '変換用一時ファイルの作成に失敗した場合は
                'ファイル表示をクリアする
                cboSelFile.Items.RemoveAt(PrevIndex)
                Call DeleteViewImage()
                PrevIndex = -1
                Me.Cursor = System.Windows.Forms.Cursors.Default
                LocalProc = False
                Exit Sub
            End If
            DispTransImageFileSize()

            If Not Profile.Func.UseLogoRunLengthEncoding Then
                If _optType_0.Checked Then
                    cmbFormat.Enabled = False
                Else
                    cmbFormat.Enabled = True
                End If
            End If

            'この処理の中でイベント発生すれば戻す
            If PrevIndex <> cboSelFile.SelectedIndex Then
                If PrevIndex <= cboSelFile.Items.Count - 1 Then
                    cboSelFile.SelectedIndex = PrevIndex
                End If
            End If
        Else
            ' A file that no longer loads is dropped from the history.
            cboSelFile.Items.RemoveAt(PrevIndex)
            Call DeleteViewImage()
        End If

        PrevIndex = -1
        Me.Cursor = System.Windows.Forms.Cursors.Default
        LocalProc = False
    End Sub

    ''' <summary>
    ''' Rewrites the temp file in the newly selected format and refreshes the size label. On an
    ''' error it shows LOGO_ERR3 and clears the view.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As System.Object, _
                                                   ByVal e As System.EventArgs) _
        Handles cmbFormat.SelectedIndexChanged
        Dim sTitle As String

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If

        On Error GoTo Err_Catch
        LocalProc = True

        If LdView.Bitmap > 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            If Not MakeTempImageFile() Then
                '変換用一時ファイルの作成に失敗した場合は
                'ファイル表示をクリアする
                Call DeleteViewImage()
                Me.Cursor = System.Windows.Forms.Cursors.Default
                LocalProc = False
                Exit Sub
            End If
            DispTransImageFileSize()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        LocalProc = False
        Exit Sub

Err_Catch:
        sTitle = m_Resources.GetString("CommonAppName")
        MessageBox.Show(m_Resources.GetString("LOGO_ERR3"), sTitle, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Call DeleteViewImage()

        LocalProc = False
        ' Resume Next continues at the statement after the one that raised the error, so the rest
        ' of the normal path still runs.
        Resume Next
    End Sub

    ''' <summary>
    ''' Option 0 sends the original file. When the image breaks the even-size rule the original
    ''' cannot be used as is, so a JPEG temp file at standard compression is written instead. The
    ''' combo is disabled because the format choice does not apply to option 0.
    ''' </summary>
    Private Sub _optType_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optType_0.Click
        Console.WriteLine("_optType_0_Click")

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        If IsMultipleResolutionLimit() Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            If Not MakeTempImageFile(True) Then
                '変換用一時ファイルの作成に失敗した場合は
                'ファイル表示をクリアする
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Call DeleteViewImage()
                LocalProc = False
                Exit Sub
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        DispTransImageFileSize()

        If Not Profile.Func.UseLogoRunLengthEncoding Then
            cmbFormat.Enabled = False
        End If
        LocalProc = False
    End Sub

    ''' <summary>
    ''' Option 1 sends a temp file converted to the combo's format. The file is rebuilt here only
    ''' under the even-size rule. Otherwise it was already written when the image loaded or when the
    ''' format changed.
    ''' </summary>
    Private Sub _optType_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _optType_1.Click
        Console.WriteLine("_optType_1_Click")

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        If Me.IsMultipleResolutionLimit() Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            If Not MakeTempImageFile() Then
                '変換用一時ファイルの作成に失敗した場合は
                'ファイル表示をクリアする
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Call DeleteViewImage()
                LocalProc = False
                Exit Sub
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        DispTransImageFileSize()

        If Not Profile.Func.UseLogoRunLengthEncoding Then
            cmbFormat.Enabled = True
        End If
        LocalProc = False
    End Sub

    ''' <summary>
    ''' Shows the file dialog and accepts only the bmp, gif, jpe, jpeg, jpg and png extensions, in
    ''' any case. It loads the image, puts its path at the top of the history list, then selects it
    ''' so that cboSelFile_SelectedIndexChanged carries out the rest of the setup.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        Dim src_file As String
        Dim ext As String

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        cmdOpenProc = True
        src_file = SelectImageFile(0)
        If src_file = "" Then
            cmdOpenProc = False
            LocalProc = False
            Exit Sub
        End If

        Dim indx As Short

        ' ParsePath returns "" for a file with no extension, and "" fails the check below.
        ext = ParsePath(src_file, 3)
        ext = ext.ToLower()
        If Not (ext = "bmp" Or ext = "gif" Or ext = "jpe" Or ext = "jpeg" Or _
                ext = "jpg" Or ext = "png") Then
            Dim sTitle As String
            Dim strMsg As String

            sTitle = m_Resources.GetString("CommonAppName")
            strMsg = m_Resources.GetString("LOGO_ERR7")
            MessageBox.Show(strMsg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cmdOpenProc = False
            LocalProc = False
            Exit Sub
        End If

        ' Lets the form repaint after the dialog closes and before the possibly slow load.
        System.Windows.Forms.Application.DoEvents()
        ImageFileView(src_file)

        If LdView.Bitmap > 0 Then
            ' An existing entry with the same path, compared without regard to case, is removed
            ' first, so each file appears only once.
            For indx = 0 To cboSelFile.Items.Count - 1
                If StrComp(VB6.GetItemString(cboSelFile, indx), src_file, CompareMethod.Text) = 0 Then
                    cboSelFile.Items.RemoveAt(indx)
                    Exit For
                End If
            Next
            ' Keeps the history at ten entries: when ten are present the last one is dropped
            ' before the insert.
            If cboSelFile.Items.Count = 10 Then
                cboSelFile.Items.RemoveAt(9)
            End If

            cboSelFile.Items.Insert(0, src_file)

            '「cboSelFile_SelectedIndexChanged」が処理されるようにペイントをOn/Off
            LocalProc = False
            ' Mono raises SelectedIndexChanged only when the index changes, so it passes -1 first.
            cboSelFile.SelectedIndex = -1
            cboSelFile.SelectedIndex = 0
        Else
            ' Loading failed, so the view is cleared and the history is left unchanged.
            Call DeleteViewImage()
        End If
        cmdOpenProc = False
        LocalProc = False
    End Sub

    ''' <summary>
    ''' With run-length encoding the preview shows the source file rather than the temp BMP that
    ''' MakeTempImageFile replaced with logo.dll output. Otherwise it shows the file GetLogoFName
    ''' would send. A missing file gives LOGO_ERR13 with the path appended.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreview.Click
        Dim fname As String

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        If Profile.Func.UseLogoRunLengthEncoding Then
            fname = SelPicInfo.sFileName
        Else
            fname = GetLogoFName()
        End If

        If Not File.Exists(fname) Then
            Dim sTitle As String
            Dim strMsg As String
            sTitle = m_Resources.GetString("CommonAppName")
            strMsg = CommonLib.AppendStringMsg(m_Resources.GetString("LOGO_ERR13"), fname)
            MessageBox.Show(strMsg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LocalProc = False
            Exit Sub
        End If

        ' ShowDialog blocks until the preview closes. The preview is then disposed and the
        ' reference cleared.
        PreviewForm = New LogoPreviewForm
        PreviewForm.ViewFileName = fname
        PreviewForm.ShowDialog(Me)
        PreviewForm.Dispose()
        PreviewForm = Nothing
        LocalProc = False
    End Sub

    ''' <summary>
    ''' Checks the file to send and hands it to the owner. It refuses, with a message, when the file
    ''' is missing, too large or of a type the profile does not support. It also stops without a
    ''' message when the form or owner is busy or no image is loaded. Otherwise it raises
    ''' VRTUserAction with LogoTransExecute and a LogoActionEventArgs.
    ''' </summary>
    Private Sub cmdTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrans.Click
        Dim args As VRTActionEventArgs
        Dim msg As String
        Dim sTitle As String
        Dim fname As String
        Dim fname_ext As String
        Dim fsize As Long
        Dim MaxImageSize As Long
        Dim param As LogoActionEventArgs

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If IsProcessing Then
            Exit Sub
        End If
        If LdView.Bitmap = 0 Then Exit Sub

        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        sTitle = m_Resources.GetString("CommonAppName")
        msg = Nothing

        fname = GetLogoFName()
        If Not System.IO.File.Exists(fname) Then
            msg = CommonLib.AppendStringMsg(m_Resources.GetString("LOGO_ERR13"), fname)
            MessageBox.Show(msg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LocalProc = False
            Exit Sub
        End If

        ' Example: without run-length encoding and with SizeLimit64k, a 65533-byte file exceeds
        ' 65532 and is refused. Without that setting the limit is 262140. With run-length encoding
        ' a 65536-byte file still passes.
        fsize = GetImageFileSize(fname)
        If Profile.Func.UseLogoRunLengthEncoding Then
            MaxImageSize = MAX_RUNLENGTHENCODING_LOGO_SIZE
        Else
            If Profile.SubFunc.LogoSupportImageSize = LogoSupportImageSize.SizeLimit64k Then
                MaxImageSize = MAX_RUNLENGTHENCODING_LOGO_SIZE - 4
            Else
                MaxImageSize = (MAX_RUNLENGTHENCODING_LOGO_SIZE * 4) - 4
            End If
        End If
        If fsize > MaxImageSize Then
            msg = CommonLib.AppendStringMsg(m_Resources.GetString("LOGO_ERR17"), MaxImageSize.ToString)
            MessageBox.Show(msg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LocalProc = False
            Exit Sub
        End If

        ' With run-length encoding the file is always the 256-color BMP, so no type check is
        ' needed.
        If Not Profile.Func.UseLogoRunLengthEncoding Then
            ' Names not in this list fall through to the extension branch. A temp name from
            ' GetLogoFName ends in .gif, .png, .jpg or .bmp, which gives the type directly.
            fname_ext = ParsePath(fname, 0)
            Select Case fname_ext
                Case "LogoBmp.tmp"
                    fname_ext = "bmp"
                Case "LogoJpg.tmp"
                    fname_ext = "jpg"
                Case "LogoPng.tmp"
                    fname_ext = "png"
                Case "LogoGif.tmp"
                    fname_ext = "gif"
                Case Else
                    fname_ext = ParsePath(fname, 3)
            End Select
            fname_ext = fname_ext.ToLower()
            ' An extension not listed here, such as jpe from an original file, passes without a
            ' support check.
            Select Case fname_ext
                Case "bmp"
                    If Not IsPjSupportBMP() Then
                        MessageBox.Show(m_Resources.GetString("MsgLogoBmpFormatNotSupport"), sTitle, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LocalProc = False
                        Exit Sub
                    End If
                Case "jpg", "jpeg"
                    If Not IsPjSupportJPEG() Then
                        MessageBox.Show(m_Resources.GetString("RES_12114"), sTitle, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LocalProc = False
                        Exit Sub
                    End If
                Case "png"
                    If Not IsPjSupportPNG() Then
                        MessageBox.Show(m_Resources.GetString("RES_12115"), sTitle, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LocalProc = False
                        Exit Sub
                    End If
                Case "gif"
                    If Not IsPjSupportGIF() Then
                        MessageBox.Show(m_Resources.GetString("RES_12116"), sTitle, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        LocalProc = False
                        Exit Sub
                    End If
            End Select
        End If

        param = New LogoActionEventArgs
        param.ImageFile = GetLogoFName()
        param.BitmapWidth = LdView.BitmapWidth
        param.BitmapHeight = LdView.BitmapHeight
        param.RunLengthEncoding = Profile.Func.UseLogoRunLengthEncoding
        '操作起動のイベント発生
        args = New VRTActionEventArgs
        args.UserAction = VRTActionEventArgs.Action.LogoTransExecute
        args.Param = param
        ' The handler runs synchronously, and LocalProc stays set until it returns.
        RaiseEvent VRTUserAction(Me, args)

        LocalProc = False
    End Sub

    ''' <summary>
    ''' Closes only when no local step or transfer is running. FormClosing does the cleanup.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        If LocalProc Then
            Exit Sub
        End If

        If Not IsLogoTransProcessing Then
            Me.Close()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Dim param As String
        Dim args As VRTActionEventArgs

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True

        param = m_Resources.GetString("ViewHelpLogo")
        '操作起動のイベント発生
        args = New VRTActionEventArgs
        args.UserAction = VRTActionEventArgs.Action.ViewHelp
        args.Param = param
        RaiseEvent VRTUserAction(Me, args)
        LocalProc = False
    End Sub

    Private Sub btnPasswordSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasswordSettings.Click
        Dim args As VRTActionEventArgs

        If IsLogoTransProcessing Then
            Exit Sub
        End If
        If IsProcessing Then
            Exit Sub
        End If
        If LocalProc Then
            Exit Sub
        End If
        LocalProc = True
        '操作起動のイベント発生
        args = New VRTActionEventArgs
        args.UserAction = VRTActionEventArgs.Action.ViewLogoPasswordSettings
        RaiseEvent VRTUserAction(Me, args)

        LocalProc = False
    End Sub

    ''' <summary>
    ''' Copies the saved file history into cboSelFile using 1-based slots up to LogoSelCnt and skips
    ''' slots that return Nothing. It also restores the last open folder.
    ''' </summary>
    Private Sub LogoParamLoad()
        Dim fname As String
        Dim indx As Integer

        For indx = 1 To AppCtlInf.AppOption.Hist.LogoSelCnt
            fname = AppCtlInf.AppOption.Hist.GetLogoImgFile(indx)
            If fname IsNot Nothing Then
                cboSelFile.Items.Add(fname)
            End If
        Next indx
        LogoFileOpenPath = AppCtlInf.AppOption.Hist.LogoFileOpenPath
    End Sub
    ''' <summary>
    ''' Writes the combo's entries back as history slots 1 to Count. Each combo index is one less
    ''' than its slot number.
    ''' </summary>
    Private Sub LogoParamSave()
        Dim fname As String
        Dim indx As Integer

        AppCtlInf.AppOption.Hist.LogoSelCnt = cboSelFile.Items.Count
        For indx = 1 To AppCtlInf.AppOption.Hist.LogoSelCnt
            fname = VB6.GetItemString(cboSelFile, indx - 1)
            If fname IsNot Nothing Then
                AppCtlInf.AppOption.Hist.SetLogoImgFile(indx, fname)
            End If
        Next indx
        AppCtlInf.AppOption.Hist.LogoFileOpenPath = LogoFileOpenPath
    End Sub

    ''' <summary>
    ''' Shows the size of the file that would be sent, in the LOGO_WIN6 unit. The label turns red
    ''' when the size exceeds the same limit cmdTrans enforces. A zero size leaves the label empty,
    ''' and a missing file also shows GetImageFileSize's LOGO_ERR1 message.
    ''' </summary>
    Private Sub DispTransImageFileSize()
        Dim fname As String
        Dim fsize As Long
        Dim MaxImageSize As Long

        If LdView.Bitmap = 0 Then
            lblTransSizeD.Text = ""
            lblTransSizeD.ForeColor = System.Drawing.SystemColors.WindowText
            Exit Sub
        End If

        fname = GetLogoFName()

        If fname = "" Then
            fsize = 0
        Else
            fsize = GetImageFileSize(fname)
        End If
        If fsize = 0 Then
            lblTransSizeD.Text = ""
        Else
            lblTransSizeD.Text = fsize.ToString & " " & m_Resources.GetString("LOGO_WIN6")
        End If
        If Profile.Func.UseLogoRunLengthEncoding Then
            MaxImageSize = MAX_RUNLENGTHENCODING_LOGO_SIZE
        Else
            If Profile.SubFunc.LogoSupportImageSize = LogoSupportImageSize.SizeLimit64k Then
                MaxImageSize = MAX_RUNLENGTHENCODING_LOGO_SIZE - 4
            Else
                MaxImageSize = (MAX_RUNLENGTHENCODING_LOGO_SIZE * 4) - 4
            End If
        End If
        If fsize > MaxImageSize Then
            lblTransSizeD.ForeColor = System.Drawing.Color.Red
        Else
            lblTransSizeD.ForeColor = System.Drawing.SystemColors.WindowText
        End If
    End Sub

    ''' <summary>
    ''' Names the file that cmdTrans and the preview use. With run-length encoding it is always the
    ''' temp BMP. With option 0 it is the source file unless the even-size rule applies. Otherwise
    ''' it is the temp name with the extension for cmbFormat's type; for example, PNG_FULLCOLORS
    ''' gives LogoTempFName &amp; ".png". An unknown type returns Nothing.
    ''' </summary>
    Private Function GetLogoFName() As String
        Dim item As ComboItem
        Dim fname As String

        fname = Nothing
        If Profile.Func.UseLogoRunLengthEncoding Then
            fname = LogoTempFName & ".bmp"
            Return fname
        End If

        If _optType_0.Checked AndAlso Not IsMultipleResolutionLimit() Then
            fname = SelPicInfo.sFileName
        Else
            item = CType(cmbFormat.SelectedItem, ComboItem)
            Select Case item.FormatType
                Case GIF_256COLORS
                    fname = LogoTempFName & ".gif"
                Case PNG_256COLORS, PNG_FULLCOLORS
                    fname = LogoTempFName & ".png"
                Case JPG_QUALITY_PRIORITY, _
                        JPG_COMMP_STANDARD, JPG_COMMP_RATE_PRIORITY
                    fname = LogoTempFName & ".jpg"
                Case BMP_2COLORS, BMP_16COLORS, BMP_256COLORS, BMP_FULLCOLORS
                    fname = LogoTempFName & ".bmp"
                Case Else
            End Select
        End If
        Return fname
    End Function

    ''' <summary>
    ''' Decides, for a freshly loaded image, whether it can be sent unconverted. With run-length
    ''' encoding it forces option 1 and BMP 256 colors. Otherwise it preselects JPEG standard
    ''' compression and checks the loaded format against its extension and the profile. Any failing
    ''' check sets chkResult to -1, which disables option 0, forces conversion and tells the user.
    ''' </summary>
    Private Sub TransOptionInit()
        Dim fext As String
        Dim indx As Short
        Dim chkResult As Short
        Dim msg As String
        Dim sTitle As String

        fext = ParsePath(SelPicInfo.sFileName, 3)
        fext = fext.ToLower()

        If Profile.Func.UseLogoRunLengthEncoding Then
            _optType_0.Enabled = False
            _optType_1.Enabled = False
            _optType_1.Checked = True
            For indx = 0 To cmbFormat.Items.Count
                If CType(cmbFormat.Items.Item(indx), ComboItem).FormatType = BMP_256COLORS Then
                    Exit For
                End If
            Next indx
            cmbFormat.SelectedIndex = indx
            cmbFormat.Enabled = False
        Else
            _optType_0.Enabled = True
            _optType_1.Enabled = True
            For indx = 0 To cmbFormat.Items.Count
                If CType(cmbFormat.Items.Item(indx), ComboItem).FormatType = JPG_COMMP_STANDARD Then
                    Exit For
                End If
            Next indx
            cmbFormat.SelectedIndex = indx
            cmbFormat.Enabled = True

            chkResult = 0
            ' Codes 6, 2 and 75 are the ones SaveImageFile writes for BMP, GIF and PNG, and 23 is
            ' the one it writes for JPEG.
            Select Case SelPicInfo.nFormat
                Case 6, 14, 74
                    If fext <> "bmp" Then
                        chkResult = -1
                    End If
                    If Not IsPjSupportBMP() Then
                        chkResult = -1
                    End If

                ' A JPEG is sent as is only if it is 24-bit, not progressive and named .jpg or
                ' .jpeg. An 8-bit JPEG or a .jpe file is therefore converted.
                Case 10, 23, 21, 11, 24, 22, 82, 98
                    chkResult = -1
                    If SelPicInfo.nBits = PALETTE_FULLCOLOR And _
                       SelPicInfo.nCompress <> "Progressive JPEG" And _
                       (fext = "jpg" Or fext = "jpeg") Then
                        chkResult = 0
                    End If
                    If Not IsPjSupportJPEG() Then
                        chkResult = -1
                    End If

                ' A PNG that CheckInterlacePng reports as interlaced must be converted.
                Case 75
                    '   -   形式(PNG)・・・・・PNGのPJ
                    If CheckInterlacePng(SelPicInfo.sFileName) Then
                        chkResult = -1
                    End If
                    If fext <> "png" Then
                        chkResult = -1
                    End If
                    If Not IsPjSupportPNG() Then
                        chkResult = -1
                    End If

                ' Animated GIFs and GIFs that CheckInterlaceGif reports as interlaced are
                ' converted.
                Case 2
                    '   -   形式(アニメ GIF)・・・・・アニメGIFのPJ
                    '   -   形式(GIF）・・・・・GIFまたはアニメGIFのPJ
                    If SelPicInfo.blAnimation Or CheckInterlaceGif(SelPicInfo.sFileName) Then
                        chkResult = -1
                    End If
                    If fext <> "gif" Then
                        chkResult = -1
                    End If
                    If Not IsPjSupportGIF() Then
                        chkResult = -1
                    End If

                ' Any other format code is always converted.
                Case Else
                    chkResult = -1
            End Select
            ' chkResult 0 means the original passes. Option 0 is checked and the combo disabled,
            ' so GetLogoFName returns the source file.
            If chkResult = 0 Then
                _optType_0.Checked = True
                cmbFormat.Enabled = False
            Else
                ' Option 0 is disabled for this image, so the user cannot pick an original that
                ' failed the checks.
                _optType_0.Enabled = False
                _optType_1.Checked = True
                cmbFormat.Enabled = True

                sTitle = m_Resources.GetString("CommonAppName")
                msg = m_Resources.GetString("RES_12124") & _
                      vbCrLf & m_Resources.GetString("ChangeImageFormatAndTrans")
                MessageBox.Show(msg, sTitle, _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits a path with FileInfo. nType 0 gives the file name, 1 the directory, 2 the directory's
    ''' first three characters, and 3 the extension without its dot; any other type gives "". Any
    ''' exception also gives "", for example a type-3 path with no extension, where Substring(1, -1)
    ''' throws. Example: "C:\img\a.PNG" yields "a.PNG", "C:\img", "C:\" and "PNG".
    ''' </summary>
    Public Function ParsePath(ByVal strPath As String, ByVal nType As Short) As String
        Dim fpath As FileInfo
        Dim retPath As String

        retPath = Nothing
        Try
            fpath = New FileInfo(strPath)
            Select Case nType
                Case 0
                    retPath = fpath.Name
                Case 1
                    retPath = fpath.DirectoryName
                Case 2
                    retPath = fpath.DirectoryName.Substring(0, 3)
                Case 3
                    retPath = fpath.Extension
                    retPath = retPath.Substring(1, retPath.Length - 1)
                Case Else
                    retPath = ""
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            retPath = ""
        End Try
        Return retPath
    End Function

    ''' <summary>
    ''' Reads the interlace byte from the PNG header. The 8 signature bytes, the IHDR length and
    ''' type (4 bytes each) and 12 bytes of width, height, bit depth, color type, compression and
    ''' filter put it at offset 28, which is position 29 for the 1-based FileGet. Returns False only
    ''' when that byte is 0; an error while opening or reading returns True.
    ''' </summary>
    Public Function CheckInterlacePng(ByVal fname As String) As Boolean

        Dim sts As Boolean
        Dim ch As Byte

        On Error GoTo L_ReadError
        sts = True
        ' File number 1 is hard-coded, and CheckInterlaceGif and SkipSblkLength use the same
        ' number. None of them may run while another one holds that number open.
        FileOpen(1, fname, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, ch, 1 + 8 + 4 + 4 + 12)

        FileClose(1)
        If ch = &H0 Then
            Return False
        End If
        Return sts

L_ReadError:
        FileClose(1)
        Return sts
    End Function

    ''' <summary>
    ''' Gives the size in bytes of a GIF color table from a packed flags byte. The size is 0 unless
    ''' bit 7 is set, and otherwise 3 × 2^(N+1), where N is the low three bits. Example: &amp;HF7
    ''' gives N = 7, so 2 doubled seven times is 256 entries, or 768 bytes.
    ''' </summary>
    Public Function SkipClutLength(ByVal data As Byte) As Integer
        Dim i As Short

        SkipClutLength = 0
        If (data And &H80) <> 0 Then
            SkipClutLength = 2
            For i = 1 To (data And &H7)
                SkipClutLength = SkipClutLength * 2
            Next i
            SkipClutLength = SkipClutLength * 3
        End If
    End Function

    ''' <summary>
    ''' Skips a chain of GIF data sub-blocks in file number 1, starting at the 1-based position of
    ''' the first length byte. Each length byte n is followed by n data bytes, and a 0 ends the
    ''' chain. Returns the position just after that 0; for example, lengths 3 then 0 starting at 100
    ''' return 105.
    ''' </summary>
    Public Function SkipSblkLength(ByVal point As Integer) As Integer
        Dim length As Byte

        Do
            FileGet(1, length, point)
            point = point + 1
            If length = &H0 Then
                Exit Do
            End If
            point = point + length
        Loop
        Return point
    End Function

    ''' <summary>
    ''' Walks the GIF blocks to the first image descriptor and returns True when the interlace bit
    ''' (&amp;H40) of its packed byte, nine bytes in, is set. The screen descriptor's flags at
    ''' position 11 give the global color table size to skip. Known extensions are skipped by label.
    ''' An unknown label, any other byte, the &amp;H3B trailer or an error ends the walk and returns
    ''' False.
    ''' </summary>
    Public Function CheckInterlaceGif(ByVal fname As String) As Boolean

        Dim sts As Boolean
        Dim point As Integer
        Dim ch As Byte

        On Error GoTo L_NonInterlace
        sts = False
        point = 1
        FileOpen(1, fname, OpenMode.Binary, OpenAccess.Read)
        FileGet(1, ch, 1 + 10)            '内部フォーマットチェック
        ' point is 1-based. The 6 header bytes and 7 screen descriptor bytes put the first block
        ' at 14 plus the color table size.
        point = point + (6 + 7)
        point = point + SkipClutLength(ch)
        Do
            FileGet(1, ch, point)
            Select Case ch
                Case &H2C
                    FileGet(1, ch, point + 9)
                    Select Case (ch And &H40)
                        Case 0
                        Case Else
                            sts = True
                    End Select
                    Exit Do
                Case &H3B
                    Exit Do
                Case &H21
                    FileGet(1, ch, point + 1)
                    Select Case ch
                        ' Graphic control extension: introducer, label, block size, four data
                        ' bytes and a terminator, 8 bytes in all.
                        Case &HF9
                            point = point + 4 + 4
                        ' Comment extension: skips the introducer and label, then its sub-blocks.
                        Case &HFE
                            point = point + 2
                            point = SkipSblkLength(point)
                        ' Application extension: the introducer, label, size byte and 11
                        ' identifier bytes make 14, followed by its data sub-blocks.
                        Case &HFF
                            point = point + 14
                            point = SkipSblkLength(point)
                        ' Plain text extension: the introducer, label, size byte and 12 header
                        ' bytes make 15, followed by its text sub-blocks.
                        Case &H1
                            point = point + 15
                            point = SkipSblkLength(point)
                        Case Else
                            FileClose(1)
                            Return sts
                    End Select
                Case Else
                    FileClose(1)
                    Return sts
            End Select
        Loop
        FileClose(1)
        Return sts

L_NonInterlace:
        FileClose(1)
        Return sts
    End Function

    ''' <summary>
    ''' Support by LogoSupportImageType: Jpeg rejects BMP, Bmp rejects JPEG, and PNG and GIF pass
    ''' only for GifPng. So the Jpeg type passes only JPEG among these four checks, matching the
    ''' JPEG-only list LogoForm_Load builds for it without run-length encoding.
    ''' </summary>
    Public Function IsPjSupportBMP() As Boolean
        If Profile.Func.LogoSupportImageType = ImageSupportType.Jpeg Then
            Return False
        End If
        Return True
    End Function

    Public Function IsPjSupportJPEG() As Boolean
        If Profile.Func.LogoSupportImageType = ImageSupportType.Bmp Then
            Return False
        End If
        Return True
    End Function

    Public Function IsPjSupportPNG() As Boolean
        If Profile.Func.LogoSupportImageType = ImageSupportType.GifPng Then
            Return True
        End If
        Return False
    End Function

    Public Function IsPjSupportGIF() As Boolean
        If Profile.Func.LogoSupportImageType = ImageSupportType.GifPng Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the temp file that GetLogoFName will name. With run-length encoding it saves a
    ''' 256-color BMP, reads it back pixel by pixel into an RGBA buffer, passes the buffer to
    ''' logo.dll and overwrites the same .bmp with the output minus its first 13 bytes. Otherwise it
    ''' saves in cmbFormat's format, or in JPEG standard when JPGCommpStandard is True. Returns
    ''' False when the save fails or the BMP is empty.
    ''' </summary>
    Private Function MakeTempImageFile(Optional ByVal JPGCommpStandard As Boolean = False) As Boolean
        Dim result As Integer
        Dim fname As String
        Dim item As ComboItem
        Dim sts As Boolean = True

        If Profile.Func.UseLogoRunLengthEncoding Then
            fname = LogoTempFName & ".bmp"
            result = SaveImageFile(BMP_256COLORS, fname)
            If result >= 0 Then
                ' GetImageFileSize returns 0, and shows LOGO_ERR1, when the file is missing, so
                ' that case also counts as a failure here.
                If GetImageFileSize(fname) < 1 Then
                    result = -1
                Else
                    Dim Ret As Integer
                    Dim ColorCnt As Integer
                    Dim data As Byte()
                    Dim logoData As Byte()

                    Dim pic As System.Windows.Forms.PictureBox = New System.Windows.Forms.PictureBox()
                    Using fs As New FileStream(LogoTempFName & ".bmp", FileMode.Open, FileAccess.Read)
                        pic.Image = System.Drawing.Image.FromStream(fs)
                    End Using

                    Dim imgWidth As Integer = pic.Image.Width
                    Dim imgHeight As Integer = pic.Image.Height
                    ' The buffer holds (w×h + 94) × 4 bytes, and the pixels fill the first w×h×4.
                    ' Example: 100×50 allocates 20376 bytes, of which the pixels use 20000.
                    Dim bufSize As Integer = imgWidth * imgHeight + 94
                    Dim bitsptr As IntPtr = IntPtr.Zero

                    bitsptr = Marshal.AllocHGlobal(bufSize * 4)

                    For y As Integer = 0 To imgHeight - 1
                        For x As Integer = 0 To imgWidth - 1
                            ' Each pixel is stored as R, G, B, A at byte offset 4×(w·y + x); for
                            ' example, pixel (3, 1) of a 100-wide image starts at 412.
                            Dim pixColor As System.Drawing.Color = (CType(pic.Image, System.Drawing.Bitmap)).GetPixel(x, y)
                            Marshal.WriteByte(bitsptr, imgWidth * 4 * y + x * 4 + 0, pixColor.R)
                            Marshal.WriteByte(bitsptr, imgWidth * 4 * y + x * 4 + 1, pixColor.G)
                            Marshal.WriteByte(bitsptr, imgWidth * 4 * y + x * 4 + 2, pixColor.B)
                            Marshal.WriteByte(bitsptr, imgWidth * 4 * y + x * 4 + 3, pixColor.A)
                        Next
                    Next
                    pic.Image.Dispose()
                    pic.Dispose()

                    ' A count of exactly two selects makelogo2; any other count uses makelogo.
                    ' Both are called with location 4 and protect 0.
                    ColorCnt = countcolor(bitsptr, imgWidth, imgHeight)
                    If (ColorCnt = 2) Then
                        Ret = makelogo2(bitsptr, imgWidth, imgHeight, 4, 0)
                    Else
                        Ret = makelogo(bitsptr, imgWidth, imgHeight, 4, 0)
                    End If

                    ' That many bytes are copied out before the buffer is freed. Bytes from index
                    ' 13 on, Ret - 13 of them, become the new .bmp content.
                    ReDim data(Ret - 1)
                    Marshal.Copy(bitsptr, data, 0, data.Length)
                    Marshal.FreeHGlobal(bitsptr)

                    ReDim logoData(Ret - 1 - 13)
                    Array.Copy(data, 13, logoData, 0, logoData.Length)
                    System.IO.File.WriteAllBytes(LogoTempFName & ".bmp", logoData)
                End If
            End If
        Else
            item = CType(cmbFormat.SelectedItem, ComboItem)
            ' item is a copy of the combo entry, so this forces JPEG standard for this call only
            ' and leaves cmbFormat's selection unchanged.
            If JPGCommpStandard Then
                item.FormatType = JPG_COMMP_STANDARD
            End If
            Select Case item.FormatType
                Case GIF_256COLORS
                    fname = LogoTempFName & ".gif"
                    result = SaveImageFile(item.FormatType, fname)
                Case PNG_256COLORS, PNG_FULLCOLORS
                    fname = LogoTempFName & ".png"
                    result = SaveImageFile(item.FormatType, fname)
                Case JPG_QUALITY_PRIORITY, _
                     JPG_COMMP_STANDARD, JPG_COMMP_RATE_PRIORITY
                    fname = LogoTempFName & ".jpg"
                    result = SaveImageFile(item.FormatType, fname)
                Case BMP_2COLORS, BMP_16COLORS, BMP_256COLORS, BMP_FULLCOLORS
                    fname = LogoTempFName & ".bmp"
                    result = SaveImageFile(item.FormatType, fname)
                Case Else
            End Select
        End If

        ' SaveImageFile returns 1 on success and -1 on failure, so only a negative result counts
        ' as failure.
        If result < 0 Then
            sts = False
        End If
        Return sts
    End Function

    ''' <summary>
    ''' Returns the form to its no-image state. Resume Next skips any statement that fails, so every
    ''' reset is attempted. Setting SelectedIndex to -1 re-enters cboSelFile_SelectedIndexChanged,
    ''' which returns early.
    ''' </summary>
    Private Sub DeleteViewImage()

        On Error GoTo L0

        If LdView.Bitmap > 0 Then
            LdView.Bitmap = 0
        End If
        cboSelFile.SelectedIndex = -1
        cmdPreview.Enabled = False
        cmdTrans.Enabled = False

        _optType_0.Checked = True
        _optType_0.Enabled = False
        _optType_1.Enabled = False
        cmbFormat.Enabled = False
        lblTransSizeD.Text = ""
        lblTransSizeD.ForeColor = System.Drawing.SystemColors.WindowText
        Exit Sub

L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' With Mode 0 it shows the open dialog and returns the chosen path. It returns "" on cancel,
    ''' on an error or for any other Mode. The dialog starts in the loaded image's folder, or in the
    ''' Logo subfolder of the executable's folder when no image is loaded. The chosen folder is
    ''' saved to LogoFileOpenPath for the history.
    ''' </summary>
    Private Function SelectImageFile(ByVal Mode As Short) As String
        Dim strMsg As String

        On Error GoTo L0
        strMsg = ""

        If Mode = 0 Then
            '常にファイル選択ダイアログを表示する
            With dlgLogoOpen
                .Title = m_Resources.GetString("LOGO_WIN17")
                .Filter = m_Resources.GetString("LOGO_WIN66") & "|*.bmp;*.gif;*.jpe;*.jpeg;*.jpg;*.png"
                .DefaultExt = "*.JPG"
                .FilterIndex = 5
                .CheckFileExists = True
                .CheckPathExists = True
                .ShowReadOnly = False
                .FileName = ""
                If LdView.Bitmap > 0 Then
                    .InitialDirectory = ParsePath(SelPicInfo.sFileName, 1)
                Else
                    Dim AppPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                    Dim newAppPath As String = AppPath + "\Logo"
                    .InitialDirectory = newAppPath
                End If
                .RestoreDirectory = True
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    LogoFileOpenPath = ParsePath(.FileName, 1)
                    strMsg = .FileName
                Else
                    strMsg = ""
                End If
            End With
        End If

        Return strMsg
L0:
        Return ""
    End Function

    ''' <summary>
    ''' Loads fname into LdView, copies its file info into m_SelPicInfo and fits the control into
    ''' the 262×200 box while keeping the aspect ratio. Example: a 524×200 image gets width 262,
    ''' height 100 and top 44 + 50 = 94. A 100×400 image gets width 50, height 200 and left 8 + 106
    ''' = 114. Callers treat LdView.Bitmap &gt; 0 as success.
    ''' </summary>
    Public Sub ImageFileView(ByVal fname As String)
        Try
            If LdView.Bitmap > 0 Then
                LdView.Bitmap = 0
            End If
            ' Hidden while loading and resizing, and shown again only when both succeed.
            LdView.Visible = False
            LdView.Load(fname, 0, 0, -1)
            LdView.GetFileInfo(fname, -1)

            m_SelPicInfo.nFormat = LdView.InfoFormat
            m_SelPicInfo.nLeadWidth = CShort(LdView.InfoWidth)
            m_SelPicInfo.nLeadHeight = CShort(LdView.InfoHeight)
            m_SelPicInfo.nBits = LdView.InfoBits
            m_SelPicInfo.nXRes = LdView.BitmapXRes
            m_SelPicInfo.nYRes = LdView.BitmapYRes
            m_SelPicInfo.nPage = LdView.InfoPage
            m_SelPicInfo.nSizeDisk = LdView.InfoSizeDisk
            m_SelPicInfo.nSizeMem = LdView.InfoSizeMem
            m_SelPicInfo.nCompress = LdView.InfoCompress
            m_SelPicInfo.sFileName = fname
            m_SelPicInfo.blAnimation = LdView.InfoAnimation

            ' Compares the two scale factors. The side that overflows the box more is set to the
            ' box size, and the other side is scaled and centred.
            If LdView.BitmapHeight / IMAGEVIEWY > _
               LdView.BitmapWidth / IMAGEVIEWX Then
                LdView.Width = CInt(LdView.BitmapWidth / LdView.BitmapHeight * IMAGEVIEWY)
                LdView.Height = IMAGEVIEWY
                LdView.Left = IMAGEOFFSETX + (IMAGEVIEWX - LdView.Width) / 2
                LdView.Top = IMAGEOFFSETY
            Else
                LdView.Width = IMAGEVIEWX
                LdView.Height = CInt(LdView.BitmapHeight / LdView.BitmapWidth * IMAGEVIEWX)
                LdView.Left = IMAGEOFFSETX
                LdView.Top = IMAGEOFFSETY + (IMAGEVIEWY - LdView.Height) / 2
            End If
            LdView.Visible = True

        Catch ex As Exception
            Dim strMsg As String

            Console.WriteLine(ex.Message)
            ' Inside a VB Catch the Err object reflects the caught exception, so Err.Number
            ' carries the LEAD code matched below. Codes not listed keep LOGO_ERR4, and number 2
            ' shows no message.
            If Err.Number <> 2 Then
                strMsg = m_Resources.GetString("LOGO_ERR4")
                Select Case Err.Number
                    Case LEAD_ERROR.LERR_FILE_NOT_FOUND, _
                         LEAD_ERROR.LERR_FILE_OPEN
                        strMsg = m_Resources.GetString("LOGO_ERR1")
                    Case LEAD_ERROR.LERR_FILE_READ
                        strMsg = m_Resources.GetString("LOGO_ERR2")
                    Case LEAD_ERROR.LERR_FILE_WRITE
                        strMsg = m_Resources.GetString("LOGO_ERR3")
                    Case LEAD_ERROR.LERR_NO_MEMORY, _
                         LEAD_ERROR.LERR_MEMORY_TOO_LOW
                        strMsg = m_Resources.GetString("LOGO_ERR6")
                    Case LEAD_ERROR.LERR_FILE_FORMAT, _
                         LEAD_ERROR.LERR_NOT_SUPPORTED
                        strMsg = m_Resources.GetString("LOGO_ERR7")
                    Case Else
                End Select
                Dim sTitle As String
                sTitle = m_Resources.GetString("CommonAppName")
                MessageBox.Show(strMsg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current image to fname in one of the ten format constants. Returns 1 on success
    ''' and -1 on failure or when no image is loaded. The old file is deleted first, and if that
    ''' fails control goes to the error handler. Under the even-size rule the image is copied onto a
    ''' black 24-bit canvas rounded up to even size, and that canvas is saved instead.
    ''' </summary>
    Public Function SaveImageFile(ByVal ChgType As Short, ByVal fname As String) As Short
        Dim file_format As Short
        Dim file_bit As Short
        Dim option_val As Short

        On Error GoTo ErrorHnd
        If LdView.Bitmap = 0 Then
            Return -1
        End If
        ' ChgType takes the 1 to 10 format constants declared above; any other value leaves
        ' format, bits and option at 0.
        Select Case ChgType
            Case GIF_256COLORS
                file_format = 2
                file_bit = PALETTE_256COLOR
                option_val = -1
            Case PNG_256COLORS
                file_format = 75
                file_bit = PALETTE_256COLOR
                option_val = -1
            Case PNG_FULLCOLORS
                file_format = 75
                file_bit = PALETTE_FULLCOLOR
                option_val = -1
            Case JPG_QUALITY_PRIORITY
                file_format = 23
                file_bit = PALETTE_FULLCOLOR
                option_val = COMMP_QUALITY_PRIORITY
            Case JPG_COMMP_STANDARD
                file_format = 23
                file_bit = PALETTE_FULLCOLOR
                option_val = COMMP_STANDARD
            Case JPG_COMMP_RATE_PRIORITY
                file_format = 23
                file_bit = PALETTE_FULLCOLOR
                option_val = COMMP_RATE_PRIORITY
            Case BMP_2COLORS
                file_format = 6
                file_bit = PALETTE_2COLOR
                option_val = -1
            Case BMP_16COLORS
                file_format = 6
                file_bit = PALETTE_16COLOR
                option_val = -1
            Case BMP_256COLORS
                file_format = 6
                file_bit = PALETTE_256COLOR
                option_val = -1
            Case BMP_FULLCOLORS
                file_format = 6
                file_bit = PALETTE_FULLCOLOR
                option_val = -1
        End Select

        Dim ErrorString As String
        Dim SaveResult As Short

        ' Setting Err.Number to -1 and jumping to ErrorHnd shows the default LOGO_ERR3 message and
        ' returns -1.
        If Not DeleteLogoTempFile(fname) Then
            Err.Number = -1
            GoTo ErrorHnd
        End If

        If IsMultipleResolutionLimit() Then
            '偶数解像度でなければならない場合
            Dim CanvasHeight As Long
            Dim WorkWidth As Long
            Dim WorkHeight As Long
            Dim MarginX As Long
            Dim MarginY As Long
            Dim CanvasWidth As Long
            Dim Temp24bit As String = CommonLib.TempPathFname("Logo24Color.Temp.bmp")

            DeleteLogoTempFile(Temp24bit)
            If LdWork1.Bitmap > 0 Then
                LdWork1.Bitmap = 0
            End If
            If LdWork2.Bitmap > 0 Then
                LdWork2.Bitmap = 0
            End If

            CanvasWidth = LdView.BitmapWidth
            CanvasHeight = LdView.BitmapHeight
            ' Rounds each side up to a multiple of 2. Example: 101×75 becomes 102×76, with MarginX
            ' = 1 \ 2 = 0 and MarginY = 0. The image therefore sits at the top left with one black
            ' column and one black row added.
            WorkWidth = CanvasWidth Mod RESOLUTION_MULTIPLES_SIZE
            If WorkWidth > 0 Then
                WorkWidth = (CanvasWidth \ RESOLUTION_MULTIPLES_SIZE) + 1
                CanvasWidth = WorkWidth * RESOLUTION_MULTIPLES_SIZE
            End If
            WorkHeight = CanvasHeight Mod RESOLUTION_MULTIPLES_SIZE
            If WorkHeight > 0 Then
                WorkHeight = (CanvasHeight \ RESOLUTION_MULTIPLES_SIZE) + 1
                CanvasHeight = WorkHeight * RESOLUTION_MULTIPLES_SIZE
            End If

            MarginX = (CanvasWidth - LdView.BitmapWidth) \ RESOLUTION_MULTIPLES_SIZE
            MarginY = (CanvasHeight - LdView.BitmapHeight) \ RESOLUTION_MULTIPLES_SIZE

            LdWork1.CreateBitmap(CanvasWidth, CanvasHeight, PALETTE_FULLCOLOR)
            LdWork1.Fill(RGB(0, 0, 0))
            ' A 24-bit image is combined directly. Any other depth is first saved as a 24-bit BMP
            ' to Temp24bit and reloaded into LdWork2, and that copy is combined.
            If LdView.InfoBits = PALETTE_FULLCOLOR Then
                LdWork1.Combine(MarginX, MarginY, CanvasWidth, CanvasHeight, _
                                LdView.Bitmap, 0, 0, _
                                CB_OP_ADD Or CB_DST_0)
            Else
                LdView.Save(Temp24bit, _
                            6, _
                            PALETTE_FULLCOLOR, _
                            -1, _
                            0)

                LdWork2.Load(Temp24bit, 0, 0, -1)
                LdWork1.Combine(MarginX, MarginY, CanvasWidth, CanvasHeight, _
                                LdWork2.Bitmap, 0, 0, _
                                CB_OP_ADD Or CB_DST_0)
            End If
            SaveResult = LdWork1.Save(fname, _
                                      file_format, _
                                      file_bit, _
                                      option_val, _
                                      0)

            ' The scratch bitmaps and Temp24bit are released after every padded save, so the next
            ' call starts from empty work controls.
            If LdWork1.Bitmap > 0 Then
                LdWork1.Bitmap = 0
            End If
            If LdWork2.Bitmap > 0 Then
                LdWork2.Bitmap = 0
            End If
            DeleteLogoTempFile(Temp24bit)
        Else
            SaveResult = LdView.Save(fname, _
                        file_format, _
                        file_bit, _
                        option_val, _
                        0)
        End If

        ' A Save result of 0 counts as success and maps to 1; any other value maps to -1.
        Return CShort(IIf(SaveResult = 0, 1, -1))

ErrorHnd:
        ' Uses the same message mapping as ImageFileView, with LOGO_ERR3 as the default. Number 2
        ' returns -1 without a message.
        If Err.Number <> 2 Then
            ErrorString = m_Resources.GetString("LOGO_ERR3")
            Select Case Err.Number
                Case LEAD_ERROR.LERR_FILE_NOT_FOUND, _
                     LEAD_ERROR.LERR_FILE_OPEN
                    ErrorString = m_Resources.GetString("LOGO_ERR1")
                Case LEAD_ERROR.LERR_FILE_READ
                    ErrorString = m_Resources.GetString("LOGO_ERR2")
                Case LEAD_ERROR.LERR_FILE_WRITE
                    ErrorString = m_Resources.GetString("LOGO_ERR3")
                Case LEAD_ERROR.LERR_NO_MEMORY, _
                     LEAD_ERROR.LERR_MEMORY_TOO_LOW
                    ErrorString = m_Resources.GetString("LOGO_ERR6")
                Case LEAD_ERROR.LERR_FILE_FORMAT, _
                     LEAD_ERROR.LERR_NOT_SUPPORTED
                    ErrorString = m_Resources.GetString("LOGO_ERR7")
                Case Else
            End Select
            Dim sTitle As String
            sTitle = m_Resources.GetString("CommonAppName")
            MessageBox.Show(ErrorString, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Returns the file length in bytes. Returns 0, with a LOGO_ERR1 message, when FileInfo cannot
    ''' read it, for example when the file is missing.
    ''' </summary>
    Public Function GetImageFileSize(ByVal fname As String) As Long
        Dim fsize As Long
        Dim fpath As FileInfo

        fsize = 0
        Try
            fpath = New FileInfo(fname)
            fsize = fpath.Length
        Catch ex As Exception
            Dim strMsg As String
            Console.WriteLine(ex.Message)
            fsize = 0

            Dim sTitle As String
            sTitle = m_Resources.GetString("CommonAppName")
            strMsg = m_Resources.GetString("LOGO_ERR1")
            MessageBox.Show(strMsg, sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return fsize
    End Function

    ''' <summary>
    ''' Disables the whole form while a transfer runs and enables it again when called with False.
    ''' </summary>
    Public Sub ChangeLogoTransProc(ByVal sts As Boolean)
        If sts Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Under the MultipleTwo restriction, returns True when the width or height is odd, or when no
    ''' image is loaded; without the restriction it returns False. Example: 101×80 gives True and
    ''' 100×80 gives False.
    ''' </summary>
    Public Function IsMultipleResolutionLimit() As Boolean
        Dim retVal As Boolean
        Dim ChkVal As Long

        retVal = False
        If Profile.Func.LogoRestrict = LogoRestrict.MultipleTwo Then
            If LdView.Bitmap > 0 Then
                ChkVal = LdView.BitmapWidth Mod RESOLUTION_MULTIPLES_SIZE
                If ChkVal > 0 Then
                    retVal = True
                End If
                ChkVal = LdView.BitmapHeight Mod RESOLUTION_MULTIPLES_SIZE
                If ChkVal > 0 Then
                    retVal = True
                End If
            Else
                retVal = True
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Deletes fname after clearing its read-only flag. Returns True when the file was deleted or
    ''' did not exist, and False when any step threw. SaveImageFile treats False as a failed save.
    ''' </summary>
    Public Function DeleteLogoTempFile(ByVal fname As String) As Boolean
        Dim attr As FileAttributes
        Dim DelResult As Boolean

        DelResult = True
        Try
            If File.Exists(fname) Then
                attr = File.GetAttributes(fname)
                If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    File.SetAttributes(fname, attr And (Not FileAttributes.ReadOnly))
                End If
                File.Delete(fname)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            DelResult = False
        End Try
        Return DelResult
    End Function

End Class
