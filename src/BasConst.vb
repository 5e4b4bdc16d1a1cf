''' <summary>
''' Holds the program-wide state of a Windows Forms application whose data lives in Access database
''' files. It gathers fixed table names, column names and SQL text, menu return codes,
''' unit-conversion factors, and shared fields for OLE DB commands, adapters, DataTables, fonts,
''' layout arrays and settings structures. Because everything sits in a Module, each member exists
''' once per process and any code in the project reaches it without qualification. A change made
''' through one screen to a shared DataTable, array or structure field is therefore seen by every
''' other screen. Fields with no initializer start as Nothing, zero or False, and array fields
''' declared with () start as Nothing until they are ReDim'd. Several names hold the same text, and
''' several SQL strings repeat column names that other constants also spell out, so each such group
''' has to be edited together.
''' </summary>
Module BasConst
    '======================================================================================================
    '   定数設定
    '------------------------------------------------------------------------------------------------------
    Public Const CN_CHACK_DEMO As Boolean = False                       'チェック文字
    ''' <summary>
    ''' Has no initializer, so it is Nothing rather than an empty string until some code assigns it.
    ''' </summary>
    Public PD_LicenseXML As String                                     'チェック文字ライセンス
    ''' <summary>
    ''' Both folder constants hold the same path and end with a backslash, so a file name such as
    ''' CN_MDB_WORK can be appended directly with no separator. Editing one of them does not move
    ''' the other.
    ''' </summary>
    Public Const CN_DATAFOLDER As String = "C:\SytemexData\"            '    データフォルダ
    Public Const CN_WORKFOLDER As String = "C:\SytemexData\"            '    作業フォルダ
    Public Const CN_DEF_FONT As String = "メイリオ"

    ''' <summary>
    ''' A single non-ASCII character, so showing it needs a font that contains the glyph.
    ''' </summary>
    Public Const CN_CHECKBOX_MARK As String = "✔"

    Public Const CN_DUMMPRINT_WIDTH As Single = 3
    ''' <summary>
    ''' The XML name constants come in pairs of file and root name: CN_XML_SETTINGROOT goes with
    ''' CN_XML_SETTING and CN_XML_LICENSEROOT goes with CN_XML_LICENSE. Renaming a file constant
    ''' does not change its partner.
    ''' </summary>
    Public Const CN_XML_SETTING As String = "_Torbenor.xml"
    Public Const CN_XML_SETTINGROOT As String = "System_Setting"
    Public Const CN_XML_LICENSE As String = "LicensePeriod.xml"
    Public Const CN_XML_LICENSEROOT As String = "Root"
    ''' <summary>
    ''' Ends with a backslash, so it can sit between a base folder and a file name without an extra
    ''' separator.
    ''' </summary>
    Public Const CN_PRINTERSETTING_FOLDER As String = "_PrinterSetting\"
    Public Const CN_FILE_TORBENOR_DATALIST As String = "_MaskList.Ap"

    Public Const CN_MDB_WORK As String = "_work.mdb"
    ''' <summary>
    ''' The Access engine creates a .ldb lock file next to an open .mdb, using the same base name.
    ''' This name therefore has to keep the same base as CN_MDB_WORK, or a check on the lock file
    ''' looks at the wrong file.
    ''' </summary>
    Public Const CN_MDB_WORKLDB As String = "_work.ldb"
    Public Const CN_MDB_SUPPORT As String = "_hojyo.mdb"

    Public PD_WINDOWS_VER As String                                      'Windows OS

    Public PD_APSET As Boolean                                          '起動パラメタ
    ''' <summary>
    ''' Four quote marks in VB source make a one-character string that holds a single double quote.
    ''' </summary>
    Public Const CN_STRING_DQT As String = """"
    ''' <summary>
    ''' Access SQL wraps date literals in # and text literals in single quotes. A text value that
    ''' itself contains a single quote must have it doubled before wrapping, so it's becomes
    ''' 'it''s'. Otherwise the statement ends early.
    ''' </summary>
    Public Const CN_SQL_KAKOMI_DATE As String = "#"                     'SQL文字括りチャー
    Public Const CN_SQL_KAKOMI_TEXT As String = "'"                     'SQL文字括りチャー
    ''' <summary>
    ''' % is the multi-character wildcard of ANSI-92 LIKE syntax, which the OLE DB provider uses;
    ''' the * wildcard of the Access query window does not match there.
    ''' </summary>
    Public Const CN_SQL_WILDCARD As String = "%"                        'SQL検索ワイルドカード
    ''' <summary>
    ''' Calculation markers. CN_PRN_CALCUS starts with a space, so joining start marker, text x and
    ''' end marker gives " {x}" with a leading blank. The # here is a separate constant from
    ''' CN_SQL_KAKOMI_DATE even though the two hold the same character.
    ''' </summary>
    Public Const CN_PRN_CALCUD As String = "#"
    Public Const CN_PRN_CALCUS As String = " {"
    Public Const CN_PRN_CALCUE As String = "}"


    '通常印刷定数
    '---------------------------------------------
    ' Function keys
    '---------------------------------------------
    Public Const CN_KEY_FUNCTION0 As Integer = &H6F     'Function key F0
    ''' <summary>
    ''' A value type, so assigning one instance to another copies both fields, and later changes to
    ''' the copy leave the original as it was.
    ''' </summary>
    Public Structure ConPtxtType                    'Input text type
        Dim shTxt As String                             'input
        Dim shSkp As Integer                            'skip
    End Structure
    '印刷フォーマット
    Public Structure ConTxtFeild                    'TextBox type
        Dim sINPUTMODE As Integer                       'データ入力モード
        Dim sDATAFIELDNO As Integer                     'データ種類
        Dim sGRIDCOLUMN As Integer                      'グリッド列数
        Dim sMAXDIGIT As Integer                        'データ桁数
        Dim sFIELDTYPE As Integer
        Dim sFINDTYPE As Integer
        Dim sPRINTSET As Integer
        Dim sFURIKANASET As Integer
        Dim sYUBINSET As Integer
        Dim sINPUTSUPPORT As String
        Dim sFORMAT As String
        ''' <summary>
        ''' A Color field defaults to Color.Empty, which is a different value from black, so an
        ''' unset border colour can be detected with IsEmpty.
        ''' </summary>
        Dim sBORDERCOLOR As Color                           'コントロール境界線カラー
        Dim sMODE_IME As Integer
    End Structure

    ''' <summary>
    ''' Both sizes are Integers, so any fractional measurement is lost when it is stored here.
    ''' </summary>
    Public Structure ConOrFntType                       'Form font type
        Dim sHeight As Integer                              'Fort height
        Dim sWidth As Integer                               'Fort width
    End Structure
    ''' <summary>
    ''' A fixed marker string. Equality tests against it are exact, and because the phrase appears
    ''' twice, a search for one half of it finds two positions.
    ''' </summary>
    Public Const CN_DUMMY_DATA As String = "-Torbenor-DummyData-Torbenor-DummyData-"

    ''' <summary>
    ''' Twip conversion: 1440 twips make an inch and an inch is 25.4 mm, so one mm is about 56.69
    ''' twips, rounded here to 56.7. For example, 210 mm × 56.7 gives 11907 twips. The cm factor 567
    ''' is exactly ten times the mm factor, so both routes agree.
    ''' </summary>
    Public Const CN_SIZE_MMtoTWIP As Single = 56.7
    Public Const CN_SIZE_CMtoTWIP As Integer = 567
    ''' <summary>
    ''' Exact inch factors: 2 inches × 25.4 = 50.8 mm, and 50.8 mm matches 2 × 2.54 = 5.08 cm.
    ''' </summary>
    Public Const CN_SIZE_INCHtoMM As Single = 25.4
    Public Const CN_SIZE_INCHtoCM As Single = 2.54
    ''' <summary>
    ''' Nothing until code creates the list. An ArrayList holds items As Object, so each item read
    ''' back needs a cast to its real type.
    ''' </summary>
    Public PD_FONTARRAY As ArrayList
    Public PD_FONTNOTHING As String
    Public Const conCapMX As Integer = 31185              'set the maximum width  

    ''' <summary>
    ''' -16777216 is the signed 32-bit ARGB value with alpha 255 and red, green and blue all zero,
    ''' which is what Color.Black.ToArgb returns. It is kept as text, so it needs Integer conversion
    ''' before Color.FromArgb can use it.
    ''' </summary>
    Public Const CN_COLOR_BLACK As String = "-16777216"

    ''' <summary>
    ''' These three are module-level structure variables. A field can be assigned straight on the
    ''' global, as in PD_SYSTEM_SETTING.sAppEnd = True, and every reader sees the change. By
    ''' contrast, Dim s = PD_SYSTEM_SETTING copies the whole structure, and later changes to s never
    ''' reach the global.
    ''' </summary>
    Public PD_SYSTEM_SETTING As PD_SYSTEM_SETTING_TYPE
    Public PD_AUTORUN_SETTING As PD_AUTORUN_SETTING_TYPE
    Public PD_SYORI As PD_SYORI_TYPE

    '実行モード関連情報
    '---------------------------------------------
    Public Structure PD_AUTORUN_SETTING_TYPE
        Public sAutoRun As String
        Public sAutoMode As String
        Public sMdbName As String
        Public sReadSet As String
        Public sReadFile As String
        Public sPrint As String
        Public sShutdown As String
    End Structure
    '各処理関連情報
    '---------------------------------------------
    Public Structure PD_SYSTEM_SETTING_TYPE
        ''' <summary>
        ''' Byte members (sSyskbn, sBackup, sPreviewMenu, sPreviewSize, sDMProcess) hold only 0 to
        ''' 255. With VB's default overflow checking, storing 256 through CByte throws an
        ''' OverflowException instead of wrapping around.
        ''' </summary>
        Public sSyskbn As Byte
        ''' <summary>
        ''' Nothing until assigned, for example by FileVersionInfo.GetVersionInfo on the
        ''' executable's path. Reading a property while it is still Nothing throws a
        ''' NullReferenceException.
        ''' </summary>
        Public sVersion As FileVersionInfo                  'App.EXE version
        Public sSettingXML As String                        'SlipXL Setting file (XML)
        Public sErrMessageXML As String                     'SlipXL Error message file (XML)
        Public sDspMessageXML As String                     'SlipXL Window message file (XML)
        Public sRunMessageXML As String                     'SlipXL Run message file (XML)
        Public sMenuListXML As String                       'SlipXL menulist message file (XML)
        Public sAppFolder As String                         'App.EXE in Program data folder
        Public sDataFolder As String                        'System data folder
        Public sWorkFolder As String                        'Work data folder
        Public sBackDir As String                           'back up file
        Public sTxtFldW As Integer                          'Gred textbox width
        Public sTxtFldH As Integer                          'Gred textbox height
        Public sOriginalForm As Boolean                     'Form original NO,NAME
        Public sOriginalLine As Boolean
        Public sLinesCheck As Boolean
        Public sLinesCount As Integer
        Public sLinesLocationX As Integer
        Public sLinesLocationY As Integer
        ''' <summary>
        ''' This sMdbName field is separate from PD_AUTORUN_SETTING_TYPE.sMdbName, so setting one
        ''' does not update the other.
        ''' </summary>
        Public sMdbName As String                           '排他制御 mdb file name
        Public sPrintLayoutName As String                   'Select print layout screen
        Public sPrintPagesField As String
        Public sPrintTimesField As String
        Public sPrintDateField As String
        Public sNinusiNoField As String
        Public sNinusiCDField As String
        Public sFocusField As Integer                       'Heder field number
        Public sldbChck As Boolean                          'locked file
        Public sYbCdCk As String                            'Postal file yubincode open
        Public sYbAdCk As String                            'Postal file yubinadress open
        ''' <summary>
        ''' Typed As Object, so it can hold any value, including a boxed value type.
        ''' </summary>
        Public sWrkBok As Object                            'ckeck No termination
        Public sFindMethod As Integer                       'FindMethod of DsFind Class
        Public sPrnJob As Boolean                           'PrintJob
        Public sWibuKeyNet As Boolean
        Public sBackup As Byte
        Public sBackupCount As Integer
        Public sPreviewMenu As Byte
        Public sBlankLine As Boolean
        Public sUpdateCheck As Boolean
        ''' <summary>
        ''' An unset Date field equals Date.MinValue, the earliest value a Date can hold. A check
        ''' such as sUpdateNext &lt;= Today is therefore True until a real date is stored, and the
        ''' same holds for sYbcodeNext.
        ''' </summary>
        Public sUpdateNext As Date
        Public sYbcodeCheck As Boolean
        Public sYbcodeNext As Date
        Public sSaveComplet As Boolean
        Public sPreviewSize As Byte
        Public sAppEnd As Boolean
        Public sYBDICNEW As Boolean
        ''' <summary>
        ''' These are 64-bit Long values, so storing one in an Integer variable throws an
        ''' OverflowException once the value goes outside the Integer range.
        ''' </summary>
        Public slngRow As Long
        Public sIntSclX As Long
        Public sIntSclY As Long
        Public sPrintMenuLocation As Integer
        Public sReserveCount As Integer
        Public sReadDef As Boolean
        Public sGridLayout As Boolean
        Public sWindowMax As Boolean
        Public sListCount As Integer
        Public sMainMenu As Integer
        Public sMenuHeight As Integer
        Public sMenuWidth As Integer
        Public sPsetNocheck As Boolean
        Public sPsetNoCopy As Boolean
        Public sTextBoxClick As Boolean
        Public sReferenceFind As Boolean
        Public sCustomerBar As Boolean
        Public sKushizashi As Boolean
        Public sDMProcess As Byte                           'データリスト作成 code check 0：both 1:display data 2:NO checkdigit
    End Structure
    '各処理単位関連情報
    '---------------------------------------------
    Public Structure PD_SYORI_TYPE
        Public sDispMenu As String
        Public sMenuRet As String
        Public sPreviousMenu As String
        Public sSelectString As String
        Public sSelectOperator As String
        Public sCurrentRow As Integer
        Public sGridRow As Integer
        Public sReferenceOpen As Boolean
        Public sReserve As Boolean
        Public sAppEnd As Boolean
        Public sJobCheck As Boolean
        Public sSort As String
        Public sFrmTyp As Byte
        Public sPrnCk As Byte
        Public sDblFrm As Boolean
        Public sDatAuto As Boolean
    End Structure

    ''' <summary>
    ''' All six counters start at 0 and keep their values between uses unless code resets them.
    ''' </summary>
    Public PD_DATACOUNTFORM As PD_DATACOUNTFORM_TYPE
    Public Structure PD_DATACOUNTFORM_TYPE
        Public sSyori As Integer
        Public sFld0 As Integer
        Public sFld1 As Integer
        Public sFld2 As Integer
        Public sFld3 As Integer
        Public sFld4 As Integer
    End Structure

    '----------------------------------------------------------------------
    '   Module name の定義
    '----------------------------------------------------------------------
    Public Const CN_MENURET_CLOSE As String = "MC0101"
    ''' <summary>
    ''' Each menu code is followed by its matching XML element name. CN_XML_ELEMENT_LABELMENUMAIN is
    ''' the only element name here with no code of its own.
    ''' </summary>
    Public Const CN_MENURET_MENU_MAIN As String = "MM0101"
    Public Const CN_XML_ELEMENT_MENUMAIN As String = "Menu_Main"
    Public Const CN_MENURET_MENU_SUPPORT As String = "MM0201"
    Public Const CN_XML_ELEMENT_MENUSUPPORT As String = "Menu_Support"
    Public Const CN_MENURET_MENU_SETTING As String = "MM0301"
    Public Const CN_XML_ELEMENT_MENUSETTING As String = "Menu_Setting"
    Public Const CN_MENURET_MENU_DMMAIN As String = "MM1101"
    Public Const CN_XML_ELEMENT_DMMENUMAIN As String = "DMMenu_Main"
    Public Const CN_XML_ELEMENT_LABELMENUMAIN As String = "LabelMenu_Main"
    Public Const CN_MENURET_MENU_DMSETTING As String = "MM1301"
    Public Const CN_XML_ELEMENT_DMMENUSETTING As String = "DMMenu_Setting"


    Public Const CN_MENURET_SEARCH As String = "MS0101"
    Public Const CN_MENURET_RESERVE As String = "MS0102"
    Public Const CN_MENURET_SELECT As String = "MS0201"
    Public Const CN_MENURET_HISTORY As String = "MS0301"
    Public Const CN_MENURET_MASTER As String = "MS0401"
    Public Const CN_MENURET_CHANGE As String = "MS0501"
    Public Const CN_MENURET_COMBO As String = "MS6101"
    Public Const CN_MENURET_TABLE As String = "MS6201"
    Public Const CN_MENURET_MEMORY As String = "MS6301"
    Public Const CN_MENURET_POSTAL As String = "MS6401"
    Public Const CN_MENURET_MAIL As String = "MS6501"
    Public Const CN_MENURET_BACKUP As String = "MS6601"
    Public Const CN_MENURET_ALERT As String = "MS6701"
    Public Const CN_MENURET_FORM As String = "MS8101"
    Public Const CN_MENURET_LIST As String = "MS8201"
    Public Const CN_MENURET_LISTPRINT As String = "MS0601"
    Public Const CN_MENURET_CALCU As String = "MS8301"
    Public Const CN_MENURET_FIELD As String = "MS8401"
    Public Const CN_MENURET_CARDSET As String = "MS8501"
    Public Const CN_MENURET_MENUSET As String = "MS8601"
    Public Const CN_MENURET_FILE As String = "MS8701"
    Public Const CN_MENURET_SYSTEM As String = "MS8801"
    Public Const CN_MENURET_UPDATE As String = "MS8901"
    Public Const CN_MENURET_FILESAVE As String = "MS8A01"

    ' 保守メニュー
    Public Const CN_MENURET_MANUAL As String = "MC0808"                 '操作マニュアル
    Public Const CN_MENURET_CONTACTINFORMATION As String = "MC0909"    '連絡先情報

    ''' <summary>
    ''' Shared OLE DB objects, Nothing until created. An OleDbCommandBuilder generates insert,
    ''' update and delete commands only for the one adapter it is attached to, and only when that
    ''' adapter's select reads a single table that has a key column.
    ''' </summary>
    Public PDCOMMAND_PJOB As OleDb.OleDbCommand
    Public PDADAPTER_PJOB As OleDb.OleDbDataAdapter
    Public PDCOMMAND_POST As OleDb.OleDbCommand
    Public PDADAPTER_POST As OleDb.OleDbDataAdapter
    Public PDCOMMANDBUILDER_POST As OleDb.OleDbCommandBuilder

    ''' <summary>
    ''' Shared DataTables. Every screen that reads a given field reads the same table object, so
    ''' Clear, new rows or new columns added in one place show up everywhere.
    ''' </summary>
    Public PD_DATATABLE_POST As DataTable                                '郵便番号検索
    Public PD_DATATABLE_POSTBAR As DataTable
    Public PD_DATATABLE_OUTSIDE As DataTable                             '外部データ表示
    Public PD_DATATABLE_OUTLINK As DataTable
    ''' <summary>
    ''' Array fields are Nothing until they are ReDim'd; reading Length before that throws. ReDim
    ''' Preserve keeps the existing elements only when the array grows or shrinks in its last
    ''' dimension.
    ''' </summary>
    Public PD_DATATABLE_OUTSIDETBL() As DataTable                        '外部データ表示
    Public PD_ROWOVERLAP() As DataRow
    Public PD_DATATABLE_CALCU As DataTable

    Public PD_FILENAME_DATAMDB As String

    ''' <summary>
    ''' The data command, adapter and builder form one set: the builder takes its SQL from this
    ''' adapter's SelectCommand, so changing that select changes the commands it generates.
    ''' </summary>
    Public PD_command_DATA As OleDb.OleDbCommand                    'データコマンド
    Public PDADAPTER_DATA As OleDb.OleDbDataAdapter
    Public PDCOMMANDBUILDER_DATA As OleDb.OleDbCommandBuilder
    Public PD_DATATABLE_DATA As DataTable                           'データ一覧
    Public PD_DATATABLE_NINUSHI As DataTable                        '人主コード一覧
    Public PD_DATATABLE_LINES As DataTable                          'データ明細
    Public PDADAPTER_LINES As OleDb.OleDbDataAdapter
    ''' <summary>
    ''' The work tables have their own command, adapter and builder, separate from the data set
    ''' above, so updates through one never touch the other's table.
    ''' </summary>
    Public PD_command_WORK As OleDb.OleDbCommand                    'ワークコマンド
    Public PD_adapter_WORK As OleDb.OleDbDataAdapter
    Public PDCOMMANDBUILDER_WORK As OleDb.OleDbCommandBuilder
    Public PD_DATATABLE_WORK As DataTable                           'ワーク一覧
    Public PD_DATATABLE_DATACLEAN As DataTable                      'クリーンデータ表示
    Public PD_DATATABLE_ALLINPUT As DataTable                          'データ明細

    ''' <summary>
    ''' No command builder is declared for this adapter. Calling Update on it therefore needs
    ''' insert, update and delete commands to be assigned to it first.
    ''' </summary>
    Public PDADAPTER_HOJYO As OleDb.OleDbDataAdapter                '補助データ
    Public PDCOMMAND_HOJYO As OleDb.OleDbCommand                    '補助データ
    Public PD_DATATABLE_HOJYO As DataTable                          '取引一覧

    Public PDADAPTER_RESERVE As OleDb.OleDbDataAdapter
    Public PD_DATATABLE_RESERVE As DataTable                        '取引一覧予約
    Public PD_DATATABLE_RESERVELINES As DataTable                   '取引明細予約
    Public PDADAPTER_LIST As OleDb.OleDbDataAdapter
    Public PD_DATATABLE_LIST As DataTable                           '取引一覧
    Public PD_DATATABLE_LISTLINES As DataTable                      '取引明細
    Public PD_DATATABLE_SYSTEM As DataTable                         '取引明細
    ''' <summary>
    ''' PDADAPTER_PRINT here and PD_ADAPTER_PRINT further down are two different fields whose names
    ''' differ only by an underscore.
    ''' </summary>
    Public PDADAPTER_PRINT As OleDb.OleDbDataAdapter               '取引印刷

    '----------------------------------------------------------------------
    ' データマスタテーブル定義
    '----------------------------------------------------------------------
    Public PD_DATATABLE_MASKALL As DataTable                                    'データマスタ全員
    ''' <summary>
    ''' A DataView reflects the rows of its table as they change. Sorting or filtering the view
    ''' changes only what the view shows, not the order of rows in PD_DATATABLE_MASKALL.
    ''' </summary>
    Public PD_DATAVIEW_MASKALL As DataView                                 '全員ソート用
    Public PD_DATATABLE_MASKBAS As DataTable                                    'データマスタ基本
    Public PD_DATATABLE_MASKDBL As DataTable                                    'データマスタ取引明細
    ''' <summary>
    ''' These three strings start as Nothing, not as empty strings, until code assigns them.
    ''' </summary>
    Public PD_MASKLIST_ALL As String
    Public PD_MASKLIST_CARD As String
    Public PD_MASKLIST_LINE As String

    ''' <summary>
    ''' データ照会用タイトル
    ''' </summary>
    Public PStrWSQL As String             '    Sql文
    Public PStrWOdr As String             '    表示OrderBY
    ''' <summary>
    ''' 検索用
    ''' </summary>
    Public PD_SQLWORK As String                                                 'WORK用データSQL全員

    ''' <summary>
    '''  印刷関連
    '''  テーブルデータ
    '''  券面一覧
    '''  テーブル
    ''' </summary>
    Public Const CNTNAME_LOCATED As String = "SWLocated"


    ''' <summary>
    '''  券面一覧
    ''' </summary>
    Public PD_DATATABLE_PRNJOB As DataTable
    Public PD_DATATABLE_PRINTMENU As DataTable
    ''' <summary>
    ''' Starts at 0 until a layout is chosen.
    ''' </summary>
    Public PD_PRINTLAYOUT_NO As Integer

    ''' <summary>
    '''  印刷イメージ一覧
    ''' </summary>
    Public PD_DATATABLE_PRINTIMAGE As DataTable

    Public PD_DATATABLE_MEMO As DataTable                                       'CNMemTbl
    ''' <summary>
    ''' The column names in this SQL match CNMEM_NO, CNMEM_TEXT and CNMEM_FILE, and the table
    ''' matches CN_TABLENAME_MEMO, so renaming a column means changing both the SQL and the
    ''' constant. Rows come back sorted by MEM_NO.
    ''' </summary>
    Public Const CNSQL_MEMTABLE As String = "SELECT MEM_NO, MEM_TEXT, MEM_FILE FROM SHFMemo ORDER BY MEM_NO;"

    ''' <summary>
    ''' 印刷データ関連用アダプター・テーブル・ロー・行
    ''' </summary>
    Public PD_ADAPTER_PRINT As OleDb.OleDbDataAdapter
    Public PD_DATATABLE_PRINT As DataTable
    Public PD_DATALINE_PRINT As DataTable
    ''' <summary>
    ''' Holds one DataRow. It stays tied to its table, so removing that row from the table leaves
    ''' this reference pointing at a detached or deleted row.
    ''' </summary>
    Public PD_DATAROW_PRINT As DataRow                                               'CLDelData : 

    Public PD_DATATABLE_FORM As DataTable

    ''' <summary>
    ''' メニューボタン表示用フォント
    ''' </summary>
    Public PD_FONT_MENU As Font                             ' メニューフォント
    Public PD_FONT_CARD As Font                             ' カードフォント
    Public PD_FONT_LIST As Font                             ' 照会フォント
    Public PD_FONT_POPUP As Font                                ' ダイヤログフォント
    Public PD_FONT_MENUSTRIP As Font                        ' メニューストリップフォント
    Public PD_FONT_PMENU As Font                        ' メニューストリップフォント
    Public PD_FONT_REFERENCE As Font                        ' 照会グリッドフォント
    Public PD_FONT_PRINT As Font                        ' 印刷フォント
    ''' <summary>
    ''' A field rather than a Const, so the title can be replaced at run time.
    ''' </summary>
    Public PD_APPTITLE As String = "楽送－ＡＰ"                        ' Applicationtitle
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it work before
    ''' assignment.
    ''' </summary>
    Public PD_FILEVERSION As String = ""
    ''' <summary>
    ''' Despite the CN_ prefix this is a mutable field, not a Const, so any code can reassign it.
    ''' </summary>
    Public CN_CARDGRID As String = "CARDGRID"
    ''' <summary>
    ''' The connection-string prefix ends with Data Source=, so a full path is appended to it, e.g.
    ''' CN_PROVIDER &amp; CN_DATAFOLDER &amp; CN_MDB_WORK.
    ''' </summary>
    Public Const CN_PROVIDER As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source="

    Public Const CNSubSet As String = "DnpWSet"

    Public PD_PREPARATION As Boolean = False

    ''' <summary>
    ''' Default screen scale: 25.4 mm per inch divided by 96 pixels per inch gives 0.264583 mm per
    ''' pixel. For example, 378 px × 0.264583 ≈ 100.0 mm. These are fields, so they can be
    ''' overwritten with a device's actual resolution.
    ''' </summary>
    Public PD_SIZE_DPIX As Single = 96                          '通常印刷用に解像度を変更していない場合(X)
    Public PD_SIZE_DPIY As Single = 96                          '通常印刷用に解像度を変更していない場合(Y)
    Public PD_PIXELSMM_X As Single = 0.264583                   '通常印刷用に解像度を変更していない場合(X)
    Public PD_PIXELSMM_Y As Single = 0.264583                   '通常印刷用に解像度を変更していない場合(Y)

    ''' <summary>
    ''' Explicitly set to Nothing, so a length or comparison test has to allow for Nothing as well
    ''' as an empty string.
    ''' </summary>
    Public PD_INPUT_TYPE As String = Nothing
    ''' <summary>
    ''' Four field numbers, all starting at 0, which is also the value of CN_DATAFIELD_DNO_ID.
    ''' </summary>
    Public PD_DATAFIELD_DNO As Integer = 0
    Public PD_DATAFIELD_NSDNO As Integer = 0
    Public PD_DATAFIELD_WNO As Integer = 0
    Public PD_DATAFIELD_LNO As Integer = 0
    ''' <summary>
    ''' A column list for SMMask. F_No, F_Dnp and F_Type are each selected twice, once under their
    ''' own name and once aliased as F_OldNo, F_OldDnp and F_OldType. In every row just read, each
    ''' aliased copy therefore equals its source column. The trailing space lets FROM be appended
    ''' directly.
    ''' </summary>
    Public Const CN_MASKTABLE_FIELD As String = "F_No, F_Name, F_Type, F_Leng, F_Ime, F_Def, F_InputMask, F_Setting, F_Section, F_Find, F_Dnp, F_Overlap, F_No As F_OldNo, F_Dnp As F_OldDnp, F_Type As F_OldType, F_Simplicity "
    Public Const CN_TABLENAME_NOSORT As String = "SNOSORT"          '    番号選択表示する

    ''' <summary>
    ''' Creates SNOSORT with an AutoNo key that starts at 1 and rises by 1, plus an integer column
    ''' Original. CN_TABLENAME_NOSORT and CN_FEILDNAME_NOSORT must keep matching the names written
    ''' inside this statement.
    ''' </summary>
    Public Const CN_SQL_CREATETABLE_NOSORT As String = "CREATE TABLE SNOSORT ( AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY, Original INTEGER )"
    Public Const CN_FEILDNAME_NOSORT As String = "Original"
    Public Const CN_TABLENAME_CONDITION As String = "UserCondition"

    ''' <summary>
    ''' CN_TABLENAME_INOUTTBL and CNInOut hold the same table name under two names, so a rename has
    ''' to update both.
    ''' </summary>
    Public Const CN_TABLENAME_INOUTTBL As String = "SWInOut"
    Public Const CNInOut As String = "SWInOut"               '入力補助情報用テーブル
    Public Const CN_TABLENAME_INOUTLIST As String = "SWInOutList"

    Public Const CN_TABLENAME_MAILDATA As String = "MailData"
    Public Const CN_TABLENAME_MAILTOTAL As String = "MailTotal"
    Public Const CN_TABLENAME_MAILMOVE As String = "MailSectionMove"

    Public Const CN_DATAFIELD_MOVENUMBER As String = "MoveNumber"
    Public Const CN_DATAFIELD_MOVENUMBER_DSP As String = "移動番号"

    Public Const CN_TABLENAME_WARIFU As String = "WarifuImage"
    Public Const CN_TABLENAME_WARIFUPRINTER As String = "WarifuPrinter"
    ''' <summary>
    ''' The table-name constant and its two column-name constants belong together and must match the
    ''' table's real columns.
    ''' </summary>
    Public Const CN_TABLENAME_SELECTSTRING As String = "WSELECTSTRING"
    Public Const CN_SELECTSTRING_ID As String = "SELECT_ID"
    Public Const CN_SELECTSTRING_STRING As String = "SELECT_STRING"

    Public Const CN_TABLENAME_ORIGINALFORM As String = "SMCARDFORM"
    Public Const CN_TABLENAME_GRIDLAYOUT As String = "SMGridLayout"
    Public Const CN_TABLENAME_PRINTJOB As String = "PrintJob"

    ''' <summary>
    ''' The form-layout column names. CtlTop, CtlHeight and CtlWidth are also used by the location
    ''' constants further down, so those shared names are the same text in both tables.
    ''' </summary>
    Public Const CN_ORIGINALFORM_TYPE As String = "CtlType"
    Public Const CN_ORIGINALFORM_DATANO As String = "CtlDataNo"
    Public Const CN_ORIGINALFORM_MAXDIGIT As String = "CtlMaxDigit"
    Public Const CN_ORIGINALFORM_CTLTOP As String = "CtlTop"
    Public Const CN_ORIGINALFORM_CTLLEFT As String = "CtlLeft"
    Public Const CN_ORIGINALFORM_CTLHEIGHT As String = "CtlHeight"
    Public Const CN_ORIGINALFORM_CTLWIDTH As String = "CtlWidth"
    Public Const CN_ORIGINALFORM_FONTNAME As String = "CtlFontName"
    Public Const CN_ORIGINALFORM_FONTSIZE As String = "CtlFontSize"
    Public Const CN_ORIGINALFORM_FONTBOLD As String = "CtlFontBold"
    Public Const CN_ORIGINALFORM_FONTITALIC As String = "CtlFontItalic"
    Public Const CN_ORIGINALFORM_FONTUNDERLINE As String = "CtlFontUnderLine"
    Public Const CN_ORIGINALFORM_FONTSTRIKE As String = "CtlFontStrike"
    Public Const CN_ORIGINALFORM_FORECOLOR As String = "CtlForeColor"
    Public Const CN_ORIGINALFORM_BACKCOLOR As String = "CtlBackColor"
    Public Const CN_ORIGINALFORM_BORDERWIDTH As String = "CtlBorderWidth"
    Public Const CN_ORIGINALFORM_BORDERCOLOR As String = "CtlBorderColor"
    Public Const CN_ORIGINALFORM_ALIGN As String = "CtlAlign"
    Public Const CN_ORIGINALFORM_TEXT As String = "CtlText"
    Public Const CN_ORIGINALFORM_TABINDEX As String = "CtlTabIndex"
    Public Const CN_ORIGINALFORM_MULTILINEDIGIT As String = "CtlMultiLineDigit"
    Public Const CN_ORIGINALFORM_MULTILINELINE As String = "CtlMultiLineLine"
    Public Const CN_ORIGINALFORM_REFERENCETOP As String = "CtlReferenceTop"
    Public Const CN_ORIGINALFORM_REFERENCELEFT As String = "CtlReferenceLeft"
    Public Const CN_ORIGINALFORM_REFERENCEHEIGHT As String = "CtlReferenceHeight"
    Public Const CN_ORIGINALFORM_REFERENCEWIDTH As String = "CtlReferenceWidth"
    Public Const CN_ORIGINALFORM_REFERENCEFONTNAME As String = "CtlReferenceFontName"
    Public Const CN_ORIGINALFORM_REFERENCEFONTSIZE As String = "CtlReferenceFontSize"
    Public Const CN_ORIGINALFORM_GRIDWINDOWTOP As String = "CtlGridWindowTop"
    Public Const CN_ORIGINALFORM_GRIDWINDOWLEFT As String = "CtlGridWindowLeft"
    Public Const CN_ORIGINALFORM_GRIDCOLUMNWIDTH As String = "CtlGridColumnWidth"
    Public Const CN_ORIGINALFORM_GRIDROWHEIGHT As String = "CtlGridRowHeight"
    Public Const CN_ORIGINALFORM_GRIDFONTNAME As String = "CtlGridFontName"
    Public Const CN_ORIGINALFORM_GRIDFONTSIZE As String = "CtlGridFontSize"

    Public Const CN_TABLENAME_OUTSIDEDATA As String = "SMOutsideData"
    ''' <summary>
    ''' The select list names the columns OutsideNo, OutsideName, OutsideFields and OutsideSQL,
    ''' which are the same text as the four constants below, plus ID. A column rename has to update
    ''' this SQL and the matching constant.
    ''' </summary>
    Public Const CN_OUTSIDEDATATABLE_FIELD As String = "SELECT OutsideNo, OutsideName, OutsideFields, OutsideSQL,ID FROM SMOutsideData"
    Public Const CN_OUTSIDEDATATABLE_DATANAME As String = "OutsideName"   '外部データNAME
    Public Const CN_OUTSIDEDATATABLE_DATANO As String = "OutsideNo"
    Public Const CN_OUTSIDEDATATABLE_SQLSTRING As String = "OutsideSQL"   '外部データ検索SQL
    Public Const CN_OUTSIDEDATATABLE_FEILDNAME As String = "OutsideFields"  '外部データSelect句

    Public Const CN_TABLENAME_LOCATIONSET As String = "SWControlLocation"
    Public Const CN_LOCATIONFEILD_NAME As String = "CtlName"
    Public Const CN_LOCATIONFEILD_TOP As String = "CtlTop"
    Public Const CN_LOCATIONFEILD_HEIGHT As String = "CtlHeight"
    Public Const CN_LOCATIONFEILD_BOTTOM As String = "CtlBottom"
    ''' <summary>
    ''' CtlLEFT differs only in letter case from CN_ORIGINALFORM_CTLLEFT. An ordinal .NET string
    ''' comparison treats the two as different, while Access column names ignore case.
    ''' </summary>
    Public Const CN_LOCATIONFEILD_LEFT As String = "CtlLEFT"
    Public Const CN_LOCATIONFEILD_WIDTH As String = "CtlWidth"
    Public Const CN_LOCATIONFEILD_RIGHT As String = "CtlRight"

    Public Const CN_TABLENAME_DROPSETTING As String = "SWDropSetting"

    Public Const CN_TABLENAME_KEISAN As String = "SMKeisan"

    ''' <summary>
    ''' The two mask queries differ only in their WHERE clause, F_Dnp=False or F_Dnp=True, so
    ''' together they split SMMask by that flag. Both read F_OldNo as a real column, unlike
    ''' CN_MASKTABLE_FIELD, which makes it an alias of F_No. Both sort by F_No.
    ''' </summary>
    Public Const CNMskSSql As String = "SELECT F_No, F_Name, F_Type, F_Leng, F_Ime, F_Def, F_InputMask, F_Setting, F_Section, F_Find, F_Dnp, F_Overlap,  F_OldNo FROM SMMask WHERE F_Dnp=False ORDER BY F_No"
    Public Const CNMskDSql As String = "SELECT F_No, F_Name, F_Type, F_Leng, F_Ime, F_Def, F_InputMask, F_Setting, F_Section, F_Find, F_Dnp, F_Overlap,  F_OldNo FROM SMMask WHERE F_Dnp=True ORDER BY F_No"

    ''' <summary>
    ''' These two queries differ only in keyword case, which Access SQL ignores, so both return the
    ''' same rows in F_No order.
    ''' </summary>
    Public Const CNMskSql As String = "SELECT * FROM SMMask ORDER BY F_No"
    Public Const CN_SQLSTRING_MASKALL As String = "Select * From SMMask Order By F_No"


    ''' <summary>
    ''' The form set and the list set mirror each other: the table, printer and image tables use PP
    ''' or PL prefixes, and the printer-setting file names are Form or List.
    ''' </summary>
    Public Const CN_TABLENAME_FORMLIST As String = "PPTable"
    Public Const CN_TABLENAME_FORMPRINTER As String = "PPPrinter"
    Public Const CN_TABLENAME_FORMIMAGE As String = "PPImg"
    Public Const CN_PRINTERSETTING_FILE_FORM As String = "Form"

    Public Const CN_TABLENAME_LISTLIST As String = "PLTable"
    Public Const CN_TABLENAME_LISTPRINTER As String = "PLPrinter"
    Public Const CN_TABLENAME_LISTIMAGE As String = "PLImg"
    Public Const CN_PRINTERSETTING_FILE_LIST As String = "List"

    ''' <summary>
    ''' Used as a .NET numeric format string, a string of zeros pads a number to that many digits: 7
    ''' becomes 00007 with the five-zero form and 007 with the three-zero form. A number with more
    ''' digits than zeros is printed in full, not cut short.
    ''' </summary>
    Public Const CN_NODIGIT_IMAGETABLE As String = "00000"

    Public Const CN_NODIGIT_PRINTERSETTING As String = "000"

    Public Const CN_TABLENAME_DOROPLIST As String = "SHFDropList"

    Public Const CN_TABLENAME_REFERENCE As String = "SHFDataList"
    ''' <summary>
    ''' A prefix for column names in SHFDataList.
    ''' </summary>
    Public Const CN_REFERENCE_FEILDNAME As String = "DSF_"
    Public Const CN_REFERENCE_FINDNO As String = "ListNo"


    '#Region "メール用会社情報"
    Public Const CN_MDB_MAIL As String = "_MailFile.mdb"
    ''' <summary>
    ''' Unlike the other database names here, this one has no file extension.
    ''' </summary>
    Public Const CN_MDB_TEMPLATE As String = "_書式テンプレート"
    Public Const CN_TABLENAME_MAIL As String = "YBNO_ALL"
    Public Const CN_TABLENAME_YAMATO As String = "YMT_POST"
    Public Const CN_TABLENAME_MAILNO As String = "YMT_QNO"
    Public Const CN_TABLENAME_POSTAGE As String = "POSTAGE"
    '#End Region

    Public Const CN_TABLENAME_NUMBERSYS As String = "SHFdCnt"

    ''' <summary>
    ''' CN_TABLENAME_NUMBERMSK and CNDtCnt both hold SMDtCnt, while CNFdCnt names the separate table
    ''' SMFdCnt.
    ''' </summary>
    Public Const CN_TABLENAME_NUMBERMSK As String = "SMDtCnt"
    Public Const CN_TABLENAME_SETTING As String = "SSSetting"

    Public Const CN_TABLENAME_MEMO As String = "SHFMemo"
    ''' <summary>
    ''' Setting keys. Each key text is distinct, and SUB_DATA1 to SUB_DATA5 form a numbered run
    ''' whose names differ only in the final digit.
    ''' </summary>
    Public Const CNSYS_VERSION_INFO As String = "VERSION_INFO"            'Version
    Public Const CNSYS_CONNECT_COUNT As String = "CONNECT_COUNT"                'Version
    Public Const CNSYS_DATANO_COUNT As String = "DATANO_COUNT"             '    データNO カウント
    Public Const CNSYS_WORKNO_COUNT As String = "WORKNO_COUNT"             '    データNO カウント
    Public Const CNSYS_LAYOUT_FIELD As String = "LAYOUT_FIELD"
    Public Const CNSYS_PRINT_FIELD As String = "PRINT_FIELD"
    Public Const CNSYS_DANO_FIELD As String = "DA_NO_FIELD"
    Public Const CNSYS_DACD_FIELD As String = "DA_CD_FIELD"
    Public Const CNSYS_DBLTABLE_LINE As String = "DBLTABLE_LINE"
    Public Const CNSYS_DBL_DSPY As String = "DBL_DSPY"
    Public Const CNSYS_DBL_DSPX As String = "DBL_DSPX"
    Public Const CNSYS_FIND_SET As String = "FIND_SET"                   '    SelectData
    Public Const CNSYS_SORT_SET As String = "SORT_SET"                   '    SelectData
    Public Const CNSYS_SUB_DATA1 As String = "SUB_DATA1"
    Public Const CNSYS_SUB_DATA2 As String = "SUB_DATA2"
    Public Const CNSYS_SUB_DATA3 As String = "SUB_DATA3"
    Public Const CNSYS_SUB_DATA4 As String = "SUB_DATA4"
    Public Const CNSYS_SUB_DATA5 As String = "SUB_DATA5"
    ''' <summary>
    ''' CNLstTbl holds the same text as CN_TABLENAME_LISTLIST, so a rename has to cover both names.
    ''' </summary>
    Public Const CNLstTbl As String = "PLTable"
    Public Const CNDtCnt As String = "SMDtCnt"
    Public Const CNFdCnt As String = "SMFdCnt"
    ''' <summary>
    ''' Each header table has a lines table whose name adds Lines to it, for example DMData and
    ''' DMDataLines. CN_TABLENAME_ALLINPUTLINES has no header constant of its own in this module.
    ''' </summary>
    Public Const CN_TABLENAME_UPDATESET As String = "DYData"      '更新設定用データテーブル

    Public Const CN_TABLENAME_MASTER As String = "DMData"             '照会画面用テーブル
    Public Const CN_TABLENAME_HISTORY As String = "DHData"           '履歴画面用テーブル
    Public Const CN_TABLENAME_WORK As String = "DWData"               'WORK画面用テーブル
    Public Const CN_TABLENAME_RESERVE As String = "DRData"        '予約用画面用テーブル
    Public Const CN_TABLENAME_LIST As String = "DSData"           '履歴一覧用テーブル
    Public Const CN_TABLENAME_MASK As String = "SMMask"               '条件入力用

    Public Const CN_TABLENAME_MASTERLINES As String = "DMDataLines"       '照会明細画面用テーブル
    Public Const CN_TABLENAME_HISTORYLINES As String = "DHDataLines"     '履歴画面用テーブル
    Public Const CN_TABLENAME_WORKLINES As String = "DWDataLines"         '照会画面用テーブル
    Public Const CN_TABLENAME_RESERVELINES As String = "DRDataLines"    '予約明細テーブル
    Public Const CN_TABLENAME_LISTLINES As String = "DSDataLines"      '履歴一覧用テーブル
    Public Const CN_TABLENAME_UPDATESETLINES As String = "DYDataLines"       '変換済テーブル
    Public Const CN_TABLENAME_DIGITCHECK As String = "DigitData"             '桁数一覧表
    Public Const CN_TABLENAME_DIGITCHECKLINES As String = "DigitDataLines"       '照会画面用テーブル
    Public Const CN_TABLENAME_ALLINPUTLINES As String = "DADataLines"       '入力一覧用テーブル

    '----------------------------------------------------------------------
    ' 更新用マスクテーブル定義
    '----------------------------------------------------------------------
    Public Const CN_TABLENAME_INPORT As String = "WInport"             '    更新用テーブル
    Public Const CN_TABLENAME_INPORTLINES As String = "WInportLines"             '    更新用テーブル
    Public Const CN_TABLENAME_INPORTMAX As String = "WInportMAXDIGIT"             '    更新用テーブル

    Public Const CN_TABLENAME_SHIP As String = "YBNO_SHIP"
    ''' <summary>
    ''' An Integer with no initializer, so it starts at 0.
    ''' </summary>
    Public PintSubCol As Integer

    'システムファイル情報
    '--------------------------------------------------------------------------
    Public Const CNMEM_NO As String = "MEM_NO"                                  'メモ番号
    Public Const CNMEM_TEXT As String = "MEM_TEXT"                              'メモ内容
    Public Const CNMEM_FILE As String = "MEM_FILE"                              'メモ画像
    '----------------------------------------------------------------------
    '   データマスタフィールド定義
    '----------------------------------------------------------------------
    Public Const CN_MASKFIELD_FNO As String = "F_No"
    Public Const CN_MASKFIELD_FNAME As String = "F_Name"
    Public Const CN_MASKFIELD_FTYPE As String = "F_Type"
    Public Const CN_MASKFIELD_FLENG As String = "F_Leng"
    Public Const CN_MASKFIELD_FIME As String = "F_Ime"
    Public Const CN_MASKFIELD_FDEF As String = "F_Def"
    Public Const CN_MASKFIELD_FFORMAT As String = "F_InputMask"
    Public Const CN_MASKFIELD_FABLE As String = "F_Setting"
    Public Const CN_MASKFIELD_FSECTION As String = "F_Section"
    Public Const CN_MASKFIELD_FFIND As String = "F_Find"
    Public Const CN_MASKFIELD_FDNP As String = "F_Dnp"
    Public Const CN_MASKFIELD_FOVERLAP As String = "F_Overlap"
    Public Const CN_MASKFIELD_FOLDNO As String = "F_OldNo"
    Public Const CN_MASKFIELD_FOLDDNP As String = "F_OldDnp"
    Public Const CN_MASKFIELD_FOLDTYPE As String = "F_OldType"
    Public Const CN_MASKFIELD_SIMPLICITY As String = "F_Simplicity"
    ''' <summary>
    ''' The field types are stored as display text and compared as strings; all seven values are
    ''' distinct. The memo-image text begins with the memo text, so a prefix test for the memo type
    ''' also matches the memo-image type, while an equality test does not.
    ''' </summary>
    Public Const CN_FIELDTYPE_STRING As String = "文字列"
    Public Const CN_FIELDTYPE_DATE As String = "日付"
    Public Const CN_FIELDTYPE_BOOLEAN As String = "チェック"
    Public Const CN_FIELDTYPE_NUMERIC As String = "数値"
    Public Const CN_FIELDTYPE_MEMO As String = "メモ"
    Public Const CN_FIELDTYPE_DATETIME As String = "日時"
    Public Const CN_FIELDTYPE_MEMOIMAGE As String = "メモ画像"

    'フィールド定義情報
    '--------------------------------------------------------------------------
    '8桁
    Public Const CN_DATAFIELD_DNODSP As String = "登録番号"
    ''' <summary>
    ''' The registration number has column name D_No, ID 0 and a grid width of 8.
    ''' </summary>
    Public Const CN_DATAFIELD_DNO As String = "D_No"              '照会一覧・履歴一覧
    Public Const CN_DATAFIELD_DNO_ID As Integer = 0           '照会一覧・履歴一覧
    Public Const CN_DATAFIELD_DNO_LENG As Integer = 8   '"グリッド表示列数（数値型）
    ''' <summary>
    ''' Arrays are Nothing until ReDim'd, so loops over them need a Nothing check or an earlier
    ''' allocation.
    ''' </summary>
    Public PD_FNO() As Integer
    Public PD_NSFNO() As Integer
    '8桁
    Public Const CN_DATAFIELD_WNODSP As String = "作業連番"
    Public Const CN_DATAFIELD_WNO As String = "W_No"              ' データマスターＦＮＯ
    ''' <summary>
    ''' Field IDs 501 to 507 and 511 to 515 sit apart from the low IDs that start at 0. No ID in
    ''' this module uses 508 to 510, and CN_DATAGRID_ID is 999. Each ID is distinct, so a Select
    ''' Case on them can tell every field apart.
    ''' </summary>
    Public Const CN_DATAFIELD_WNO_ID As Integer = 501
    Public Const CN_DATAFIELD_WNO_LENG As Integer = 8   '"グリッド表示列数（数値型）

    Public Const CN_DATAFIELD_LNODSP As String = "行番号"
    Public Const CN_DATAFIELD_LNO As String = "L_No"              ' データマスターＦＮＯ

    Public Const CN_DATAFIELD_UPDATE_DATE As String = "Update_Date"
    Public Const CN_DATAFIELD_UPDATE_DATEDSP As String = "指定更新日"
    Public Const CN_DATAFIELD_UPDATE_DATE_ID As Integer = 502
    Public Const CN_DATAFIELD_UPDATE_TEXT As String = "Update_Text"
    Public Const CN_DATAFIELD_UPDATE_TEXTDSP As String = "更新メモ"
    Public Const CN_DATAFIELD_UPDATE_TEXT_ID As Integer = 503
    Public Const CN_DATAFIELD_UPDATE_SET As String = "Set_Date"
    Public Const CN_DATAFIELD_UPDATE_SETDSP As String = "登録日"
    Public Const CN_DATAFIELD_UPDATE_SET_ID As Integer = 504
    Public Const CN_DATAFIELD_UPDATE_CHECK As String = "Update_Check"
    Public Const CN_DATAFIELD_UPDATE_CHECKDSP As String = "処理"
    Public Const CN_DATAFIELD_UPDATE_CHECK_ID As Integer = 505
    ''' <summary>
    ''' PrintCheck has a column name but no ID constant, unlike the other update and print fields
    ''' around it.
    ''' </summary>
    Public Const CN_DATAFIELD_PRINTCHECK As String = "PrintCheck"
    Public Const CN_DATAFIELD_PRINTDATE_ID As Integer = 506
    Public Const CN_DATAFIELD_PRINTDATE As String = "Print_Date"
    Public Const CN_DATAFIELD_PRINTDATE_DSP As String = "印刷日時"
    Public Const CN_DATAFIELD_UPDATE_NO As String = "Update_No"
    Public Const CN_DATAFIELD_UPDATE_NO_ID As Integer = 507

    Public Const CN_DATAGRID_ID As Integer = 999
    Public Const CN_DATAFIELD_AUTONO As String = "AutoNo"

    Public Const CN_DATAFIELD_KUWAKE As String = "KuwakeNo"
    Public Const CN_DATAFIELD_KUWAKEDSP As String = "区分番号"
    Public Const CN_DATAFIELD_KUWAKE_ID As Integer = 511

    Public Const CN_DATAFIELD_PRINTORDER As String = "PrintNo"
    Public Const CN_DATAFIELD_PRINTORDERDSP As String = "印刷順番"
    Public Const CN_DATAFIELD_PRINTORDER_ID As Integer = 512

    Public Const CN_DATAFIELD_KUGIRI As String = "Kugiri"
    Public Const CN_DATAFIELD_KUGIRIDSP As String = "区分区切"
    Public Const CN_DATAFIELD_KUGIRI_ID As Integer = 513

    Public Const CN_DATAFIELD_YMTTCD As String = "YamatoCode"
    Public Const CN_DATAFIELD_YMTTCDDSP As String = "着店/仕分CD"
    Public Const CN_DATAFIELD_YMTTCD_ID As Integer = 514

    Public Const CN_DATAFIELD_KUWABUN As String = "KuwakeKubun"
    Public Const CN_DATAFIELD_KUWABUNDSP As String = "区分分類"
    Public Const CN_DATAFIELD_KUWABUN_ID As Integer = 515


    ''' <summary>
    ''' Column names of the print-image table. Each one from CN_IMAGEDATA_SECTION to
    ''' CN_IMAGEDATA_ZORDER has a PD_IMAGEDATA_ field below with the same suffix, in the same order.
    ''' CNIMBAMSFT is the only one without such a partner.
    ''' </summary>
    Public Const CN_IMAGEDATA_SECTION As String = "ImgSect"
    Public Const CN_IMAGEDATA_TOP As String = "ImgTop"
    Public Const CN_IMAGEDATA_LEFT As String = "ImgLeft"
    Public Const CN_IMAGEDATA_HEIGHT As String = "ImgHeight"
    Public Const CN_IMAGEDATA_WIDTH As String = "ImgWidth"
    Public Const CN_IMAGEDATA_FONTNAME As String = "ImgFontName"
    Public Const CN_IMAGEDATA_FONTSIZE As String = "ImgFontSize"
    Public Const CN_IMAGEDATA_TYPE As String = "ImgType"
    Public Const CN_IMAGEDATA_DATANO As String = "ImgDataNo"
    Public Const CN_IMAGEDATA_LINENO As String = "ImgLine"
    Public Const CN_IMAGEDATA_ALIGN As String = "ImgAlign"
    Public Const CN_IMAGEDATA_SCALING As String = "ImgHenpei"
    Public Const CN_IMAGEDATA_KAKUDO As String = "ImgKakudo"
    Public Const CN_IMAGEDATA_FONTBOLD As String = "ImgBold"
    Public Const CN_IMAGEDATA_TEXT As String = "ImgText"
    Public Const CN_IMAGEDATA_COLOR As String = "ImgColor"
    Public Const CN_IMAGEDATA_PICH As String = "ImgPich"
    Public Const CN_IMAGEDATA_HUKA As String = "ImgHuka"
    Public Const CN_IMAGEDATA_SIKI As String = "ImgSiki"
    Public Const CN_IMAGEDATA_BARTYPE As String = "ImgBarType"
    Public Const CN_IMAGEDATA_BARHEIGHT As String = "ImgBarHeight"
    Public Const CN_IMAGEDATA_BARELEMENTWIDTH As String = "ImgBarElementWidth"
    Public Const CN_IMAGEDATA_BARBLACKRATIO As String = "ImgBarBlackRatio"
    Public Const CN_IMAGEDATA_BARWIDTH As String = "ImgBarWidth"
    Public Const CN_IMAGEDATA_BARBARRATIO As String = "ImgBarBarRatio"
    Public Const CN_IMAGEDATA_BARCHARGAP As String = "ImgBarCharGap"
    Public Const CN_IMAGEDATA_BARROTATET As String = "ImgBarRotate"
    Public Const CN_IMAGEDATA_BARCHECKSET As String = "ImgBarCheckSet"
    Public Const CN_IMAGEDATA_BARMESSAGESET As String = "ImgBarMessageSet"
    Public Const CN_IMAGEDATA_BARCHARHEIGHT As String = "ImgBarCharHeight"
    Public Const CN_IMAGEDATA_BARCHARWIDTH As String = "ImgBarCharWidth"
    Public Const CNIMBAMSFT As String = "ImgBamsft"
    Public Const CN_IMAGEDATA_BARCODE128START As String = "ImgBarCode128Start"
    Public Const CN_IMAGEDATA_BARITFSHOWBEARER As String = "ImgBarItfShowBearer"
    Public Const CN_IMAGEDATA_BARNW7CHECKSUM As String = "ImgBarNw7Checksum"
    Public Const CN_IMAGEDATA_BARFLATHEIGHT As String = "ImgBarFlatHeight"
    Public Const CN_IMAGEDATA_BARSTARTSTOP As String = "ImgBarStartStop"
    Public Const CN_IMAGEDATA_BARYUBINPOINT As String = "ImgBarYubinPoint"
    Public Const CN_IMAGEDATA_BARQRMODEL As String = "ImgBarQRModel"
    Public Const CN_IMAGEDATA_BARQRVERSION As String = "ImgBarQRVersion"
    Public Const CN_IMAGEDATA_BARQRLEVEL As String = "ImgBarQRLevel"
    Public Const CN_IMAGEDATA_BARQRMASK As String = "ImgBarQRMask"
    Public Const CN_IMAGEDATA_FORMAT As String = "ImgFormat"
    Public Const CN_IMAGEDATA_FONTITALIC As String = "ImgItalic"
    Public Const CN_IMAGEDATA_FONTUNDERLINE As String = "ImgUnderL"
    Public Const CN_IMAGEDATA_FONTSTRIKE As String = "ImgStrike"
    Public Const CN_IMAGEDATA_BITMAPFILE As String = "ImgBmpFile"
    Public Const CN_IMAGEDATA_BITMAPHEIGHT As String = "ImgBmpHeight"
    Public Const CN_IMAGEDATA_BITMAPWIDTH As String = "ImgBmpWidth"
    Public Const CN_IMAGEDATA_AUTOSET As String = "ImgAutoSet"
    Public Const CN_IMAGEDATA_AUTOWIDTH As String = "ImgAutoWidth"
    Public Const CN_IMAGEDATA_AUTOLINES As String = "ImgAutoLines"
    Public Const CN_IMAGEDATA_AUTOBEGIN As String = "ImgAutoBegin"
    Public Const CN_IMAGEDATA_GRAPHICTYPE As String = "ImgGraphicType"
    Public Const CN_IMAGEDATA_GRAPHICFILL As String = "ImgGraphicFill"
    Public Const CN_IMAGEDATA_GRAPHICLINE As String = "ImgGraphicLine"
    Public Const CN_IMAGEDATA_GRAPHICCOLOR As String = "ImgGraphicColor"
    Public Const CN_IMAGEDATA_GRAPHICSLOPE As String = "ImgGraphicSlope"
    Public Const CN_IMAGEDATA_LOCK As String = "ImgLock"
    Public Const CN_IMAGEDATA_TRANSPARENT As String = "ImgTransparent"
    Public Const CN_IMAGEDATA_ZORDER As String = "ImgZOrder"

    ''' <summary>
    ''' The dummy-print column names, paired with PD_IMAGEDATA_DUMMYSET and PD_IMAGEDATA_DUMMYCOUNT
    ''' below.
    ''' </summary>
    Public Const CN_IMAGEDATA_DUMMYSET As String = "DummySet"
    Public Const CN_IMAGEDATA_DUMMYCOUNT As String = "DummyCount"

    Public Const CN_IMAGESETTING_CONTROLNAME As String = "picImg"

    ''' <summary>
    ''' One Integer per print-image column name above, with the same suffix. Every one starts at 0,
    ''' so any two of them are equal until code assigns distinct values.
    ''' </summary>
    Public PD_IMAGEDATA_SECTION As Integer = 0
    Public PD_IMAGEDATA_TOP As Integer = 0
    Public PD_IMAGEDATA_LEFT As Integer = 0
    Public PD_IMAGEDATA_HEIGHT As Integer = 0
    Public PD_IMAGEDATA_WIDTH As Integer = 0
    Public PD_IMAGEDATA_FONTNAME As Integer = 0
    Public PD_IMAGEDATA_FONTSIZE As Integer = 0
    Public PD_IMAGEDATA_TYPE As Integer = 0
    Public PD_IMAGEDATA_DATANO As Integer = 0
    Public PD_IMAGEDATA_LINENO As Integer = 0
    Public PD_IMAGEDATA_ALIGN As Integer = 0
    Public PD_IMAGEDATA_SCALING As Integer = 0
    Public PD_IMAGEDATA_KAKUDO As Integer = 0
    Public PD_IMAGEDATA_FONTBOLD As Integer = 0
    Public PD_IMAGEDATA_TEXT As Integer = 0
    Public PD_IMAGEDATA_COLOR As Integer = 0
    Public PD_IMAGEDATA_PICH As Integer = 0
    Public PD_IMAGEDATA_HUKA As Integer = 0
    Public PD_IMAGEDATA_SIKI As Integer = 0
    Public PD_IMAGEDATA_BARTYPE As Integer = 0
    Public PD_IMAGEDATA_BARHEIGHT As Integer = 0
    Public PD_IMAGEDATA_BARELEMENTWIDTH As Integer = 0
    Public PD_IMAGEDATA_BARBLACKRATIO As Integer = 0
    Public PD_IMAGEDATA_BARWIDTH As Integer = 0
    Public PD_IMAGEDATA_BARBARRATIO As Integer = 0
    Public PD_IMAGEDATA_BARCHARGAP As Integer = 0
    Public PD_IMAGEDATA_BARROTATET As Integer = 0
    Public PD_IMAGEDATA_BARCHECKSET As Integer = 0
    Public PD_IMAGEDATA_BARMESSAGESET As Integer = 0
    Public PD_IMAGEDATA_BARCHARHEIGHT As Integer = 0
    Public PD_IMAGEDATA_BARCHARWIDTH As Integer = 0
    Public PD_IMAGEDATA_BARCODE128START As Integer = 0
    Public PD_IMAGEDATA_BARITFSHOWBEARER As Integer = 0
    Public PD_IMAGEDATA_BARNW7CHECKSUM As Integer = 0
    Public PD_IMAGEDATA_BARFLATHEIGHT As Integer = 0
    Public PD_IMAGEDATA_BARSTARTSTOP As Integer = 0
    Public PD_IMAGEDATA_BARYUBINPOINT As Integer = 0
    Public PD_IMAGEDATA_BARQRMODEL As Integer = 0
    Public PD_IMAGEDATA_BARQRVERSION As Integer = 0
    Public PD_IMAGEDATA_BARQRLEVEL As Integer = 0
    Public PD_IMAGEDATA_BARQRMASK As Integer = 0
    Public PD_IMAGEDATA_FORMAT As Integer = 0
    Public PD_IMAGEDATA_FONTITALIC As Integer = 0
    Public PD_IMAGEDATA_FONTUNDERLINE As Integer = 0
    Public PD_IMAGEDATA_FONTSTRIKE As Integer = 0
    Public PD_IMAGEDATA_BITMAPFILE As Integer = 0
    Public PD_IMAGEDATA_BITMAPHEIGHT As Integer = 0
    Public PD_IMAGEDATA_BITMAPWIDTH As Integer = 0
    Public PD_IMAGEDATA_AUTOSET As Integer = 0
    Public PD_IMAGEDATA_AUTOWIDTH As Integer = 0
    Public PD_IMAGEDATA_AUTOLINES As Integer = 0
    Public PD_IMAGEDATA_AUTOBEGIN As Integer = 0
    Public PD_IMAGEDATA_GRAPHICTYPE As Integer = 0
    Public PD_IMAGEDATA_GRAPHICFILL As Integer = 0
    Public PD_IMAGEDATA_GRAPHICLINE As Integer = 0
    Public PD_IMAGEDATA_GRAPHICCOLOR As Integer = 0
    Public PD_IMAGEDATA_GRAPHICSLOPE As Integer = 0
    Public PD_IMAGEDATA_LOCK As Integer = 0
    Public PD_IMAGEDATA_TRANSPARENT As Integer = 0
    Public PD_IMAGEDATA_ZORDER As Integer = 0

    ''' <summary>
    ''' Another set of Integers that start at 0; they have no matching column-name constants in this
    ''' module.
    ''' </summary>
    Public PD_IMAGEDATAwCtlName As Integer = 0
    Public PD_IMAGEDATAwCtlTag As Integer = 0
    Public PD_IMAGEDATAwFont As Integer = 0
    Public PD_IMAGEDATAwDigit As Integer = 0
    Public PD_IMAGEDATAwWorkDigit As Integer = 0
    Public PD_IMAGEDATAwFontColor As Integer = 0
    Public PD_IMAGEDATAwStringBegin As Integer = 0
    Public PD_IMAGEDATAwStringEnd As Integer = 0
    Public PD_IMAGEDATAwCtlDelete As Integer = 0
    Public PD_IMAGEDATAwCtlSelect As Integer = 0
    Public PD_IMAGEDATAwCtlObj As Integer = 0
    Public PD_IMAGEDATAwCtlTop As Integer = 0
    Public PD_IMAGEDATAwCtlLeft As Integer = 0
    Public PD_IMAGEDATAwCtlHeight As Integer = 0
    Public PD_IMAGEDATAwCtlWidth As Integer = 0
    Public PD_IMAGEDATAwFieldDigit As Integer = 0

    Public PD_IMAGEDATA_DUMMYSET As Integer = 0
    Public PD_IMAGEDATA_DUMMYCOUNT As Integer = 0
    'データマスク情報
    '--------------------------------------------------------------------------
    Public PD_ROWFORMAT As DataRow
    Public PD_MSGTITLE As String         ' MessageBoxStyleタイトル

    'ImeModeの
    '--------------------------------------------------------------------------
    Public PSetId As Integer            'IMEモード設定用ID
    Public BolAct As Boolean            'IMEモード設定用状況フラグ
    Public HandleCount As Integer             '起動パラメタ
    Public HandlePictureBox As PictureBox         'PictureBox
    ''' <summary>
    ''' A field rather than a Const, so its text can be reassigned at run time.
    ''' </summary>
    Public CN_CONTROLSIZE_CHECKSTRING As String = "ABCDIFGHIJKLMNOPQRSTUVWXYZ01234567890"
    ''' <summary>
    ''' A Size is a value type; reading this field gives a copy, so PD_SIZE_MAINFORM.Width can be
    ''' set only on the field itself, not on a copy.
    ''' </summary>
    Public PD_SIZE_MAINFORM As Size

    ''' <summary>
    ''' Three arrays of ConTxtFeild structures that start as Nothing. Each element is changed in
    ''' place only through its index.
    ''' </summary>
    Public PD_CARDFORM_CONTROL() As ConTxtFeild
    Public DisplayFields() As ConTxtFeild      'Input text box control
    Public GridFields() As ConTxtFeild      'Drid disply feild control

    ''' <summary>
    '''  書式デザイン注意
    ''' </summary>
    Public PD_TARGETCOLOR As Color = Color.Coral
    Public PD_TARGETBORDERWIDTH As Single = 0.3
    Public PD_PANELMARGIN As Integer = 2                    ' 指定コントロール回り枠幅
    Public PD_CONTROLCOUNT As Integer = 0

    Public Const CN_LABELNAME As String = "LBL"
    Public Const CN_CONTROLNAME As String = "CTL"
    Public Const CN_LABELPANELNAME As String = "PANELLBL"
    Public Const CN_CONTROLPANELNAME As String = "PANELCTL"
    Public Const CN_CONTROLMAINPANEL As String = "MAINPANEL"  '参照パラメータ用フィールドサイズ

    ''' <summary>
    ''' CN_CONTROLCOUNT is a fixed 0, while PD_CONTROLCOUNT above is a mutable counter that also
    ''' starts at 0.
    ''' </summary>
    Public Const CN_CONTROLCOUNT As Integer = 0

    ''' <summary>
    ''' Arrays of structures, so setting PD_CARD_CONTROLSET = PD_CARD_CONTROL(i) copies the
    ''' element's fields. The Font fields inside the copy still refer to the same Font objects as
    ''' the original.
    ''' </summary>
    Public PD_CARD_CONTROL() As PC_FORMCONTROL_CONTEXT
    Public PD_ORIG_CONTROL() As PC_FORMCONTROL_CONTEXT
    Public PD_CARD_CONTROLSET As PC_FORMCONTROL_CONTEXT
    Public PD_PRINTAdd1 As String = ""
    ''' <summary>
    ''' 印刷ＬＡＹＯＵＴ　構造体
    ''' </summary>
    Public PD_PRINTIMAGE_CONTROL() As PC_PRINTIMAGE_CONTEXT
    Public PD_PRINTIMAGE_SET As PC_PRINTIMAGE_CONTEXT
    Public PD_DATATABLE_COPY As DataTable
    Public PD_PRINTIMAGE_COPY() As PC_PRINTIMAGE_CONTEXT

    ''' <summary>
    ''' Designer display colours. All thirteen are different named colours, so each kind of element
    ''' can be told apart on screen. As fields they can be changed at run time.
    ''' </summary>
    Public PD_PRINTIMAGE_COLOR_LABEL As Color = Color.Red
    Public PD_PRINTIMAGE_COLOR_KIHON As Color = Color.Blue
    Public PD_PRINTIMAGE_COLOR_LINES As Color = Color.SeaGreen
    Public PD_PRINTIMAGE_COLOR_DA As Color = Color.DarkViolet
    Public PD_PRINTIMAGE_COLOR_MEMO As Color = Color.Pink
    Public PD_PRINTIMAGE_COLOR_CONST As Color = Color.YellowGreen
    Public PD_PRINTIMAGE_COLOR_SECTION As Color = Color.Gainsboro
    Public PD_PRINTIMAGE_COLOR_GRID As Color = Color.LightGray
    Public PD_PRINTIMAGE_COLOR_PAPER As Color = Color.White
    Public PD_PRINTIMAGE_COLOR_NOPRINT As Color = Color.LemonChiffon
    Public PD_PRINTIMAGE_COLOR_POSITION As Color = Color.Azure
    Public PD_PRINTIMAGE_COLOR_POSITIONGAID As Color = Color.Cyan
    Public PD_PRINTIMAGE_COLOR_OUTSIDE As Color = Color.Purple

    ''' <summary>
    ''' Run-time flags that start as False or Nothing.
    ''' </summary>
    Public PD_SYSTEMTABLE_CHECK As Boolean = False                                      'DBテーブル項目チェック
    Public PD_DATAFOLDER_CHECK As Boolean = False
    Public PD_DATATABLE_SECTIONSET As DataTable = Nothing
    Public PD_TESTPRINT_RUN As Boolean = False                    'テストプリントかを判定
    ''' <summary>
    ''' A Bitmap holds a GDI+ handle until it is disposed.
    ''' </summary>
    Public PD_BMPDOT As Bitmap = Nothing  'ドットマークの画像を作る
    ''' <summary>
    ''' A column list for the printer tables. The spellings PaperWidht, ImpositionVartical and
    ''' SpacingVartical have to match the table's actual column names exactly. The list ends without
    ''' a trailing space, unlike CN_MASKTABLE_FIELD.
    ''' </summary>
    Public PC_FIELDLIST_PRNTERTBL As String = "PFormNo, PFormName, SettingNo, PrinterName, PaperName, SourceName, MarginTop, MarginLeft, Landscape, PaperHeight, PaperWidht, ImpositionVartical, ImpositionHorizontal, ImpositionCourse, LabelSizeHeight, LabelSizeWidth, SpacingVartical, SpacingHorizontal, Rotation, GridLine, UserName, DefaultCheck, DriverData, Kushizashi, Kumisu"
    ''' <summary>
    ''' Created during the module's type initialization. If the Shift_JIS code page cannot be
    ''' obtained, GetEncoding throws, and the first access to any member of this module fails with a
    ''' TypeInitializationException.
    ''' </summary>
    Public P_SJis As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Module-wide loop bounds and indexes. A routine that loops on one of these and calls another
    ''' routine that uses the same variable finds its counter changed when the call returns.
    ''' </summary>
    Public FirstLoopIndex As Integer = 0
    Public P_iEnd_i As Integer = 0
    Public SecondLoopIndex As Integer = 0
    Public P_iEnd_ii As Integer = 0
    Public ThirdLoopIndex As Integer = 0
    Public P_iEnd_iii As Integer = 0
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Public P_PPIMG_FIELD As String = ""

    ''' <summary>
    ''' A combo-box item that pairs an index with its display text.
    ''' </summary>
    Public Class CL_COMBOCOLUMN
        Public CL_COMBOCOLUMN_INDEX As Integer
        Public CL_COMBOCOLUMN_STRING As String
        ''' <summary>
        ''' The parameters have the same names as the fields, so Me. is what makes each assignment
        ''' reach the field. Without Me., the value would be written back into the parameter.
        ''' </summary>
        Public Sub New(ByVal CL_COMBOCOLUMN_INDEX As Integer, ByVal CL_COMBOCOLUMN_STRING As String)
            Me.CL_COMBOCOLUMN_INDEX = CL_COMBOCOLUMN_INDEX
            Me.CL_COMBOCOLUMN_STRING = CL_COMBOCOLUMN_STRING
        End Sub
        ''' <summary>
        ''' List and combo controls show an item's ToString when no DisplayMember is set, so only
        ''' the text is shown while the index stays available on the selected item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return CL_COMBOCOLUMN_STRING
        End Function
    End Class

    ''' <summary>
    ''' The layout record for one card or form control. As a structure held in arrays, it has the
    ''' same copy-on-assign behaviour as ConTxtFeild, but its Font fields are shared references.
    ''' </summary>
    Public Structure PC_FORMCONTROL_CONTEXT
        Public sUSE As Boolean          'フィールド定義　マスキングされたフィールド用
        Public sTYPE As Integer
        Public sDATANO As Integer               'データ番号
        Public sDATANAME As String              'データ名
        Public sDATATYPE As Byte                '文字(N:0) 漢字(K:1) 数値(I:2) 日付(D:3) ﾌﾗｸﾞ(F:4)
        Public sIMEMODE As String
        ''' <summary>
        ''' The IME mode is kept twice, once as text in sIMEMODE and once as the ImeMode enum here.
        ''' Updating one does not update the other.
        ''' </summary>
        Public sIntIMEMODE As ImeMode
        Public sINPUTMASK As Byte
        Public sMAXDIGIT As Integer             '最大桁数
        Public sFORMATSTRING As String              '最大桁数
        Public sFINDTYPE As Integer             '最大桁数
        Public sPRINTSET As Integer             '最大桁数
        Public sFURIKANASET As Integer              '最大桁数
        Public sYUBINSET As String              '最大桁数
        Public sINPUTSUPPORT As String              '最大桁数
        ''' <summary>
        ''' Position and size are Singles, so they need converting before being assigned to a
        ''' control's Integer Top, Left, Height or Width.
        ''' </summary>
        Public sCTLTOP As Single
        Public sCTLLEFT As Single
        Public sCTLHEIGHT As Single
        Public sCTLWIDTH As Single
        Public sFONT As Font
        Public sFORECOLOR As Color
        Public sBACKCOLOR As Color
        Public sBORDERWIDTH As Single
        Public sBORDERCOLOR As Color
        Public sTABINDEX As Integer
        Public sALIGN As Integer
        Public sTEXT As String
        Public sMULTILINEDIGIT As Integer
        Public sMULTILINELINE As Integer
        Public sREFERENCETOP As Single
        Public sREFERENCELEFT As Single
        Public sREFERENCEHEIGHT As Single
        Public sREFERENCEWIDTH As Single
        Public sREFERENCEFONT As Font
        Public sGRIDWINDOWTOP As Single
        Public sGRIDWINDOWLEFT As Single
        ''' <summary>
        ''' Unlike the other grid values, the column width is a String, so it needs parsing before
        ''' numeric use.
        ''' </summary>
        Public sGRIDCOLUMNWIDTH As String
        Public sGRIDROWHEIGHT As Integer
        Public sGRIDFONT As Font
        Public sCONTROLNAME As String           'カード・印刷フォーム用
    End Structure

    ''' <summary>
    ''' One element of a print layout. It gathers text, font, barcode, QR-code and graphic settings
    ''' in a single record, so a single array can describe every kind of printed element.
    ''' </summary>
    Public Structure PC_PRINTIMAGE_CONTEXT
        Public sDATATYPE As Integer
        Public sFILDSNO As Integer
        Public sLinesCountE As Integer
        Public sLENG As Integer
        Public sSCALING As Integer
        Public sANGLE As Integer
        Public sRECTTOP As Single
        Public sRECTLEFT As Single
        Public sRECTHEIGHT As Single
        Public sRECTWIDTH As Single
        ''' <summary>
        ''' sFONT is a shared Font reference, while sFONTNAME further down is separate text.
        ''' Changing one does not change the other.
        ''' </summary>
        Public sFONT As Font
        Public sFONTCOLOR As Color

        Public sAUTOSET As Byte
        Public sAUTOWIDTH As Single
        Public sAUTOLINES As Single
        Public sAUTOBEGIN As String
        Public sALIGNMENT As Byte
        Public sCHARGAP As Single
        Public sIMAGEFILE As String
        Public sIMAGEHEIGHT As Single
        Public sIMAGEWIDTH As Single
        Public sTEXT As String

        Public sSTRINGBEGIN As String
        Public sSTRINGEND As String
        Public sSTRINGFORMAT As String
        Public sCALCULATION As String

        Public sBARTYPE As Byte
        ''' <summary>
        ''' The barcode sizes mix Double and Single, so assigning a Double such as sBARHEIGHT to a
        ''' Single drops precision.
        ''' </summary>
        Public sBARHEIGHT As Double
        Public sBARELEMENTWIDTH As Single
        Public sBARBLACKRATIO As Integer
        Public sBARWIDTH As Double
        Public sBARBARRATIO As Double
        Public sBARCHARGAP As Double
        Public sBARROTATE As Byte
        Public sBARCHECKSET As Byte
        Public sBARMESSAGESET As Byte
        Public sBARCHARHEIGHT As Double
        Public sBARCHARWIDTH As Double
        Public sBARCODE128START As Byte
        Public sBARITFSHOWBEARER As Byte
        Public sBARNW7CHECKSUM As Byte
        Public sBARFlATHEIGHT As Byte
        Public sBARSTARTSTOP As String
        Public sBARYUBINPOINT As Double

        ''' <summary>
        ''' The QR settings are Bytes, limited to 0 to 255 like the other Byte members.
        ''' </summary>
        Public sBARQRMODEL As Byte
        Public sBARQRVERSION As Byte
        Public sBARQRLEVEL As Byte
        Public sBARQRMASK As Byte

        Public sGRAPHICTYPE As Byte
        Public sGRAPHICFILL As Byte
        Public sGRAPHICLINE As Single
        Public sGRAPHICCOLOR As Color
        Public sGRAPHICSLOPE As Byte
        Public sLOCK As Boolean

        ''' <summary>
        ''' wLeng and wText are ordinary members of the structure, copied along with the rest
        ''' whenever an element is copied.
        ''' </summary>
        Public wLeng As Integer
        Public wText As String
        Public sTRANSPARENT As Boolean
        Public sZORDER As Integer
        Public sSECTION As Integer
        Public sFONTNAME As String
    End Structure
End Module
