' Holds the application-wide state and helpers for a bilingual Windows Forms client. Language,
' number separators, digit counts, working dates, and the current user and item live in public
' module fields that the methods below read. At start-up the init methods fill the control-text,
' message and icon tables and read the XML config, which sets separators, digit counts, titles and
' the vi-VN culture; until then the caption and message lookups only return their fallback text.
' Form helpers walk control trees to translate captions and to enable buttons and menu items from
' the current user's rights. The remaining helpers format and parse numbers, build dates and IDs,
' and send reports or tables to Excel.
Imports BussinessTier
Imports EntityTier
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' As a Module, every member is shared and visible across the project without qualification, so one
''' set of fields serves every open form at once.
''' </summary>
Public Module mInit
#Region "MsgBox Buttons"
    ''' <summary>
    ''' Type codes passed as mCONST_TYPE to mShowMessage; each one picks a button set and an icon
    ''' there, and a code not listed there shows no box at all.
    ''' </summary>
    Public Const mCONST_DEFAULT As String = "DEFAULT"       'OK
    Public Const mCONST_INFO As String = "INFO"             'OK
    Public Const mCONST_WARN As String = "WARN"             'OK
    Public Const mCONST_STOP As String = "STOP"             'OK
    Public Const mCONST_ERROR As String = "ERROR"           'OK
    Public Const mCONST_OK As String = "OK"                 'OK
    Public Const mCONST_YESNO As String = "YESNO"
    Public Const mCONST_OKCANCEL As String = "OKCANCEL"
    Public Const mCONST_YESNOCANCEL As String = "YESNOCANCEL"
#End Region

#Region "Properties"
    Public mColorString As Color = Color.FromArgb(13, 133, 172)
    Public mBackColorString As Color = Color.FromArgb(236, 231, 191)
    Public mColorEnable As Color = Color.White
    Public mColorDisable As Color = Color.WhiteSmoke
    ''' <summary>
    ''' Form titles, filled from TITLE_VN and TITLE_EN in the config file and applied by mShowMDI,
    ''' mShowFrom and mShowFromDialog according to mStrLang.
    ''' </summary>
    Public mStrTitleFormVN As String
    Public mStrTitleFormEN As String

    Public mStrDefaultInfo As String = "PHẦN MỀM QUẢN LÝ DOANH NGHIỆP (VELRIVIA)"
    Public mStrDefaultInfo_VN As String = "PHẦN MỀM QUẢN LÝ DOANH NGHIỆP (VELRIVIA)"
    Public mStrDefaultInfo_EN As String = "DOANH NGHIEP SOFTWARE (VELRIVIA SOFTWARE)"
    Public mStrCaptionMessage As String = "OBTADEX 2011"
    Public mStrSignBranch As String = String.Empty
    Public mKey As String = "OBTADEX@2011"
    ''' <summary>
    ''' Set by mInitHasIcon to the Reports folder under the start-up path, with a trailing
    ''' backslash; it stays empty until that runs, so export paths built from it depend on that
    ''' call.
    ''' </summary>
    Public mStrReportFolder As String = String.Empty
    ''' <summary>
    ''' Translation table keyed by control name; mGetTextControl upper-cases the name before looking
    ''' it up, so only upper-case keys can ever match.
    ''' </summary>
    Public mHasControlText As New Hashtable
    ''' <summary>
    ''' Icons per control name under upper-case keys, each value holding up to two icons; filled by
    ''' mInitHasIcon and read by mSetIconButton.
    ''' </summary>
    Public mHasIcon As New Hashtable
    ''' <summary>
    ''' Window icon given to each form opened through the show helpers; it is left as it was when
    ''' the icon file is missing.
    ''' </summary>
    Public mIconMain As Icon
    ''' <summary>
    ''' Message table keyed by the exact message ID with no case folding; read by mGetMessageText
    ''' and mGetMessageCaption.
    ''' </summary>
    Public mHasMessage As New Hashtable
    ''' <summary>
    ''' Language switch: only "VN" and "EN" select text. mGetTextControl and the message lookups
    ''' upper-case it, but the caption setters, combobox loaders and form helpers compare it as is,
    ''' so a lower-case value only works for the former.
    ''' </summary>
    Public mStrLang As String = "VN"
    ''' <summary>
    ''' Current function item ID, used with mUserID to look up rights; the rights helpers overwrite
    ''' it whenever they are given a non-empty ID, and later calls without one reuse it.
    ''' </summary>
    Public mItemID As String = String.Empty
    Public mServer As String = String.Empty
    Public mDatabase As String = String.Empty
    ''' <summary>
    ''' Current user ID, paired with mItemID in every rights lookup below.
    ''' </summary>
    Public mUserID As String = String.Empty
    Public mPass As String = String.Empty
    ''' <summary>
    ''' Working date, taken when the module loads; it seeds the report range below and
    ''' mStrDefaultDate.
    ''' </summary>
    Public mDateWorking As Date = Now.Date
    Public mStrCurrencyDefault As String = "VNĐ"
    ''' <summary>
    ''' Characters used to write and read numbers in mFormatNumber, mGetNumBerSQL and
    ''' mGetNumberDouble; the defaults match vi-VN, and mInitConfig may replace them.
    ''' </summary>
    Public mChrDecimal As String = ","
    Public mChrDigitGroup As String = "."
    ''' <summary>
    ''' Default decimal count; the price, quantity and amount counts below stay 0 unless the config
    ''' sets them.
    ''' </summary>
    Public mIntDigitDecimal As Integer = 2
    Public mIntDigit_Price As Integer
    Public mIntDigit_Quantity As Integer
    Public mIntDigit_Amount As Integer
    Public mIntNumberOfCopies As Integer = 1
    ''' <summary>
    ''' Report year range, replaceable by STARTYEARREPORT and ENDYEARREPORT in the config.
    ''' </summary>
    Public mIntStartYearReport As Integer = 2009
    Public mIntEndYearReport As Integer = 2020
    Public mDatePrint As Date = Now.Date
    ''' <summary>
    ''' Module fields initialise in declaration order, so mDateWorking is already set here. The
    ''' range spans the whole working month, for example 1 April to 30 April for a working date in
    ''' April.
    ''' </summary>
    Public mFromDateReport As Date = mFirstDateMonth(mDateWorking.Month, mDateWorking.Year)
    Public mToDateReport As Date = mLastDateMonth(mDateWorking.Month, mDateWorking.Year)

    ''' <summary>
    ''' Waiting form that mShowReportViewer hides when it finishes, whether or not the report step
    ''' failed.
    ''' </summary>
    Public mFrmWaiting As Form
    ''' <summary>
    ''' Cache of the last company-info table loaded by mInitTable_CompanyInfo; a failed load leaves
    ''' the previous table in place.
    ''' </summary>
    Public mTable_CompanyInfo As New DataTable
#End Region

#Region "Init Data"
    ''' <summary>
    ''' Tải danh sách Control Text
    ''' </summary>
    Public Function mInitHasControlText() As Hashtable
        ' Replaces the table outright rather than merging, so entries from an earlier load are
        ' dropped.
        mHasControlText = ControlTextBus.GetListHash()
        Return mHasControlText
    End Function

    ''' <summary>
    ''' Tải danh sách thông báo
    ''' </summary>
    Public Function mInitHasMessage() As Hashtable
        ' Replaces the whole message table; the returned object is the one the module field now
        ' holds.
        mHasMessage = MessageTextBus.GetListHash()
        Return mHasMessage
    End Function

    ''' <summary>
    ''' Tải danh sách Icon
    ''' </summary>
    Public Function mInitHasIcon() As Hashtable
        Try
            ' The report folder is set here as a side effect, so this method must run before any
            ' export that builds paths from mStrReportFolder.
            mStrReportFolder = Application.StartupPath + "\Reports\"
            Dim strPath As String = Application.StartupPath + "\image\"
            ' This list comes from ControlTextBus.GetListArr, separately from the hashtable loaded
            ' by mInitHasControlText; each row may name up to two icon files relative to the image
            ' folder.
            Dim listCon As ArrayList = ControlTextBus.GetListArr
            Dim icon1 As Icon
            Dim icon2 As Icon
            Dim file As FileInfo
            Dim strFull As String

            ' The main window icon is optional: when its file is missing, mIconMain keeps its
            ' current value.
            file = New FileInfo(strPath + "\Preferences-system.ico")
            If file.Exists() Then
                mIconMain = New Icon(strPath + "\Preferences-system.ico")
            End If

            For Each entT As ControlTextEntity In listCon
                ' Reset for each row so that an icon from the previous row is never carried into
                ' this entry.
                icon1 = Nothing
                icon2 = Nothing
                ' Concatenating String.Empty turns a Nothing file name into an empty string, so
                ' null and empty names both skip loading.
                If entT.File1 + String.Empty <> String.Empty Then
                    strFull = strPath + entT.File1
                    file = New FileInfo(strFull)
                    If file.Exists() Then
                        icon1 = New Icon(strFull)
                    End If
                End If

                If entT.File2 + String.Empty <> String.Empty Then
                    strFull = strPath + entT.File2
                    file = New FileInfo(strFull)
                    If file.Exists() Then
                        icon2 = New Icon(strFull)
                    End If
                End If

                ' An entry is added only when File1 is named, even if only File2's file exists; a
                ' named but missing File1 gives an entry whose first icon is Nothing. A name
                ' already present keeps its first entry, and the table is never cleared, so a
                ' second call only adds new names.
                If entT.File1 + String.Empty <> String.Empty Then
                    If Not mHasIcon.ContainsKey(entT.Name.ToUpper()) Then
                        ' The key is upper-cased to match the lookup in mSetIconButton, while the
                        ' entity keeps the name as given.
                        mHasIcon.Add(entT.Name.ToUpper(), New ImageIconEntity(entT.Name, icon1, icon2))
                    End If
                End If
            Next

            Return mHasIcon
        Catch ex As Exception
            ' Any failure, such as an unreadable icon file, stops the loop; icons added so far
            ' remain and are returned.
            MsgBox(ex.ToString())
            Return mHasIcon
        End Try
    End Function

    ''' <summary>
    ''' Tải các cấu hình của phần mềm
    ''' </summary>
    Public Sub mInitConfig()
        Try
            ' The config is read from the Config folder under the start-up path; without it the
            ' method shows a notice and returns with every setting at its default, the culture
            ' included.
            Dim pathXmlConfig As String = Application.StartupPath + "\Config\VELRIVIA.xml"
            Dim file As FileInfo = New FileInfo(pathXmlConfig)
            If Not file.Exists() Then
                mShowMessage(String.Empty, String.Empty, "File [VELRIVIA.xml] không tồn tại.")
                Exit Sub
            End If

            Dim doc As New XmlDocument
            doc.Load(pathXmlConfig)

            ' Each child of a /config/default/control element is matched by tag name,
            ' case-insensitively; unknown tags are ignored, and a repeated tag keeps its last
            ' value.
            Dim docNodeList As XmlNodeList = doc.SelectNodes("/config/default/control")
            Dim strName As String
            For Each docNode As XmlNode In docNodeList
                For Each node As XmlNode In docNode.ChildNodes
                    strName = node.Name
                    Select Case strName.ToUpper
                        Case "CHR_DECIMAL"
                            mChrDecimal = node.InnerText
                        Case "CHR_DIGITGROUP"
                            mChrDigitGroup = node.InnerText
                        Case "DIGIT_PRICE"
                            ' The integer fields take InnerText through an implicit conversion;
                            ' non-numeric text throws, which jumps to the handler and leaves later
                            ' tags unread and the culture unchanged.
                            mIntDigit_Price = node.InnerText
                        Case "DIGIT_QUANTITY"
                            mIntDigit_Quantity = node.InnerText
                        Case "DIGIT_AMOUNT"
                            mIntDigit_Amount = node.InnerText
                        Case "DIGIT_DECIMAL"
                            mIntDigitDecimal = node.InnerText
                        Case "TITLE_VN"
                            mStrTitleFormVN = node.InnerText
                        Case "TITLE_EN"
                            mStrTitleFormEN = node.InnerText
                        Case "STARTYEARREPORT"
                            mIntStartYearReport = node.InnerText
                        Case "ENDYEARREPORT"
                            mIntEndYearReport = node.InnerText
                    End Select
                Next
            Next
            ' The culture is set last, with a day/month/year short date pattern, so from here on
            ' the decimal separator that mFormatNumber reads follows vi-VN.
            Application.CurrentCulture = New System.Globalization.CultureInfo("vi-VN")
            Application.CurrentCulture.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
        Catch ex As Exception
            mShowException(ex)
        End Try
    End Sub

    'Danh sach thong tin cong ty
    Public Function mInitTable_CompanyInfo(Optional ByVal fromDate As Date = Nothing, Optional ByVal toDate As Date = Nothing) As DataTable
        Dim dt As DataTable
        Try
            ' An omitted Date defaults to year 1, which passes the 1900 test and becomes today; so
            ' does any explicit date in or before 1900.
            If fromDate.Year <= 1900 Then
                fromDate = Now.Date
            End If
            If toDate.Year <= 1900 Then
                toDate = Now.Date
            End If
            ' The print date comes from the module's mDatePrint, not from a parameter.
            dt = ReportBus.TableRpt_CompanyInfo(mDatePrint, fromDate, toDate)
            ' The result is cached in mTable_CompanyInfo only on success; the empty table returned
            ' on failure is not cached.
            mTable_CompanyInfo = dt
            Return dt
        Catch ex As Exception
            mShowException(ex)
            Return New DataTable
        End Try
    End Function

    'Danh sach thong tin cong ty theo ngày in
    Public Function mGetTableCompanyInfoByPrintDate(ByVal PrintDate As Date) As DataTable
        Try
            ' Same query as mInitTable_CompanyInfo, but both range dates are today and the result
            ' is not cached.
            Dim dt As DataTable = ReportBus.TableRpt_CompanyInfo(PrintDate, Now.Date, Now.Date)
            Return dt
        Catch ex As Exception
            mShowException(ex)
            Return New DataTable
        End Try
    End Function
#End Region

#Region "Control Text"
    ''' <summary>
    ''' Lấy nội dung control
    ''' </summary>
    Public Function mGetTextControl(ByVal name As String, ByVal languages As String, Optional ByVal text As String = "") As String
        ' Falls back to the text argument when the name is Nothing, is not in the table, or
        ' mStrLang is neither VN nor EN. Callers pass the control's current caption as text, so an
        ' untranslated control keeps it.
        If Not IsNothing(name) Then
            If mHasControlText.ContainsKey(name.ToUpper) Then
                If mStrLang.ToUpper = "VN" Then
                    Return CType(mHasControlText(name.ToUpper), ControlTextEntity).VnText
                ElseIf mStrLang.ToUpper = "EN" Then
                    Return CType(mHasControlText(name.ToUpper), ControlTextEntity).EnText
                End If
            End If
        End If
        Return text
    End Function

    ''' <summary>
    ''' Cập nhật Title cho các Control lên Form
    ''' </summary>
    Public Sub mFillTitleControl(ByVal frm As Form, Optional ByVal lang As String = "VN")
        Try
            Dim ctr As Control
            ' KeyPreview lets the form see key presses before its focused control, which the
            ' Escape handler added by mCloseOnEscape relies on.
            frm.KeyPreview = True

            For Each ctr In frm.Controls
                ' UserCtr.DataGridView is handled through the DataGridView cast; headers are
                ' looked up by column Name and keep their header text when no entry exists.
                If TypeOf (ctr) Is UserCtr.DataGridView Or TypeOf (ctr) Is DataGridView Then
                    Dim i As Integer
                    For i = 0 To CType(ctr, DataGridView).Columns.Count - 1
                        CType(ctr, DataGridView).Columns.Item(i).HeaderText = mGetTextControl(CType(ctr, DataGridView).Columns(i).Name, lang, CType(ctr, DataGridView).Columns(i).HeaderText)
                    Next
                ElseIf TypeOf (ctr) Is ListView Then
                    Dim i As Integer
                    For i = 0 To CType(ctr, ListView).Columns.Count - 1
                        ' ListView columns are looked up by their Tag rather than a name, and a
                        ' Tag of Nothing falls back to the current text.
                        CType(ctr, ListView).Columns.Item(i).Text = mGetTextControl(CStr(CType(ctr, ListView).Columns(i).Tag), lang, CType(ctr, ListView).Columns(i).Text)
                    Next
                ElseIf TypeOf (ctr) Is Panel Then
                    ' The container branches hand off to mGetControlsInCtr, which recurses through
                    ' nested children; a GroupBox also gets its own caption translated first.
                    mGetControlsInCtr(ctr, lang)
                ElseIf TypeOf (ctr) Is GroupBox Then
                    ctr.Text = mGetTextControl(ctr.Name, lang, ctr.Text)
                    mGetControlsInCtr(ctr, lang)
                ElseIf TypeOf (ctr) Is SplitterPanel Then
                    mGetControlsInCtr(ctr, lang)
                ElseIf TypeOf (ctr) Is SplitContainer Then
                    mGetControlsInCtr(ctr, lang)
                ElseIf TypeOf (ctr) Is TabControl Then
                    mGetControlsInCtr(ctr, lang)
                ElseIf TypeOf (ctr) Is ContextMenuStrip Then
                    For Each mnuItem As ToolStripItem In CType(ctr, ContextMenuStrip).Items
                        mnuItem.Text = mGetTextControl(mnuItem.Name, lang, mnuItem.Text)
                    Next
                ElseIf TypeOf (ctr) Is Button Then
                    ctr.Text = mGetTextControl(ctr.Name, lang, ctr.Text)
                    ' Buttons also get the first icon from mHasIcon when one is registered under
                    ' the button's name.
                    mSetIconButton(CType(ctr, Button), 1)
                ElseIf TypeOf (ctr) Is DateTimePicker Then
                Else
                    ' Any other control has its Text replaced by a lookup on its Name; a
                    ' DateTimePicker is skipped above because its Text holds its date value.
                    ctr.Text = mGetTextControl(ctr.Name, lang, ctr.Text)
                End If
            Next
        Catch ex As Exception
            ' Errors go back to the caller rather than being shown here, unlike the container
            ' walk, which shows them itself.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Cập nhật Title cho các Control nằm trong Control Container
    ''' </summary>
    Public Sub mGetControlsInCtr(ByVal ctr As Control, ByVal lang As String)
        Try
            Dim ctrs As Control
            Dim i As Integer
            ' A child that has children of its own is recursed into first and then handled by
            ' type, so nested captions are set before the parent's own caption.
            For Each ctrs In ctr.Controls
                If ctrs.Controls.Count > 0 Then
                    mGetControlsInCtr(ctrs, lang)
                End If
                ' TabPage controls are reached by the recursion above, so only the page titles are
                ' set here.
                If TypeOf (ctrs) Is TabControl Then
                    With CType(ctrs, TabControl)
                        For i = 0 To .TabCount - 1
                            .TabPages(i).Text = mGetTextControl(.TabPages(i).Name, lang, .TabPages(i).Text)
                        Next
                    End With
                ElseIf TypeOf (ctrs) Is DataGridView Then
                    For i = 0 To CType(ctrs, DataGridView).Columns.Count - 1
                        CType(ctrs, DataGridView).Columns.Item(i).HeaderText = mGetTextControl(CType(ctrs, DataGridView).Columns(i).Name, lang, CType(ctrs, DataGridView).Columns(i).HeaderText)
                    Next
                ElseIf TypeOf (ctrs) Is UserCtr.DataGridView Then
                    For i = 0 To CType(ctrs, UserCtr.DataGridView).Columns.Count - 1
                        CType(ctrs, UserCtr.DataGridView).Columns.Item(i).HeaderText = mGetTextControl(CType(ctrs, UserCtr.DataGridView).Columns(i).Name, lang, CType(ctrs, UserCtr.DataGridView).Columns(i).HeaderText)
                    Next
                ElseIf TypeOf (ctrs) Is ListView Then
                    For i = 0 To CType(ctrs, ListView).Columns.Count - 1
                        CType(ctrs, ListView).Columns.Item(i).Text = mGetTextControl(CStr(CType(ctrs, ListView).Columns(i).Tag), lang, CType(ctrs, ListView).Columns(i).Text)
                    Next
                ElseIf TypeOf (ctrs) Is DateTimePicker Then
                ElseIf TypeOf (ctrs) Is Button Then
                    ctrs.Text = mGetTextControl(ctrs.Name, lang, ctrs.Text)
                    mSetIconButton(CType(ctrs, Button), 1)
                Else
                    ' Panels and other plain controls take this branch; because the lookup falls
                    ' back to the current text, an untranslated container keeps its caption.
                    ctrs.Text = mGetTextControl(ctrs.Name, lang, ctrs.Text)
                End If
            Next
        Catch ex As Exception
            ' A failure is shown in a box and ends the walk of this container only, because the
            ' calling loop continues after the call returns.
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Message Text"
    ''' <summary>
    ''' Lấy nội dung thông báo
    ''' </summary>
    Public Function mGetMessageText(ByVal messageID As String, Optional ByVal text As String = "") As String
        ' Message IDs are matched exactly, without upper-casing; a missing ID or another language
        ' returns the text argument.
        If mHasMessage.ContainsKey(messageID) Then
            If mStrLang.ToUpper = "VN" Then
                Return CType(mHasMessage(messageID), EntityTier.MessageTextEntity).VnText
            ElseIf mStrLang.ToUpper = "EN" Then
                Return CType(mHasMessage(messageID), EntityTier.MessageTextEntity).EnText
            End If
        End If
        Return text
    End Function

    ''' <summary>
    ''' Lấy tiêu đề thông báo
    ''' </summary>
    Public Function mGetMessageCaption(ByVal messageID As String, Optional ByVal caption As String = "") As String
        ' Same lookup as mGetMessageText but for the caption, falling back to the caption
        ' argument.
        If mHasMessage.ContainsKey(messageID) Then
            If mStrLang.ToUpper = "VN" Then
                Return CType(mHasMessage(messageID), EntityTier.MessageTextEntity).VnCaption
            ElseIf mStrLang.ToUpper = "EN" Then
                Return CType(mHasMessage(messageID), EntityTier.MessageTextEntity).EnCaption
            End If
        End If
        Return caption
    End Function
#End Region

#Region "Hien thi thong bao"
    ''' <summary>
    ''' Hiển thị thông báo
    ''' </summary>
    Public Function mShowMessage(ByVal messageID As String, Optional ByVal mCONST_TYPE As String = "", Optional ByVal text As String = "", Optional ByVal caption As String = "") As DialogResult
        ' An empty type acts like DEFAULT; the codes differ only in icon and buttons. A code not
        ' listed shows nothing, and the function returns DialogResult's default value, None.
        Select Case mCONST_TYPE
            Case String.Empty
                ' With an empty messageID both lookups miss, so the text and caption arguments are
                ' shown as given, as mInitConfig does for its missing-file notice.
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case mCONST_DEFAULT
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case mCONST_INFO
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case mCONST_WARN
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Case mCONST_STOP
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Case mCONST_ERROR
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Case mCONST_OK
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case mCONST_YESNO
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case mCONST_OKCANCEL
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            Case mCONST_YESNOCANCEL
                Return MessageBox.Show(mGetMessageText(messageID, text), mGetMessageCaption(messageID, caption), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        End Select
    End Function
#End Region

#Region "Set Title"
    ''' <summary>
    ''' Cập nhật title cho ContextMenuStrip
    ''' </summary>
    Public Sub mSetTextContextMenuItem(ByVal contextMenu As ContextMenuStrip)
        ' Only top-level items are translated; dropdown children keep their text.
        For Each mnuItem As ToolStripItem In contextMenu.Items
            mnuItem.Text = mGetTextControl(mnuItem.Name, mStrLang, mnuItem.Text)
        Next
    End Sub

    ''' <summary>
    ''' Phân quyền user đối với form
    ''' </summary>
    Public Sub mSetRightForm(ByRef frm As Form, Optional ByVal _ItemID As String = "")
        ' A non-empty ID replaces the module-wide mItemID, which later rights calls made without
        ' an ID then reuse.
        If _ItemID <> String.Empty Then
            mItemID = _ItemID
        End If
        Dim ctr As Control
        ' Rights are fetched for the current user and item, and the returned right entity supplies
        ' the add, edit, delete and print flags applied below.
        Dim ent As AuthoritiesEntity = AuthoritiesBus.getItemByKey(mUserID, mItemID)
        Dim rightEnt As RightEntity = RightBus.getItemRightByValue(ent.rightValue)
        For Each ctr In frm.Controls
            If TypeOf (ctr) Is Button Then
                ' Tag "0" is enabled when either add or edit is allowed; the two spellings for
                ' each right act alike. CHECKRIGHTNONE, any other tag and a missing Tag (which
                ' becomes "") leave Enabled alone.
                Select Case ctr.Tag & String.Empty
                    Case "0"
                        If rightEnt.isAdd Or rightEnt.isEdit Then
                            ctr.Enabled = True
                        Else
                            ctr.Enabled = False
                        End If
                    Case "PEMISSIONADD", "TMP_THEMMOI"
                        ctr.Enabled = rightEnt.isAdd
                    Case "PEMISSIONDELETE", "TMP_XOA"
                        ctr.Enabled = rightEnt.isDelete
                    Case "PEMISSIONEDIT", "TMP_SUA"
                        ctr.Enabled = rightEnt.isEdit
                    Case "PEMISSIONPRINT", "TMP_IN"
                        ctr.Enabled = rightEnt.isPrint
                    Case "CHECKRIGHTNONE"
                End Select
            ElseIf TypeOf (ctr) Is ContextMenuStrip Then
                ' Context menus and menu strips are handled only at form level and only for their
                ' top-level items.
                For Each mnuItem As ToolStripItem In CType(ctr, ContextMenuStrip).Items
                    Select Case mnuItem.Tag & String.Empty
                        Case "0"
                            If rightEnt.isAdd Or rightEnt.isEdit Then
                                mnuItem.Enabled = True
                            Else
                                mnuItem.Enabled = False
                            End If
                        Case "PEMISSIONADD", "TMP_THEMMOI"
                            mnuItem.Enabled = rightEnt.isAdd
                        Case "PEMISSIONDELETE", "TMP_XOA"
                            mnuItem.Enabled = rightEnt.isDelete
                        Case "PEMISSIONEDIT", "TMP_SUA"
                            mnuItem.Enabled = rightEnt.isEdit
                        Case "PEMISSIONPRINT", "TMP_IN"
                            mnuItem.Enabled = rightEnt.isPrint
                        Case "CHECKRIGHTNONE"
                    End Select
                Next
            ElseIf TypeOf (ctr) Is MenuStrip Then
                For Each mnuItem As ToolStripItem In CType(ctr, MenuStrip).Items
                    Select Case mnuItem.Tag & String.Empty
                        Case "0"
                            If rightEnt.isAdd Or rightEnt.isEdit Then
                                mnuItem.Enabled = True
                            Else
                                mnuItem.Enabled = False
                            End If
                        Case "PEMISSIONADD", "TMP_THEMMOI"
                            mnuItem.Enabled = rightEnt.isAdd
                        Case "PEMISSIONDELETE", "TMP_XOA"
                            mnuItem.Enabled = rightEnt.isDelete
                        Case "PEMISSIONEDIT", "TMP_SUA"
                            mnuItem.Enabled = rightEnt.isEdit
                        Case "PEMISSIONPRINT", "TMP_IN"
                            mnuItem.Enabled = rightEnt.isPrint
                        Case "CHECKRIGHTNONE"
                    End Select
                Next
            ElseIf TypeOf (ctr) Is Panel Then
                ' Containers go to mSetRightContainer with an empty ID, so they reuse mItemID; it
                ' queries the rights again for each container it visits.
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is GroupBox Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is SplitContainer Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is TabControl Then
                mSetRightContainer(ctr, String.Empty)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recursive counterpart of mSetRightForm for buttons inside containers. TabPage and
    ''' SplitterPanel derive from Panel, so tab pages and split panels are entered through the Panel
    ''' branch; menus inside containers are not visited.
    ''' </summary>
    Private Sub mSetRightContainer(ByVal container As Control, ByVal _ItemID As String)
        If _ItemID <> String.Empty Then
            mItemID = _ItemID
        End If
        Dim ctr As Control
        Dim ent As AuthoritiesEntity = AuthoritiesBus.getItemByKey(mUserID, mItemID)
        Dim rightEnt As RightEntity = RightBus.getItemRightByValue(ent.rightValue)
        For Each ctr In container.Controls
            If TypeOf (ctr) Is Button Then
                Select Case ctr.Tag & String.Empty
                    Case "0"
                        If rightEnt.isAdd Or rightEnt.isEdit Then
                            ctr.Enabled = True
                        Else
                            ctr.Enabled = False
                        End If
                    Case "PEMISSIONADD", "TMP_THEMMOI"
                        ctr.Enabled = rightEnt.isAdd
                    Case "PEMISSIONDELETE", "TMP_XOA"
                        ctr.Enabled = rightEnt.isDelete
                    Case "PEMISSIONEDIT", "TMP_SUA"
                        ctr.Enabled = rightEnt.isEdit
                    Case "PEMISSIONPRINT", "TMP_IN"
                        ctr.Enabled = rightEnt.isPrint
                    Case "CHECKRIGHTNONE"
                End Select
            ElseIf TypeOf (ctr) Is GroupBox Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is Panel Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is SplitContainer Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is SplitterPanel Then
                mSetRightContainer(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is TabControl Then
                mSetRightContainer(ctr, String.Empty)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Thay đổi trạng thái khi chức năng thay đổi trong khi frm đang mở
    ''' </summary>
    Public Sub mSetButtonFormEnableChanged(ByVal frm As Form, Optional ByVal _ItemID As String = "")
        ' Unlike mSetRightForm, the tagged rights here can only disable: a button whose right is
        ' granted keeps its current state, so a right removed while the form is open takes effect,
        ' but a newly granted one re-enables nothing. Tag "0" still switches both ways.
        If _ItemID <> String.Empty Then
            mItemID = _ItemID
        End If
        Dim ctr As Control
        Dim ent As AuthoritiesEntity = AuthoritiesBus.getItemByKey(mUserID, mItemID)
        Dim rightEnt As RightEntity = RightBus.getItemRightByValue(ent.rightValue)
        For Each ctr In frm.Controls
            If TypeOf (ctr) Is Button Then
                Select Case ctr.Tag & String.Empty
                    Case "0"
                        If rightEnt.isAdd Or rightEnt.isEdit Then
                            ctr.Enabled = True
                        Else
                            ctr.Enabled = False
                        End If
                    Case "PEMISSIONADD", "TMP_THEMMOI"
                        If Not rightEnt.isAdd Then
                            ctr.Enabled = rightEnt.isAdd
                        End If
                    Case "PEMISSIONDELETE", "TMP_XOA"
                        If Not rightEnt.isDelete Then
                            ctr.Enabled = rightEnt.isDelete
                        End If
                    Case "PEMISSIONEDIT", "TMP_SUA"
                        If Not rightEnt.isEdit Then
                            ctr.Enabled = rightEnt.isEdit
                        End If
                    Case "PEMISSIONPRINT", "TMP_IN"
                        If Not rightEnt.isPrint Then
                            ctr.Enabled = rightEnt.isPrint
                        End If
                    Case "CHECKRIGHTNONE"
                End Select

            ElseIf TypeOf (ctr) Is Panel Then
                ' Form-level containers recurse through mSetButtonContainerEnableChanged; a
                ' SplitContainer's panels derive from Panel, so they are entered on the next
                ' level.
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is GroupBox Then
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is SplitContainer Then
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Thay đổi trạng thái khi chức năng thay đổi trong khi frm đang mở
    ''' </summary>
    Public Sub mSetButtonContainerEnableChanged(ByVal container As Control, Optional ByVal _ItemID As String = "")
        ' Container version of the disable-only rule; it recurses into Panel (tab pages and split
        ' panels included), GroupBox and TabControl children, and queries the rights again at each
        ' level.
        If _ItemID <> String.Empty Then
            mItemID = _ItemID
        End If
        Dim ctr As Control
        Dim ent As AuthoritiesEntity = AuthoritiesBus.getItemByKey(mUserID, mItemID)
        Dim rightEnt As RightEntity = RightBus.getItemRightByValue(ent.rightValue)
        For Each ctr In container.Controls
            If TypeOf (ctr) Is Button Then
                Select Case ctr.Tag & String.Empty
                    Case "0"
                        If rightEnt.isAdd Or rightEnt.isEdit Then
                            ctr.Enabled = True
                        Else
                            ctr.Enabled = False
                        End If
                    Case "PEMISSIONADD", "TMP_THEMMOI"
                        If Not rightEnt.isAdd Then
                            ctr.Enabled = rightEnt.isAdd
                        End If
                    Case "PEMISSIONDELETE", "TMP_XOA"
                        If Not rightEnt.isDelete Then
                            ctr.Enabled = rightEnt.isDelete
                        End If
                    Case "PEMISSIONEDIT", "TMP_SUA"
                        If Not rightEnt.isEdit Then
                            ctr.Enabled = rightEnt.isEdit
                        End If
                    Case "PEMISSIONPRINT", "TMP_IN"
                        If Not rightEnt.isPrint Then
                            ctr.Enabled = rightEnt.isPrint
                        End If
                    Case "CHECKRIGHTNONE"
                End Select
            ElseIf TypeOf (ctr) Is Panel Then
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is GroupBox Then
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            ElseIf TypeOf (ctr) Is TabControl Then
                mSetButtonContainerEnableChanged(ctr, String.Empty)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Phân quyền user đối với contextMenuStrip
    ''' </summary>
    Public Sub mSetRightContextMenu(ByVal contextMenu As ContextMenuStrip, Optional ByVal _ItemID As String = "")
        ' For a stand-alone context menu. Unlike the form walk there is no "0" case, so items
        ' tagged "0" are left as they are.
        If _ItemID <> String.Empty Then
            mItemID = _ItemID
        End If
        Dim ent As AuthoritiesEntity = AuthoritiesBus.getItemByKey(mUserID, mItemID)
        Dim rightEnt As RightEntity = RightBus.getItemRightByValue(ent.rightValue)
        For Each mnuItem As ToolStripItem In contextMenu.Items
            Select Case mnuItem.Tag & String.Empty
                Case "PEMISSIONADD", "TMP_THEMMOI"
                    mnuItem.Enabled = rightEnt.isAdd
                Case "PEMISSIONDELETE", "TMP_XOA"
                    mnuItem.Enabled = rightEnt.isDelete
                Case "PEMISSIONEDIT", "TMP_SUA"
                    mnuItem.Enabled = rightEnt.isEdit
                Case "PEMISSIONPRINT", "TMP_IN"
                    mnuItem.Enabled = rightEnt.isPrint
                Case "CHECKRIGHTNONE"
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Cập nhật tiêu đề cho Button
    ''' </summary>
    Public Sub mSetCaptionForButton(ByVal btn As Button, ByVal captionVN As String, ByVal captionEN As String)
        ' The comparison is exact, so a language other than "VN" or "EN" leaves the caption
        ' unchanged.
        If mStrLang = "VN" Then
            btn.Text = captionVN
        ElseIf mStrLang = "EN" Then
            btn.Text = captionEN
        End If
    End Sub

    ''' <summary>
    ''' Cập nhật tiêu đề cho Control
    ''' </summary>
    Public Sub mSetCaptionForControl(ByVal control As Control, ByVal captionVN As String, ByVal captionEN As String)
        If mStrLang = "VN" Then
            control.Text = captionVN
        ElseIf mStrLang = "EN" Then
            control.Text = captionEN
        End If
    End Sub
#End Region

#Region "Combobox"

#Region "Load Combobox"
    ''' <summary>
    ''' Load combobox
    ''' </summary>
    Public Sub mLoadComboBox(ByRef cbo As ComboBox, ByVal source As ArrayList, ByVal valueMember As String, ByVal textVN As String, ByVal textEN As String)
        Try
            ' Clearing DataSource first forces a rebind even when the same source object is passed
            ' again; ValueMember is then resolved against the new list, and DisplayMember stays as
            ' it was for a language other than VN or EN.
            cbo.DataSource = Nothing
            cbo.DataSource = source
            cbo.ValueMember = valueMember
            If mStrLang = "VN" Then
                cbo.DisplayMember = textVN
            ElseIf mStrLang = "EN" Then
                cbo.DisplayMember = textEN
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Load combobox
    ''' </summary>
    Public Sub mLoadComboBox(ByRef cbo As ComboBox, ByVal source As DataTable, ByVal valueMember As String, ByVal textVN As String, ByVal textEN As String)
        ' Same steps for a DataTable, where the member names are column names.
        Try
            cbo.DataSource = Nothing
            cbo.DataSource = source
            cbo.ValueMember = valueMember
            If mStrLang = "VN" Then
                cbo.DisplayMember = textVN
            ElseIf mStrLang = "EN" Then
                cbo.DisplayMember = textEN
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Load combobox column
    ''' </summary>
    Public Sub mLoadComboBoxColumn(ByRef cbo As DataGridViewComboBoxColumn, ByVal source As ArrayList, ByVal valueMember As String, ByVal textVN As String, ByVal textEN As String)
        ' Same steps for a grid combobox column, which applies the binding to each of its cells.
        Try
            cbo.DataSource = Nothing
            cbo.DataSource = source
            cbo.ValueMember = valueMember
            If mStrLang = "VN" Then
                cbo.DisplayMember = textVN
            ElseIf mStrLang = "EN" Then
                cbo.DisplayMember = textEN
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Load combobox column
    ''' </summary>
    Public Sub mLoadComboBoxColumn(ByRef cbo As DataGridViewComboBoxColumn, ByVal source As DataTable, ByVal valueMember As String, ByVal textVN As String, ByVal textEN As String)
        Try
            cbo.DataSource = Nothing
            cbo.DataSource = source
            cbo.ValueMember = valueMember
            If mStrLang = "VN" Then
                cbo.DisplayMember = textVN
            ElseIf mStrLang = "EN" Then
                cbo.DisplayMember = textEN
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

#End Region

#Region "Tuy chon"
    ''' <summary>
    ''' Lay chuoi Language (If mStrLanguage = "VN" Then strVN Else strEN)
    ''' </summary>
    Public Function mGetStringByLang(ByVal strVN As String, ByVal strEN As String)
        ' Returns an empty string when mStrLang is neither value.
        If mStrLang = "VN" Then
            Return strVN
        ElseIf mStrLang = "EN" Then
            Return strEN
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Định dạng số
    ''' </summary>
    Public Function mFormatNumber(ByVal dblNumber As Double, Optional ByVal digitDecimal As Integer = 0) As String
        Try
            ' dblNumber.ToString uses the current culture, so its separator is read from that same
            ' culture to split the text; mChrDecimal and mChrDigitGroup only decide the output
            ' characters.
            Dim chrDecimal As String = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If dblNumber.ToString = String.Empty Then Return String.Empty
            If IsNumeric(dblNumber) AndAlso dblNumber = 0 Then dblNumber = "0"
            Dim strInteger, strResult, strFormat, strTmp As String
            Dim i As Integer
            Dim blnCheckIsInteger As Boolean = True
            strResult = String.Empty

            strTmp = dblNumber.ToString.Replace("(", "")
            ' Kiem tra separator
            For i = 0 To strTmp.Length - 1
                If strTmp(i) = chrDecimal Then
                    blnCheckIsInteger = False
                    Exit For
                End If
            Next

            If blnCheckIsInteger = False Then
                Dim strSplit() As String = Split(strTmp, chrDecimal)
                strInteger = strSplit(0)
                strFormat = String.Empty
                ' Groups are peeled off the right in threes. Example under vi-VN with digitDecimal
                ' = 2: 1234567.891 becomes "1234567,891", the loop builds ".234.567" and leaves
                ' "1", and the result is "1.234.567,89". Extra decimals are cut, not rounded.
                While Len(strInteger.TrimStart("-"c)) > 3
                    If strFormat = String.Empty Then
                        strFormat = strFormat & mChrDigitGroup & Right(strInteger, 3)
                    Else
                        strFormat = mChrDigitGroup & Right(strInteger, 3) & strFormat
                    End If
                    ' The minus sign is left out of the length test, so "-123" is not split into
                    ' "-" and ".123", and "-1234" becomes "-1.234".
                    strInteger = strInteger.Substring(0, Len(strInteger) - 3)
                End While
                ' With digitDecimal = 0 the fraction is dropped entirely: 1234.5 gives "1.234".
                ' The Len(strInteger) = 0 branches drop the leading group character from
                ' strFormat.
                If (strSplit.Length - 1) > 0 And digitDecimal > 0 And Len(strInteger) > 0 Then
                    strResult = strInteger & strFormat & mChrDecimal & Left(strSplit(1) & "000000000", digitDecimal) ' set thap phan
                ElseIf (strSplit.Length - 1) > 0 And digitDecimal > 0 And Len(strInteger) = 0 Then
                    strResult = Right(strFormat, Len(strFormat) - 1) & mChrDecimal & Left(strSplit(1) & "000000000", digitDecimal) ' set thap phan
                ElseIf (strSplit.Length - 1) > 0 And digitDecimal = 0 And Len(strInteger) > 0 Then
                    strResult = strInteger & strFormat
                ElseIf (strSplit.Length - 1) > 0 And digitDecimal = 0 And Len(strInteger) = 0 Then
                    strResult = Right(strFormat, Len(strFormat) - 1)
                End If
            Else
                strInteger = strTmp
                strFormat = String.Empty
                While Len(strInteger.TrimStart("-"c)) > 3
                    If strFormat = String.Empty Then
                        strFormat = strFormat & mChrDigitGroup & Right(strInteger, 3)
                    Else
                        strFormat = mChrDigitGroup & Right(strInteger, 3) & strFormat
                    End If
                    strInteger = strInteger.Substring(0, Len(strInteger) - 3)
                End While
                ' A whole number still gets digitDecimal zeros, at most nine of them: 1234 with
                ' digitDecimal = 2 gives "1.234,00".
                If digitDecimal > 0 And Len(strInteger) > 0 Then
                    strResult = strInteger & strFormat & mChrDecimal & Left("000000000", digitDecimal)
                ElseIf digitDecimal > 0 And Len(strInteger) = 0 Then
                    strResult = Right(strFormat, Len(strFormat) - 1) & mChrDecimal & Left("000000000", digitDecimal)
                ElseIf digitDecimal = 0 And Len(strInteger) > 0 Then
                    strResult = strInteger & strFormat
                ElseIf digitDecimal = 0 And Len(strInteger) = 0 Then
                    strResult = Right(strFormat, Len(strFormat) - 1)
                End If
            End If

            If dblNumber.ToString.IndexOf("(") >= 0 Then
                strResult = "(" & strResult
            End If
            Return strResult
        Catch ex As Exception
            ' On any error the exception is shown and an empty string is returned.
            mShowException(ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Merge header 
    ''' </summary>
    Public Sub mMergeHeader(ByRef dg As UserCtr.DataGridView, ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs, _
                        ByVal fromColumn As Integer, _
                        ByVal toColumn As Integer, _
                        ByVal text As String, _
                        ByVal backgroundColor As Color, _
                        ByVal fontColor As Color, _
                        ByVal fontBold As Boolean)
        Try
            ' Nothing is drawn when toColumn is past the last column or the range is reversed.
            If toColumn >= dg.Columns.Count Or fromColumn > toColumn Then
                Exit Sub
            End If
            ' Row index -1 asks for the header cell; True cuts the rectangle to its visible part,
            ' so a hidden or scrolled-off first column yields an empty rectangle.
            Dim r As Rectangle = dg.GetCellDisplayRectangle(fromColumn, -1, True)
            'Neu header o column bi an thi se khong co label
            If r.Width = 0 And r.Height = 0 And r.X = 0 And r.Y = 0 Then
                ' The empty rectangle becomes a 1-pixel strip just right of the row headers, so
                ' the band can still grow from the widths of the later columns.
                r.X = dg.RowHeadersWidth + 1
                r.Y = 1
                r.Width = 1
                r.Height = dg.ColumnHeadersHeight
            End If


            Dim i As Integer = 0
            For i = fromColumn To toColumn
                ' Headers in the range are aligned to the bottom so that their own text sits under
                ' the band drawn across the top half.
                dg.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
            Next
            Dim w As Integer
            ' The band is as wide as the summed visible widths of the columns in range; hidden or
            ' off-screen columns add 0.
            For i = fromColumn + 1 To toColumn
                w = dg.GetCellDisplayRectangle(i, -1, True).Width
                r.Width = r.Width + w
            Next

            r.X = r.X + 1
            r.Y = r.Y + 2
            ' The band is inset 1 pixel at the side and 2 at the top, then halved: a 40-pixel
            ' header gives a band 18 pixels high, starting 2 pixels down.
            r.Height = r.Height / 2 - 2
            r.Width = r.Width - 2
            ' The band is painted straight onto e.Graphics, so the method has to run from the
            ' grid's Paint handler on every paint.
            Using brush As New SolidBrush(backgroundColor)
                e.Graphics.FillRectangle(brush, r)
            End Using
            Dim stringFormat As New StringFormat()
            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Center
            Dim fnt As Font
            If fontBold Then
                fnt = New Font(dg.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
            Else
                fnt = dg.ColumnHeadersDefaultCellStyle.Font
            End If
            Using brush As New SolidBrush(fontColor)
                e.Graphics.DrawString(text, fnt, brush, r, stringFormat)
            End Using
            ' Only the bold font is created here, so only it is disposed; the header's own font
            ' belongs to the grid.
            If fontBold Then fnt.Dispose()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Lay so dang chuan SQL
    ''' </summary>
    Public Function mGetNumBerSQL(ByVal strObj As Object) As String
        ' Strips group characters and turns the decimal character into a point for SQL: "1.234,5"
        ' gives "1234.5" under the defaults. Nothing or blank text returns 0, which becomes the
        ' string "0".
        If strObj Is Nothing Then Return 0
        If strObj.ToString.Trim = String.Empty Then Return 0
        Dim strNum As String = strObj.ToString.Replace(mChrDigitGroup, "")
        strNum = strNum.Replace(mChrDecimal, ".")
        Return strNum
    End Function

    ''' <summary>
    ''' Lay so kieu double tu string
    ''' </summary>
    Public Function mGetNumberDouble(ByVal strObj As Object) As Double
        ' Parses text written with mChrDigitGroup and mChrDecimal by hand rather than through the
        ' culture; a "(" anywhere marks the value as negative.
        If strObj Is Nothing Then Return 0
        If strObj.ToString.Trim = String.Empty Then Return 0
        Dim strNum As String = strObj.ToString
        strNum = strNum.Replace(mChrDigitGroup, String.Empty)  ' replace digit group
        strNum = strNum.Replace("(", String.Empty)

        Dim intIndex As Integer = strNum.IndexOf(mChrDecimal)
        Dim dblValue As Double = 1
        Dim dblValueRight As Double, dblValueLeft As Double

        ' Without a decimal character the whole string goes through CDbl, which follows the
        ' current culture.
        If intIndex < 0 Then
            If strObj.ToString.IndexOf("(") >= 0 Then
                Return CDbl(strNum) * -1
            End If
            Return CDbl(strNum)
        End If

        ' The fraction is scaled by its length, so up to five decimals are read: "12,5" gives 12 +
        ' 0.5 and "12,05" gives 12 + 0.05. Six or more decimals make the fraction 0.
        If strNum.Substring(intIndex + 1).Length = 1 Then
            dblValue = 10
            dblValueRight = CDbl(strNum.Substring(intIndex + 1)) / dblValue
        ElseIf strNum.Substring(intIndex + 1).Length = 2 Then
            dblValue = 100
            dblValueRight = CDbl(strNum.Substring(intIndex + 1)) / dblValue
        ElseIf strNum.Substring(intIndex + 1).Length = 3 Then
            dblValue = 1000
            dblValueRight = CDbl(strNum.Substring(intIndex + 1)) / dblValue
        ElseIf strNum.Substring(intIndex + 1).Length = 4 Then
            dblValue = 10000
            dblValueRight = CDbl(strNum.Substring(intIndex + 1)) / dblValue
        ElseIf strNum.Substring(intIndex + 1).Length = 5 Then
            dblValue = 100000
            dblValueRight = CDbl(strNum.Substring(intIndex + 1)) / dblValue
        Else
            dblValueRight = 0
        End If

        ' A leading decimal character, as in ",5", gives a whole part of 0.
        If intIndex = 0 Then
            dblValueLeft = 0
        Else
            dblValueLeft = CDbl(strNum.Substring(0, intIndex))
        End If
        ' The fraction takes the string's sign, because only the whole part carries it after CDbl:
        ' "-12,5" gives -12 + -0.5 = -12.5.
        If strNum.StartsWith("-") Then dblValueRight = -dblValueRight

        ' Parenthesised input is negated after parsing, so "(1.234,5" gives -1234.5.
        If strObj.ToString.IndexOf("(") >= 0 Then
            Return (dblValueLeft + dblValueRight) * -1
        End If
        Return dblValueLeft + dblValueRight
    End Function

    ''' <summary>
    ''' Returns the value unchanged when IsDate accepts it, and an empty string otherwise; IsDate
    ''' follows the current culture's date patterns.
    ''' </summary>
    Public Function mGetDateSQL(ByVal obj As Object) As String
        If obj Is Nothing Then Return String.Empty
        If obj = String.Empty Then Return String.Empty
        If IsDate(obj) Then
            Return obj
        End If
        Return String.Empty
    End Function

#Region "ID new"
    ''' <summary>
    ''' Builds an ID from the clock down to the second, then an index part and two random digits. An
    ''' indexRow of 0 or less adds "K000"; a positive index adds its last three digits padded with
    ''' zeros (7 gives "007", 1234 gives "234"). The index part is therefore four characters for row
    ''' 0 and three otherwise.
    ''' </summary>
    Public Function mGetNewID(Optional ByVal indexRow As Integer = 0) As String
        Dim strRetID As String = String.Empty
        strRetID &= Now.Year()
        strRetID += Right("0" + Now.Date.Month.ToString(), 2)
        strRetID += Right("0" + Now.Date.Day.ToString(), 2)
        strRetID += Right("0" + Now.Hour.ToString(), 2)
        strRetID += Right("0" + Now.Minute.ToString(), 2)
        strRetID += Right("0" + Now.Second.ToString(), 2)
        ' Static keeps one Random across all calls, so calls within the same second are not each
        ' seeded from the same clock tick; Next(0, 99) yields 0 to 98, padded to two digits.
        Static random As New Random
        Dim intRandom As Integer
        Dim strRandom As String
        Dim strIndex As String = String.Empty
        intRandom = random.Next(0, 99)
        strRandom = Right("0" + intRandom.ToString(), 2)
        If indexRow <= 0 Then
            strIndex = "K000"
        Else
            strIndex = Right("m00" + indexRow.ToString, 3)
        End If
        strRetID = strRetID + strIndex + strRandom
        Return strRetID
    End Function
#End Region

#End Region

#Region "Image"
    ''' <summary>
    ''' Set hình ảnh icon thay thế cho text button 
    ''' </summary>
    Public Sub mSetIconButton(ByVal btn As Button, Optional ByVal file As Integer = 1)
        Try
            ' Looks up the upper-cased button name; a button with no entry is left untouched.
            If mHasIcon.ContainsKey(btn.Name.ToUpper) Then
                Dim image As ImageIconEntity = mHasIcon(btn.Name.ToUpper)
                btn.ImageAlign = ContentAlignment.MiddleLeft
                ' The file argument picks the first or second icon, scaled to 16x16; when that
                ' icon is Nothing, only ImageAlign changes.
                If file = 1 And Not image.Icon1 Is Nothing Then
                    btn.Image = New Bitmap(image.Icon1.ToBitmap(), 16, 16)
                ElseIf file = 2 And Not image.Icon2 Is Nothing Then
                    btn.Image = New Bitmap(image.Icon2.ToBitmap(), 16, 16)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
#End Region

#Region "Add Form"
    ''' <summary>
    ''' Hiển thị thông báo exception
    ''' </summary>
    Public Sub mShowException(ByVal ex As Exception)
        ' Shows the full exception text, stack trace included, under a fixed caption.
        MessageBox.Show(ex.ToString, "Cảnh báo lỗi")
    End Sub

    ''' <summary>
    ''' Show MDI
    ''' </summary>
    Public Sub mShowMDI(ByRef frmChild As Form, ByVal frmParent As Form)
        Dim frmCheck As Form
        Try
            ' An open child with the same Name, compared case-insensitively, is closed first, so
            ' reopening a form replaces the earlier window; only the first match is closed.
            For Each frmCheck In frmParent.MdiChildren
                If frmCheck.Name.ToUpper = frmChild.Name.ToUpper Then
                    frmCheck.Close()
                    Exit For
                End If
            Next
            ' Titles come from the config; unlike mShowFrom, control captions are not translated
            ' here.
            If mStrLang = "VN" Then
                frmChild.Text = mStrTitleFormVN
            ElseIf mStrLang = "EN" Then
                frmChild.Text = mStrTitleFormEN
            End If
            frmChild.Icon = mIconMain
            frmChild.MdiParent = frmParent
            frmChild.Show()
        Catch ex As Exception
            mShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Show From
    ''' </summary>
    Public Sub mShowFrom(ByVal frm As Form)
        If mStrLang = "VN" Then
            frm.Text = mStrTitleFormVN
        ElseIf mStrLang = "EN" Then
            frm.Text = mStrTitleFormEN
        End If
        frm.Icon = mIconMain
        ' Captions are translated before the form is shown, through mGetTextControl and mStrLang.
        mFillTitleControl(frm)
        frm.Show()
        frm.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' Show From Dialog
    ''' </summary>
    Public Sub mShowFromDialog(ByVal frm As Form)
        If mStrLang = "VN" Then
            frm.Text = mStrTitleFormVN
        ElseIf mStrLang = "EN" Then
            frm.Text = mStrTitleFormEN
        End If
        frm.Icon = mIconMain
        mFillTitleControl(frm)
        frm.ShowInTaskbar = False
        frm.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog blocks until the dialog closes, so the caller resumes only after that.
        frm.ShowDialog()
    End Sub

#End Region

#Region "Init Main"
    Public Function mGetTextForLabelInfo(ByVal lbl As Label, ByVal str1 As String, ByVal str2 As String) As String
        Try
            Dim space As String = IIf(str2 = String.Empty, String.Empty, " - ")
            Dim str As String = str1 + space + str2
            ' Estimates how many characters fit: the width divided by three quarters of the font
            ' size in points, minus 5. A 300-pixel label with a 10-point font gives 300 / 7.5 - 5
            ' = 35.
            Dim maxLength As Integer = CInt(lbl.Width / (lbl.Font.SizeInPoints * 0.75)) - 5
            If maxLength >= str.Length Then
                Return str
            End If
            ' Only str1 is shortened, by the overflow count, with "..." appended; for example, a
            ' 45-character string with room for 35 loses 10 characters from str1. If str1 is too
            ' short to absorb the overflow, the full string is returned.
            Dim numRemove As Integer = str.Length - maxLength
            If str1.Length > numRemove Then
                str1 = str1.Substring(0, str1.Length - numRemove) + "..."
                str = str1 + space + str2
                Return str
            End If
            Return str
        Catch ex As Exception
            mShowException(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lay chuoi ngay mac dinh
    ''' </summary>
    Public Function mStrDefaultDate() As String
        Dim endDate As Date
        Dim dayWorking As Date
        endDate = mLastDateMonth(mDateWorking.Month, mDateWorking.Year)
        ' Keeps today's day number inside the working month, capped at its last day: in a 30-day
        ' working month with today the 31st, the result is the 30th.
        If endDate.Day < Now.Day Then
            dayWorking = endDate
        Else
            dayWorking = New Date(mDateWorking.Year, mDateWorking.Month, Now.Day)
        End If
        Return dayWorking.ToString("dd/MM/yyyy")
    End Function
#End Region

#Region "Init Report"
    ''' <summary>
    ''' Hien thi Report
    ''' </summary>
    Public Sub mShowReportViewer(ByVal rpt As ReportDocument, _
                                  Optional ByVal typePrintout As String = "screen", _
                                  Optional ByVal frmViewer As Form = Nothing)
        Try
            Try
                Dim diskFileOptions As DiskFileDestinationOptions
                Dim myExportOptions As ExportOptions

                diskFileOptions = New DiskFileDestinationOptions
                ' typePrintout is compared case-insensitively; "printer", "html", "pdf" and
                ' unknown values do nothing beyond the DoEvents call.
                Select Case typePrintout.ToLower()
                    Case "screen"
                        ' The screen case needs frmViewer; with the default Nothing the call
                        ' fails, and the error is shown by the inner handler.
                        frmViewer.Show()
                    Case "printer"
                    Case "excel"
                        ' Exports through the report's ExportOptions to Report.xls in
                        ' mStrReportFolder, writing to the same file each time, then opens it with
                        ' the program registered for .xls.
                        diskFileOptions.DiskFileName = mStrReportFolder + "Report.xls"
                        myExportOptions = rpt.ExportOptions
                        With myExportOptions
                            .ExportDestinationType = ExportDestinationType.DiskFile
                            .ExportFormatType = ExportFormatType.Excel
                            .DestinationOptions = diskFileOptions
                        End With
                        rpt.Export()
                        System.Diagnostics.Process.Start(mStrReportFolder + "Report.xls")
                    Case "html"
                    Case "pdf"
                End Select
                Application.DoEvents()
            Catch ex As Exception
                mShowException(ex)
            End Try
        Finally
            ' The Finally block hides the waiting form whether the output succeeded, failed or did
            ' nothing.
            If mFrmWaiting IsNot Nothing Then
                mFrmWaiting.Hide()
            End If
        End Try

    End Sub
#Region "First Date , Last Date"
    ''' <summary>
    ''' Ngay dau tien cua thang
    ''' </summary>
    Public Function mFirstDateMonth(ByVal month As Integer, ByVal year As Integer) As Date
        Dim dat As Date
        ' The Date constructor throws for a month outside 1 to 12.
        dat = New Date(year, month, 1)
        Return dat
    End Function

    ''' <summary>
    ''' Ngay cuoi cung cua thang
    ''' </summary>
    Public Function mLastDateMonth(ByVal month As Integer, ByVal year As Integer) As Date
        Dim dat As Date
        ' December is built directly because month + 1 would be 13; other months step back one day
        ' from the first of the next month, so month 2 of a leap year gives the 29th.
        If month = 12 Then
            dat = New Date(year, month, 31)
            Return dat
        End If
        dat = New Date(year, month + 1, 1)
        Return dat.AddDays(-1)
    End Function

    ''' <summary>
    ''' Ngay dau tien cua quy
    ''' </summary>
    Public Function mFirstDateQuarter(ByVal month As Integer, ByVal year As Integer) As Date
        ' Maps a month to the first day of its quarter, so 5 gives 1 April; a month outside 1 to
        ' 12 falls through and returns the default Date.
        Select Case month
            Case 1, 2, 3
                Return New Date(year, 1, 1)
            Case 4, 5, 6
                Return New Date(year, 4, 1)
            Case 7, 8, 9
                Return New Date(year, 7, 1)
            Case 10, 11, 12
                Return New Date(year, 10, 1)
        End Select
    End Function

    ''' <summary>
    ''' Ngay cuoi cung cua quy
    ''' </summary>
    Public Function mLastDateQuarter(ByVal month As Integer, ByVal year As Integer) As Date
        ' The quarter's last day is the day before the next quarter begins, so 2 gives 31 March;
        ' months outside 1 to 12 return the default Date.
        Select Case month
            Case 1, 2, 3
                Dim dat As New Date(year, 4, 1)
                Return dat.AddDays(-1)
            Case 4, 5, 6
                Dim dat As New Date(year, 7, 1)
                Return dat.AddDays(-1)
            Case 7, 8, 9
                Dim dat As New Date(year, 10, 1)
                Return dat.AddDays(-1)
            Case 10, 11, 12
                Dim dat As New Date(year, 12, 31)
                Return dat
        End Select
    End Function

    ''' <summary>
    ''' Ngay dau tien cua nam
    ''' </summary>
    Public Function mFirstDateYear(ByVal month As Integer, ByVal year As Integer) As Date
        Dim dat As Date
        dat = New Date(year, 1, 1)
        Return dat
    End Function

    ''' <summary>
    ''' Ngay cuoi cung cua nam
    ''' </summary>
    Public Function mLastDateYear(ByVal month As Integer, ByVal year As Integer) As Date
        Dim dat As Date
        dat = New Date(year, 12, 31)
        Return dat
    End Function

    ''' <summary>
    ''' Quy cua ngay
    ''' </summary>
    Public Function mQuarterOfDate(ByVal dat As Date) As Integer
        ' A date in August, for example, returns 3.
        Select Case dat.Month
            Case 1, 2, 3
                Return 1
            Case 4, 5, 6
                Return 2
            Case 7, 8, 9
                Return 3
            Case 10, 11, 12
                Return 4
        End Select
    End Function
#End Region

#Region "Export xls"
    ''' <summary>
    ''' Export DataTable To Excel
    ''' </summary>
    Public Function mExportDataTableToExcel(ByVal dt As DataTable) As String
        Dim app As Excel.ApplicationClass
        Dim wb As Excel.Workbook
        Dim ws As Excel.Worksheet
        Dim dr As DataRow
        Dim dc As DataColumn
        ' Excel is driven through COM; the culture is switched to en-US before the workbook is
        ' created and set back to vi-VN only after the file is saved and opened.
        app = New Excel.ApplicationClass()
        mSetSystemInfo_E()
        ' create workbook
        wb = app.Workbooks.Add
        ws = CType(wb.ActiveSheet, Excel.Worksheet)
        Dim colIndex As Integer = 0
        Dim rowIndex As Integer = 0

        ' Columns format
        app.Columns.Item("A").ColumnWidth = "6"
        app.Columns.Item("B").ColumnWidth = "6"
        app.Columns.Item("C").ColumnWidth = "6"

        ' Rows are written from row 1, column 1, with no header row, one cell at a time by column
        ' name.
        For Each dr In dt.Rows
            rowIndex = rowIndex + 1
            colIndex = 0
            For Each dc In dt.Columns
                colIndex = colIndex + 1
                app.Cells(rowIndex, colIndex) = dr(dc.ColumnName)
            Next
        Next
        ws.Columns.AutoFit()

        ' Save to excel file
        Dim strFile As String = mStrReportFolder + "Report_" + Now.Year.ToString() + Now.Month.ToString() + Now.Day.ToString() + Now.Hour.ToString() + Now.Minute.ToString() + Now.Millisecond.ToString() + ".xls"
        ' The file name joins year, month, day, hour, minute and millisecond without zero padding,
        ' in the report folder set by mInitHasIcon.
        Try
            Dim stream As FileStream = File.OpenWrite(strFile)
            stream.Close()
        Catch ex As Exception
        End Try
        ' Any existing file of that name is deleted so that SaveCopyAs writes a fresh copy.
        If File.Exists(strFile) Then
            File.Delete(strFile)
        End If
        ' SaveCopyAs writes the file without changing the open workbook, which is then closed
        ' without saving.
        wb.SaveCopyAs(strFile)


        ' close workbook
        wb.Close(False, strFile)
        ' The workbook is closed and Excel quit before their wrappers are released, and the forced
        ' collection afterwards clears any wrappers still waiting for finalisation.
        mReleaseComObject(wb)

        ' quit application
        app.Quit()

        ' release com
        mReleaseComObject(app)
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
        Application.DoEvents()

        ' The saved file is opened with the program registered for .xls, and its path is returned.
        System.Diagnostics.Process.Start(strFile)
        mSetSystemInfo_V()
        Return strFile
    End Function

    Public Sub mReleaseComObject(ByVal o As Object)
        Try
            ' FinalReleaseComObject drops the runtime wrapper's reference count to zero; any
            ' exception, such as for an object that is not a COM object, is swallowed.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o)
        Catch
        Finally
            If Not o Is Nothing Then
                o = Nothing
            End If
        End Try
    End Sub

    Public Sub mSetSystemInfo_E()
        ' Switches formatting to en-US with comma groups and point decimals; mFormatNumber reads
        ' its split separator from this culture, so the switch is undone by mSetSystemInfo_V.
        System.Windows.Forms.Application.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator = ","
        System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = "."
        System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "dd/MM/yyyy"
    End Sub

    Public Sub mSetSystemInfo_V()
        ' Restores vi-VN with point groups and comma decimals, which match the default
        ' mChrDigitGroup and mChrDecimal.
        System.Windows.Forms.Application.CurrentCulture = New System.Globalization.CultureInfo("vi-VN")
        System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator = "."
        System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator = ","
        System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern = "dd/MM/yyyy"
    End Sub
#End Region

#End Region

#Region "Calculated Amount"
    Public Function mGetAvgPrice(ByVal storeID As String, ByVal productID As String, ByVal dat As Date) As Double
        Try
            ' Blank store or product IDs, or an unknown product, give 0.
            If storeID.Trim = String.Empty Or productID.Trim = String.Empty Then
                Return 0
            End If
            Dim avgPrice As Double = 0
            Dim ent As ProductEntity = ProductBus.GetItemByKey(productID)
            If ent Is Nothing Then
                Return 0
            End If
            ' Only costing method 1 computes a price, from the store, product and date; the other
            ' listed methods and any unlisted value return 0.
            Select Case ent.CostingMethod
                Case 1 ' Average of year
                    avgPrice = GlobalBus.getAvgPriceByTime(storeID, productID, dat)
                Case 2 ' Average of period

                Case 3 ' Average by time

                Case 4 ' Average by branch


            End Select
            Return avgPrice
        Catch ex As Exception
            mShowException(ex)
            Return 0
        End Try

    End Function
#End Region

#Region "Check tax code"
    ''' <summary>
    ''' Accepts 10 or 13 digits and checks the tenth digit against the first nine, weighted 31, 29,
    ''' 23, 19, 17, 13, 7, 5, 3; the tenth digit must equal 10 minus the sum mod 11. For
    ''' "0100000003" the sum is 29, 29 mod 11 = 7, and 10 - 7 = 3, so it passes. When the sum mod 11
    ''' is 0 the required value is 10, so no code passes.
    ''' </summary>
    Public Function mCheckTaxCode(ByVal taxcode As String) As Boolean
        Try
            taxcode = taxcode.Trim()
            If taxcode = "" Then
                Return False
            End If
            ' Text that passes IsNumeric but holds a sign or separator makes a later CDbl call
            ' throw; the error is shown and False is returned.
            If Not IsNumeric(taxcode) Then
                Return False
            End If
            Dim weightedSum As Long
            Dim chuso1 As String = ""
            Dim chuso2 As String = ""
            Dim chuso3 As String = ""
            Dim chuso4 As String = ""
            Dim chuso5 As String = ""
            Dim chuso6 As String = ""
            Dim chuso7 As String = ""
            Dim chuso8 As String = ""
            Dim chuso9 As String = ""
            Dim chuso10 As String = ""
            Dim chuso11 As String = ""
            Dim chuso12 As String = ""
            Dim chuso13 As String = ""
            If taxcode.Length = 10 Then
                chuso1 = taxcode.Substring(0, 1)
                chuso2 = taxcode.Substring(1, 1)
                chuso3 = taxcode.Substring(2, 1)
                chuso4 = taxcode.Substring(3, 1)
                chuso5 = taxcode.Substring(4, 1)
                chuso6 = taxcode.Substring(5, 1)
                chuso7 = taxcode.Substring(6, 1)
                chuso8 = taxcode.Substring(7, 1)
                chuso9 = taxcode.Substring(8, 1)
                chuso10 = taxcode.Substring(9, 1)
                chuso11 = ""
                chuso12 = ""
                chuso13 = ""
            ElseIf taxcode.Length = 13 Then
                chuso1 = taxcode.Substring(0, 1)
                chuso2 = taxcode.Substring(1, 1)
                chuso3 = taxcode.Substring(2, 1)
                chuso4 = taxcode.Substring(3, 1)
                chuso5 = taxcode.Substring(4, 1)
                chuso6 = taxcode.Substring(5, 1)
                chuso7 = taxcode.Substring(6, 1)
                chuso8 = taxcode.Substring(7, 1)
                chuso9 = taxcode.Substring(8, 1)
                chuso10 = taxcode.Substring(9, 1)
                chuso11 = taxcode.Substring(10, 1)
                chuso12 = taxcode.Substring(11, 1)
                chuso13 = taxcode.Substring(12, 1)
            Else
                Return False
            End If

            weightedSum = 31 * CDbl(chuso1) + 29 * CDbl(chuso2) + 23 * CDbl(chuso3) + 19 * CDbl(chuso4) + 17 * CDbl(chuso5) + 13 * CDbl(chuso6) + 7 * CDbl(chuso7) + 5 * CDbl(chuso8) + 3 * CDbl(chuso9)
            If CDbl(chuso10) <> (10 - (weightedSum Mod 11)) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            mShowException(ex)
            Return False
        End Try

    End Function
#End Region

#Region "Check number voucher"
    ''' <summary>
    ''' A voucher number is valid when, after removing "(", it has at least four characters and the
    ''' first four are numeric: "0123-A" passes and "AB12" fails.
    ''' </summary>
    Public Function mCheckNumberVoucher(ByVal strNumber As String) As Boolean
        strNumber = strNumber.Replace("(", String.Empty)
        If strNumber.Length < 4 Then
            Return False
        End If
        If IsNumeric(Left(strNumber, 4)) Then Return True
        Return False
    End Function
#End Region

#Region "Close Form Esc"
    'Close control when we press esc on keyboard
    Public Sub mCloseOnEscape(ByVal F As Form)
        ' Adds a KeyDown handler; with KeyPreview on, as mFillTitleControl sets it, Escape closes
        ' the form even while a child control has focus. Each call adds one more handler.
        AddHandler F.KeyDown, AddressOf KeyDownHandler
    End Sub
    Private Sub KeyDownHandler(ByVal sender As Object, ByVal Args As KeyEventArgs)
        Dim F As Form
        If (Args.KeyCode = Keys.Escape) Then
            ' The sender is the form the handler was attached to, so the cast holds.
            F = CType(sender, Form)
            F.Close()
        End If
    End Sub
#End Region

End Module
