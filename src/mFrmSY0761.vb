Imports Microsoft.Win32
Imports System.Data
Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

Partial Public Class mFrmSY0761
    ''' <summary>
    ''' True only when Load opened the connection itself because mcnnMate was closed; FormClosed
    ''' then closes it, while a connection that was already open is left for its owner.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Full path of the layout XML, set in subXml_画面定義_Read as the startup folder plus
    ''' mstr画面定義_File; it is also read by the write in subXML_NoFile.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Relative to the application folder and beginning with a backslash so that it can be appended
    ''' directly to gstrAPL_PATH; Shown also passes it to the range dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\SY0761_春華堂夜間書出.xml"
    ''' <summary>
    ''' The same encoding is used to read and to write the layout XML, so a file this form writes
    ''' can be read back by it.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds every layout record as one comma-separated string per field; it is filled either by
    ''' deserializing the file or by the defaults in subXML_NoFile.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' Built once for XmlData and used for both directions of the layout file.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String
    ''' <summary>
    ''' Index from the last Got event; a repeated Got for the same index returns at once. It starts
    ''' at 0, so a first Got with index 0 is also skipped.
    ''' </summary>
    Private mintBakGot_e As Integer
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False
    Private mtrnOracle As OracleTransaction
    ''' <summary>
    ''' Export selectors read by fnc処理実行. Load sets all five True, and fnc実行条件チェック replaces them
    ''' with the checkbox states before a manual run; an automatic run skips that check and so runs
    ''' all five.
    ''' </summary>
    Private mblnGoKyakurif As Boolean
    Private mblnGoBunurif As Boolean
    Private mblnGoTanurif As Boolean
    Private mblnGoKokyakuf As Boolean
    Private mblnGoShohinf As Boolean
    ''' <summary>
    ''' Line counts per export, reset to 0 at the start of fnc処理実行 and raised by one per written
    ''' line through fncOutputCSV's ByRef parameter; they are logged and shown in the dialog.
    ''' </summary>
    Private mintCntKyakurif As Integer
    Private mintCntBunurif As Integer
    Private mintCntTanurif As Integer
    Private mintCntKokyakuf As Integer
    Private mintCntShohinf As Integer
    ''' <summary>
    ''' Per-digit weights for fncＪＡＮ_Chk_Add: character i of this string multiplies digit i of the
    ''' 14-digit work value, alternating 3 and 1.
    ''' </summary>
    Private mstrJAN_Value As String = "31313131313131"
    ''' <summary>
    ''' Modulus for the check digit: the digit is (10 - sum Mod 10) Mod 10.
    ''' </summary>
    Private mintMOD_Value As Integer = 10

    ''' <summary>
    ''' Layout record set serialized as a whole to the XML file. Each field is one comma-separated
    ''' record whose positions are fixed by the parser that reads it, so inserting a value shifts
    ''' every later field. The default text stores the five export rows in Xml大分類, Xml分類, Xml部門,
    ''' Xml仕入先 and Xmlメーカー, whatever the field names say.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String

        ''' <summary>
        ''' Checkbox and radio group records are read by parsers that index positions 1 to 38: six
        ''' group fields, then eight blocks of flag, X, Y and caption.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        ''' <summary>
        ''' Report header records are read by sub帳票ヘッダー項目定義変換処理, which indexes positions 0 to 30, so
        ''' each needs at least 31 comma-separated parts.
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        ''' <summary>
        ''' Printer name; it becomes gstrPrinterNm and appears in header slot 11 only when it is not
        ''' blank.
        ''' </summary>
        Public Xmlプリンター As String

    End Structure

    ''' <summary>
    ''' A Windows Forms UI needs a single-threaded apartment; Application.Run keeps the message loop
    ''' going until this form closes, which ends the program.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New mFrmSY0761)
    End Sub

#Region "終了処理"
    ''' <summary>
    ''' Saves the staff number, level and last CSV write path back into the shared settings before
    ''' psb共通終了, so that call sees the current values. It then closes the connection only when this
    ''' form opened it, and drops the shared helpers and sub-forms. Nothing may use gobjCommDB after
    ''' this handler.
    ''' </summary>
    Private Sub mFrmSY0761_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ''XML格納
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '*********************************************************************
        '***   共通終了処理を行う
        '*********************************************************************
        gobjCommDB.psb共通終了()

        ' A connection adopted in Load (mblnDBOpen False) stays open here.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' Set to Nothing after its last use; the master helpers still hold their own mobjcommDB
        ' references until they are released below.
        gobjCommDB = Nothing         'メンバーのクラスを開放

        '*********************************************************************
        '***   各クラスの開放
        '*********************************************************************
        gobjTenpo = Nothing               '店舗マスタコントロール解放
        gobjSystm = Nothing           'システム内部コントロール解放
        gobjBumon = Nothing           '部門マスタコントロール解放
        gobjSyohn = Nothing           '商品マスタコントロール解放
        gobjKyaku = Nothing           '顧客マスタコントロール解放
        gobjMaker = Nothing           'メーカーマスタコントロール解放
        gobjSNAME = Nothing           'その他名称マスタコントロール解放
        '*********************************************************************
        '***   各画面の開放
        '*********************************************************************
        gFrmMs_Get = Nothing     '汎用コード退避
        gFrmモニター明細 = Nothing     'モニター明細退避
        gFrm集計明細 = Nothing         '集計明細退避
        gFrmプリント範囲 = Nothing
    End Sub
#End Region

#Region "開始-画面クリア処理"
    ''' <summary>
    ''' Startup sequence in dependency order: the application path, then common start, then the
    ''' database, then the connection and common object shared with every helper, then system date
    ''' and settings, then the layout file (which needs the path), then system and other-name
    ''' masters for folders and FTP, then the result table schemas. Failing either common start or
    ''' DB open shows a message and ends the program with End.
    ''' </summary>
    Private Sub mFrmSY0761_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim wkGroup As String
        Dim wkGroupSplit() As String

        'バージョン情報 
        gstrVER = "Ver " & Me.ProductVersion

        '*********************************************************************
        '***   アプリケーションルートパスの設定
        '*********************************************************************
        gstrAPL_PATH = Application.StartupPath

        ' Must be set before pfc共通開始, which is called next with this path already in place.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通変数の開始
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' When the shared connection is closed, gobjCommDB opens one and this form adopts it and
        ' marks itself as the owner. Otherwise the open connection is pushed into gobjCommDB and
        ' FormClosed will leave it open.
        If mcnnMate.State = ConnectionState.Closed Then
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If


        '*********************************************************************
        '***   DBOPEN
        '*********************************************************************
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every master helper and sub-form receives the same connection object, so all their
        ' queries run on one session.
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKyaku.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        '*********************************************************************
        '***   共通処理クラスのセット
        '*********************************************************************
        gobjTenpo.mobjcommDB = gobjCommDB
        ' Master helpers look up messages and write logs through this common object, so it must be
        ' set before any helper call below.
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKyaku.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '*********************************************************************
        '***   共通項目セット
        '*********************************************************************
        gobjCommDB.pfcGetSysdate()

        'システム日付格納
        gintSTART_Date = gobjCommDB.mintSYSDATE
        ' pfcGetSysdate on the previous unnumbered line fills both values; gintSTART_Date is a
        ' yyyyMMdd integer that Shown uses as the default processing date.
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '*********************************************************************
        '***   INI項目セット
        '*********************************************************************
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Settings are copied from the deserialized configuration into globals once; later code
        ' reads the globals, and FormClosed writes three of them back.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' Command() returns the argument text after the program name; subXml_to_項目Data splits it
        ' on commas into gudtCommandData(1..5).
        mstrCommand = Command()

        ' Runs after gstrAPL_PATH and gobjCommDB are ready, since it builds the path from the
        ' former and its error branch uses the latter for messages.
        Call subXml_画面定義_Read()

        '---- システム情報取得 ----
        Call gobjSystm.subシステム_Clear_All()
        ' Clears the system record set, keys row 0 by company and then fetches; everything below
        ' reads row 0.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        '---- 会計期間所得 ----
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        ' Fiscal start and closing day go to the date helper together with the week start from the
        ' settings.
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        With gobjSystm
            ' The two address lines are trimmed and joined with no separator.
            gstrSysADDR = .mudtSYSTM(0).mstrADDR1.Trim + .mudtSYSTM(0).mstrADDR2.Trim
            gstrSysNM = .mudtSYSTM(0).mstrNM
            gstrSysTel = .mudtSYSTM(0).mstrTEL
        End With
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        'その他マスタ ore CSV OUTPUT Folder
        gstrOutput_Folder = "C:\CSV"
        ' Other-names master key company/999/230; when found, its NM2 replaces the default output
        ' folder set on the line above.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 230

            If .fncその他名_get() = True Then
                gstrOutput_Folder = .mudtSNAME(0).mstrNM2
            End If
        End With

        'BACK UP FILE出力Folder
        gstrBack_Folder = "C:\CSV\BACK"
        ' Key 999/231 gives the backup folder in NM2 and retention days in VALUE1. With no record
        ' the retention stays 0, which turns off pruning in SubOK_File_Delete.
        gintBack_Date = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 231

            If .fncその他名_get() = True Then
                gstrBack_Folder = .mudtSNAME(0).mstrNM2
                gintBack_Date = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' CreateDirectory creates missing parent folders and does nothing if the folder exists, so
        ' later File.Move and StreamWriter calls have a target.
        System.IO.Directory.CreateDirectory(gstrOutput_Folder)
        System.IO.Directory.CreateDirectory(gstrBack_Folder)

        'FTP接続先ADDR　USER PASSWORD
        gstrFtpAddr = ""
        ' Key 999/239: NM2 must hold three quoted parts joined by a quote, full-width colon, quote
        ' sequence. "A"："B"："C" splits into "A, B and C", and stripping the remaining quotes gives
        ' A, B and C, used as user, password and FTP address in that order.
        gstrFtpUser = ""
        gstrFtpPass = ""
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 239

            If .fncその他名_get() = True Then
                wkGroup = .mudtSNAME(0).mstrNM2
                wkGroupSplit = Split(wkGroup, """：""")
                gstrFtpUser = Replace(wkGroupSplit(0), """", "")
                gstrFtpPass = Replace(wkGroupSplit(1), """", "")
                gstrFtpAddr = Replace(wkGroupSplit(2), """", "")
            End If
        End With

        ' Gives gFrmSyoring a reference back to this form before any export shows it.
        gFrmSyoring.mFrmSY0761_ = Me

        ' All exports are selected by default; an automatic run relies on this because it never
        ' reads the checkboxes.
        mblnGoKyakurif = True
        mblnGoBunurif = True
        mblnGoTanurif = True
        mblnGoKokyakuf = True
        mblnGoShohinf = True

        gFrmモニター明細.ShowInTaskbar = False
        gFrm集計明細.ShowInTaskbar = False

        ' Schemas and primary keys have to exist before any NewRow or Rows.Find; they are built
        ' once here because adding the same column names again would throw.
        Call SubKyakurifDataTable_Set()
        Call SubBunurifDataTable_Set()
        Call SubTanurifDataTable_Set()
    End Sub

    ''' <summary>
    ''' Wires every range-dialog event to this form, passes it the parsed layout, fills its header
    ''' and function-key panels, chooses default dates and then shows it modally. When the dialog
    ''' returns, this form closes, which ends Application.Run.
    ''' </summary>
    Private Sub FrmSY0761_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer
        Dim dtFrom As DateTime
        With gFrmプリント範囲

            ' The dialog raises these events with an index argument; each handler below reacts to
            ' its own event.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg

            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The dialog receives the layout file name and the command, checkbox, radio and item
            ' definitions parsed in Load.
            .mstr画面定義_File = Me.mstr画面定義_File
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' Title is the Memo1 field of slot 0, i.e. field 17 of the title record, trimmed at
            ' the end.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            ' Caption is the program ID followed by the title with both half-width and full-width
            ' spaces removed.
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            With .CntHP
                ' Header slots: 0 title, 1 name, 2 version, then label/value pairs for store,
                ' terminal and staff.
                .mcntHP_Init()
                .mcntHP_NAME(0) = gHeaderTitle
                .mcntHP_NAME(1) = gstrName
                .mcntHP_NAME(2) = gstrVER
                .mcntHP_NAME(3) = "店舗番号:"
                .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
                .mcntHP_NAME(5) = "端末番号:"
                .mcntHP_NAME(6) = Format(gintIni端末, "####0")
                .mcntHP_NAME(7) = "担当者:"
                .mcntHP_NAME(8) = Format(glngIni担当者, "####0")

                'プリンター名をヘッダーに追加
                If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                    .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                End If

                .mcntHP_Disp()
            End With

            With .CntFP
                ' Function-key slots are addressed through the C_F constants, except F9, which
                ' uses index 9 directly. At this point only F1 and F12 are flagged enabled.
                .mcntFP_Init()

                'F1　項目設定
                .mcntFPintF_FUNC(0) = True
                .mcntFPintF_FUNC(C_F終了) = True
                .mcntFPstrL_NAME(C_F終了) = "F1"
                .mcntFPstrB_NAME(C_F終了) = "終了"
                .mcntFPcolBColor(C_F終了) = Color.LightCoral
                .mcntFPcolFColor(C_F終了) = Color.Black

                'F3　項目設定
                .mcntFPintF_FUNC(C_F中止) = False
                .mcntFPstrL_NAME(C_F中止) = "F3"
                .mcntFPstrB_NAME(C_F中止) = "中止"
                .mcntFPcolBColor(C_F中止) = Color.LightPink
                .mcntFPcolFColor(C_F中止) = Color.Red

                'F5　項目設定
                .mcntFPintF_FUNC(C_F印刷) = False
                .mcntFPstrL_NAME(C_F印刷) = "F5"
                .mcntFPstrB_NAME(C_F印刷) = "表示"
                .mcntFPcolBColor(C_F印刷) = gcolB表示
                .mcntFPcolFColor(C_F印刷) = gcolF表示

                'F6　項目設定
                .mcntFPintF_FUNC(C_F即印刷) = False
                .mcntFPstrL_NAME(C_F即印刷) = "F6"
                .mcntFPstrB_NAME(C_F即印刷) = "即印字"
                .mcntFPcolBColor(C_F即印刷) = gcolB即印字
                .mcntFPcolFColor(C_F即印刷) = gcolF即印字

                'F7　項目設定
                .mcntFPintF_FUNC(C_FＰＤＦ) = False
                .mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
                .mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
                .mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
                .mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

                'F8　項目設定
                .mcntFPintF_FUNC(C_FＣＳＶ) = False
                .mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
                .mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
                .mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
                .mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

                'F9　項目設定
                .mcntFPintF_FUNC(9) = False
                .mcntFPstrL_NAME(9) = "F9"
                .mcntFPstrB_NAME(9) = "再分析"
                .mcntFPcolBColor(9) = gcolBＣＳＶ
                .mcntFPcolFColor(9) = gcolFＣＳＶ

                'F12　項目設定
                .mcntFPintF_FUNC(C_F実行) = True
                .mcntFPstrL_NAME(C_F実行) = "F12"
                .mcntFPstrB_NAME(C_F実行) = "実行"
                .mcntFPcolBColor(C_F実行) = Color.White
                .mcntFPcolFColor(C_F実行) = Color.Black

                'F13　項目設定
                .mcntFPintF_FUNC(C_F担当) = False
                ' Key label text is stored exactly as written here, including the trailing space.
                .mcntFPstrL_NAME(C_F担当) = "F1 "
                .mcntFPstrB_NAME(C_F担当) = "担当者"
                .mcntFPcolBColor(C_F担当) = Color.LightGray
                .mcntFPcolFColor(C_F担当) = Color.Black

                'F17　項目設定
                .mcntFPintF_FUNC(C_F設定) = False
                .mcntFPstrL_NAME(C_F設定) = "F5 "
                .mcntFPstrB_NAME(C_F設定) = "設定"
                .mcntFPcolBColor(C_F設定) = Color.LightGray
                .mcntFPcolFColor(C_F設定) = Color.Black

            End With

            ' Copies enabled flags 1 to 24 into the dialog's Fkey array; slot 0 is not copied.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' Slot 8 is filled again with five-digit padding, replacing the "####0" text set
            ' above, e.g. staff 12 shows as "00012".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Final key state: end, cancel, execute, staff and settings on; display, immediate
            ' print, PDF and CSV off. subFkey_Function applies it to the dialog.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = False
            .Fkey(C_F即印刷) = False	'即印字
            .Fkey(C_FＰＤＦ) = False
            .Fkey(C_FＣＳＶ) = False
            .Fkey(C_F実行) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            .subFkey_Function()


            ' Must run before the date defaults because it decides gblnAutoRun.
            subCommand_処理()

            If gblnAutoRun = True Then
                ' The yyyyMMdd integer is formatted with hyphens, parsed, moved back one day and
                ' formatted back to yyyyMMdd, so an automatic run always processes the previous
                ' day, across month and year ends too.
                dtFrom = Date.Parse(Format(gintSTART_Date, "0000-00-00"))
                .gudt項目Data(C_日付).mlngInitFrom = Format(dtFrom.AddDays(-1), "yyyyMMdd")
                .gudt項目Data(C_日付).mlngInitTo = Format(dtFrom.AddDays(-1), "yyyyMMdd")
            Else
                ' A manual run defaults both ends of the date range to the system date taken in
                ' Load.
                .gudt項目Data(C_日付).mlngInitFrom = gintSTART_Date
                .gudt項目Data(C_日付).mlngInitTo = gintSTART_Date
            End If
            ' All five export checkboxes start checked.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm3_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm4_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm5_Chk = True

            .gblnSNAME_Home_get = True

            ' Modal: the dialog's events call back into this form while it is open, including the
            ' automatic run from ShownGo.
            .ShowDialog()

            Me.Enabled = True   ' Mono refuses to close a disabled form
            ' Closing the Application.Run form ends the program and triggers FormClosed cleanup.
            Me.Close()

        End With


    End Sub
    ''' <summary>
    ''' Reads the first command token: an empty token means manual mode and a numeric value of 1
    ''' means automatic mode. Any other value leaves gblnAutoRun as it was; Val of non-numeric text
    ''' is 0.
    ''' </summary>
    Private Sub subCommand_処理()

        If gudtCommandData(1).mstrConnand = "" Then
            gblnAutoRun = False
        ElseIf CInt(Val(gudtCommandData(1).mstrConnand)) = 1 Then
            gblnAutoRun = True
        End If

    End Sub
#End Region

#Region " xmlへの書込"
    Private Sub subXml_画面定義_Read()

        ' e.g. startup folder plus "\INI\..." gives the full layout path.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File


        ' An existing file is deserialized and parsed; a missing one is first written with
        ' defaults and then parsed, so later runs read those defaults from disk.
        If File.Exists(mstrXml画面定義_File) Then
            Dim objFileStream As New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                '　読み込み
                mXml画面定義 = CType(serializer.Deserialize(objFileStream), XmlData)
                objFileStream.Close()
                ' Parsing runs inside the Try, so a record field that fails numeric or Boolean
                ' conversion also ends in the Catch below.
                subXml_to_項目Data()
            Catch ex As System.Exception
                With gobjCommDB
                    ' On any read or parse error, message 90 is shown (if found) and the form is
                    ' asked to close.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objFileStream.Close()
                Me.Close()
            End Try
        Else
            ' Writes the defaults to disk and leaves them in mXml画面定義, so parsing continues
            ' without reading the new file back.
            subXML_NoFile()
            subXml_to_項目Data()

        End If

    End Sub

    ''' <summary>
    ''' Fills every layout record with built-in defaults and serializes the whole set to the layout
    ''' file. Item records hold field 0 "Dummy" and then the 18 fields named in Xml名称 (Name, Flag,
    ''' Key, PosX, PosY, Inde, Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom, InitTo,
    ''' NnsMaxByte, CopyFlag, Memo1, Meno2), each followed by a comma. Numeric fields may carry
    ''' leading zeros and padding spaces, since conversion ignores them. The trailing comma gives
    ''' one more empty part after Split, which the parsers never index.
    ''' </summary>
    Private Sub subXML_NoFile()

        '------------------------------
        '項目を追加の場合XMLバージョンも上げる


        '##############################################
        '各項目定義                                  '項目名称区分
        '　　　Flag：　未使用：0:表示                '0
        '　　　　　　　入力項目：1：入力可           '0
        '　　　PosX：　位置Ｘ                        '0220
        '　　　PosY：　位置Ｙ                        '---Ｙは各処理で順次変化
        '　　　Inde：　インデックス                  '-,00は設定しない
        '　　　Tabs: タブストップ  0:Tabストップ可　 '0001
        '                        　1：Tabストップ可  '1
        '                        　2：Tabストップ"外"'0
        '　　　Home：　前処理項目                    '----
        '　　　Order：　次処理項目                   '----
        '　　　NoteFlag：注釈                        '0
        '　　　NoteContents：1行目注釈               '
        '　　　NoteContents：2行目注釈               '
        '　　　NnsMaxByte: NnsTextBox_MaxLength      '0000000008
        '　　　CopyFlag: NnsTextBox_Copy_Flag        '0:不可 1:可
        '　　　NoteContents：帳票タイトル備考1        'PACE         'スペース
        '　　　NoteContents：帳票タイトル備考1        'スペース     'スペース
        '　　　　　　　　　　　　　　　　　　　　　　　　X30
        '　　　区切り文字                            ","
        '以下繰り返し
        'NameX はcommDBのmcntFPstrB_NAME() と連動 デフォルト名に設定
        '################################################


        '項目名 　最初に必ず定義　定義名位置
        'Name,
        mXml画面定義.Xml名称 = _
               "Dummy," & _
               "Name           ," & _
               "Flag," & _
               "Key," & _
               "PosX," & _
               "PosY," & _
               "Inde," & _
               "Tabs," & _
               "Home," & _
               "Order," & _
               "Note," & _
               "NoteContents          ," & _
               "ToTxtFlag," & _
               "InitFrom,     InitTo       ," & _
               "NnsMaxByte," & _
               "CopyFlag," & _
               "Memo1                                                      ," & _
               "Meno2             ,"

        'オラクルサインオンメッセージ
        'Dummy(1)					'指定なし
        'Name,オラクルサインオンメッセージ(F1...)(2)		'Name　オラクル～がクリアされる項目設定のため注意
        'Flag,0					(3)
        'Key,0					(4)
        'PosX,0220				(5)　ラベルにsetされる
        'PosY,0010				(6)
        'Inde,00   			'インデックスは現在利用しておりません(7)
        'Tabs,0001				(8)
        'Home,9999				(9)
        'Order,0000				(10)
        'Note,0		 'ToolTip→NONE 利用してません　情報表示のみ　ToolTipはNNSコントロール設定(11)
        'NoteContents, 				NNsコントロールとして利用(12)
        'ToTxtFlag,  2009/02/24 追加(13)
        'InitFrom　←初期From値の設定
        'InitTo,  ←初期To値の設定	Initで"PACE"セットされるものは char(1) (14)(15)
        'NnsMaxByte,
        'CopyFlag,
        'Memo1
        'Meno2


        'まとめてｘｍｌ書出し
        '帳票タイトル
        mXml画面定義.Xmlタイトル = _
               "Dummy," & _
               "           ," & _
               "0001," & _
               "000," & _
               "0000," & _
               "0000," & _
               "0000," & _
               "0000," & _
               "0999," & _
               "00000," & _
               "0000," & _
               "                      ," & _
               "000000000," & _
               "0000000000000," & _
               "0000000000000," & _
               "0000000000," & _
               "00000000," & _
               "売上マスタＣＳＶ作成                                       ," & _
               "                  ,"
        'その他

        'Dummy(1)					'指定なし
        'Name,帳票タイトル　(2)		'Name　オラクル～がクリアされる項目設定のため注意
        'Flag,0					(3)
        'Key,0					(4)
        'PosX,0220				(5)　ラベルにsetされる
        'PosY,0010				(6)
        'Inde,00   			'インデックスは現在利用しておりません(7)
        'Tabs,0001				(8)
        'Home,9999				(9)
        'Order,0000				(10)
        'Note,0		 'ToolTip→NONE 利用してません　情報表示のみ　ToolTipはNNSコントロール設定(11)
        'NoteContents, 				NNsコントロールとして利用(12)
        'ToTxtFlag,  2009/02/24 追加(13)
        'InitFrom　←初期From値の設定
        'InitTo,  ←初期To値の設定	Initで"PACE"セットされるものは char(1) (14)(15)
        'NnsMaxByte,
        'CopyFlag,
        'Memo1
        'Meno2
        '店舗
        mXml画面定義.Xml店舗 = _
               "Dummy," & _
               "店舗コード*:   ," & _
               "0001," & _
               "003," & _
               "0220," & _
               "0110," & _
               "0001," & _
               "0001," & _
               "0003," & _
               "00000," & _
               "0000," & _
               "店舗                  ," & _
               "000000001," & _
               "0000000000000," & _
               "0000000099999," & _
               "0000000005," & _
               "00000001," & _
               "店舗を設定してください。　０－９９９９９                   ," & _
               "                  ,"

        ' Flag "0000" makes this item hidden, and sub各項目定義変換処理 then forces its ToTxtFlag to 0
        ' whatever field 12 says.
        mXml画面定義.Xml年月 = _
              "Dummy," & _
              "基準年月*:     ," & _
              "0000," & _
              "000," & _
              "0220," & _
              "0160," & _
              "0000," & _
              "0000," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "年月                  ," & _
              "000000001," & _
              "0000000000000," & _
              "0000000999999," & _
              "0000000008," & _
              "00000000," & _
              "年月を設定してください。                                   ," & _
              "                  ,"

        ' Processing date: Flag 1 with ToTxtFlag 1, so the range has a To box and the query
        ' helpers read txt日付To; its initial range values are overwritten in Shown.
        mXml画面定義.Xml日付 = _
              "Dummy," & _
              "処理日付*:     ," & _
              "0001," & _
              "001," & _
              "0220," & _
              "0160," & _
              "0002," & _
              "0001," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "日付                  ," & _
              "000000001," & _
              "0000000000000," & _
              "0000099999999," & _
              "0000000010," & _
              "00000001," & _
              "処理日付を設定してください。                               ," & _
              "                  ,"

        ' First export row of the dialog (its text box later shows that export's count or NG). The
        ' five export records step PosY by 40: 250, 290, 330, 370, 410.
        mXml画面定義.Xml大分類 = _
              "Dummy," & _
              "顧客買上明細 ," & _
              "0001," & _
              "004," & _
              "0440," & _
              "0250," & _
              "0003," & _
              "0000," & _
              "0999," & _
              "00000," & _
              "0002," & _
              "顧客買上明細          ," & _
              "000000000," & _
              "0000000000000," & _
              "0000000009999," & _
              "0000000004," & _
              "00000000," & _
              "                                                           ," & _
              "                  ,"

        ' Second export row, shown at PosY 290.
        mXml画面定義.Xml分類 = _
              "Dummy," & _
              "分類売上日別   ," & _
              "0001," & _
              "005," & _
              "0440," & _
              "0290," & _
              "0004," & _
              "0000," & _
              "0999," & _
              "00000," & _
              "0002," & _
              "分類売上日別          ," & _
              "000000000," & _
              "0000000000000," & _
              "0000000009999," & _
              "0000000004," & _
              "00000000," & _
              "                                                           ," & _
              "                  ,"

        ' Third export row, shown at PosY 330.
        mXml画面定義.Xml部門 = _
             "Dummy," & _
             "単品売上日別   ," & _
             "0001," & _
             "006," & _
             "0440," & _
             "0330," & _
             "0005," & _
             "0000," & _
             "0999," & _
             "00000," & _
             "0002," & _
             "単品売上日別          ," & _
             "000000000," & _
             "0000000000000," & _
             "0000000009999," & _
             "0000000004," & _
             "00000000," & _
             "                                                           ," & _
             "                  ,"

        ' Fourth export row, shown at PosY 370, with an upper range of 999999.
        mXml画面定義.Xml仕入先 = _
                     "Dummy," & _
                     "顧客ﾏｽﾀﾒﾝﾃ   ," & _
                     "0001," & _
                     "007," & _
                     "0440," & _
                     "0370," & _
                     "0006," & _
                     "0000," & _
                     "0999," & _
                     "00000," & _
                     "0002," & _
                     "顧客ﾏｽﾀﾒﾝﾃ            ," & _
                     "000000000," & _
                     "0000000000000," & _
                     "0000000999999," & _
                     "0000000006," & _
                     "00000000," & _
                     "                                                           ," & _
                     "                  ,"

        ' Fifth export row, shown at PosY 410.
        mXml画面定義.Xmlメーカー = _
                     "Dummy," & _
                     "商品ﾏｽﾀﾒﾝﾃ ," & _
                     "0001," & _
                     "008," & _
                     "0440," & _
                     "0410," & _
                     "0007," & _
                     "0000," & _
                     "0999," & _
                     "00000," & _
                     "0002," & _
                     "商品ﾏｽﾀﾒﾝﾃ            ," & _
                     "000000000," & _
                     "0000000000000," & _
                     "0000999999999," & _
                     "0000000009," & _
                     "00000000," & _
                     "                                                           ," & _
                     "                  ,"

        ' Flag 0: not shown in this program's dialog; the remaining records keep positions for
        ' slots the dialog defines.
        mXml画面定義.Xml商品 = _
                     "Dummy," & _
                     "商品*:         ," & _
                     "0000," & _
                     "010," & _
                     "0220," & _
                     "0415," & _
                     "0000," & _
                     "0000," & _
                     "0101," & _
                     "00000," & _
                     "0000," & _
                     "商品　　              ," & _
                     "000000001," & _
                     "0000000000000," & _
                     "9999999999999," & _
                     "0000000013," & _
                     "00000001," & _
                     "商品を設定してください。　０－９９９９９９９９９           ," & _
                     "                  ,"

        ' Hidden (Flag 0) with an InitFrom of 1.
        mXml画面定義.Xml得意先 = _
             "Dummy," & _
             "顧客*:       ," & _
             "0000," & _
             "012," & _
             "0220," & _
             "0210," & _
             "0000," & _
             "0000," & _
             "0022," & _
             "00000," & _
             "0000," & _
             "得意先　              ," & _
             "000000001," & _
             "0000000000001," & _
             "9999999999999," & _
             "0000000005," & _
             "00000001," & _
             "得意先を設定してください。　０－９９９９９９９９９         ," & _
             "                  ,"

        ' Hidden item record.
        mXml画面定義.Xml担当者 = _
        "Dummy," & _
        "担当者*:   　," & _
        "0000," & _
        "011," & _
        "0220," & _
        "0410," & _
        "0000," & _
        "0000," & _
        "0014," & _
        "00000," & _
        "0000," & _
        "担当者　　            ," & _
        "000000001," & _
        "0000000000000," & _
        "9999999999999," & _
        "0000000013," & _
        "00000001," & _
        "担当者を設定してください。　０－９９９９９９９９９         ," & _
        "                  ,"

        ' Hidden item record with a four-digit range.
        mXml画面定義.Xmlクラス = _
        "Dummy," & _
        "クラス*:   　," & _
        "0000," & _
        "009," & _
        "0220," & _
        "0498," & _
        "0000," & _
        "0000," & _
        "0023," & _
        "00000," & _
        "0000," & _
        "クラス　　            ," & _
        "000000001," & _
        "0000000000000," & _
        "0000000009999," & _
        "0000000004," & _
        "00000001," & _
        "クラスを設定してください。　０－９９９９                   ," & _
        "                  ,"

        ' Hidden; its caption and memo come from another use of the same slot and are parsed as
        ' they stand.
        mXml画面定義.Xml委託 = _
        "Dummy," & _
        "書出ﾌｧｲﾙ :     ," & _
        "0000," & _
        "019," & _
        "0220," & _
        "0400," & _
        "0099," & _
        "0001," & _
        "0999," & _
        "00000," & _
        "0002," & _
        "0:通常 1:特売    ," & _
        "000000000," & _
        "0000000000000," & _
        "0000000000001," & _
        "0000000002," & _
        "00000000," & _
        "特売区分を設定してください　０－９９。　             　　　," & _
        "                  ,"

        ' Hidden; field 13 has a trailing space before its comma and is still converted to Long by
        ' the parser.
        mXml画面定義.Xmlレポート = _
        "Dummy," & _
        "ﾊﾞｯｸｱｯﾌﾟ : ," & _
        "0000," & _
        "015," & _
        "0220," & _
        "0430," & _
        "0000," & _
        "0000," & _
        "0999," & _
        "00000," & _
        "0002," & _
        "伝票番号         ," & _
        "000000000," & _
        "000000000000 ," & _
        "0000009999999," & _
        "0000000008," & _
        "00000000," & _
        "対象伝票番号を設定してください。　０－９９９９９９９９  　　       ," & _
        "                  ,"

        ' Hidden item record.
        mXml画面定義.Xmlレジ = _
        "Dummy," & _
        "レジ番号 :     ," & _
        "0000," & _
        "020," & _
        "0220," & _
        "0430," & _
        "0000," & _
        "0000," & _
        "0999," & _
        "00000," & _
        "0000," & _
        "レジ番号　            ," & _
        "000000001," & _
        "0000000000000," & _
        "0000000009999," & _
        "0000000004," & _
        "00000001," & _
        "レジ番号を設定してください。　０－９９９９  　　      　　 ," & _
        "                  ,"


        ' Slot C_品番 keeps InitFrom and InitTo as text, so these non-numeric defaults (blanks and a
        ' run of z's) are valid only here.
        mXml画面定義.Xml品番 = _
        "Dummy," & _
        "品番*: 　　　　," & _
        "0000," & _
        "021," & _
        "0220," & _
        "0436," & _
        "0000," & _
        "0000," & _
        "0030," & _
        "00000," & _
        "0000," & _
        "品番番号　            ," & _
        "000000001," & _
        "           ," & _
        "zzzzzzzzzzzzzzz," & _
        "0000000015," & _
        "00000001," & _
        "品番を設定してください。　　　　　　　　　　　　     　　  ," & _
        "                  ,"

        ' Hidden; the caption text differs from the field name and is taken as written.
        mXml画面定義.Xmlカラー = _
        "Dummy," & _
        "会社*:   　　," & _
        "0000," & _
        "021," & _
        "0220," & _
        "0220," & _
        "0000," & _
        "0000," & _
        "1391," & _
        "00000," & _
        "0000," & _
        "会社　　　            ," & _
        "000000001," & _
        "0000000000000," & _
        "0000000009999," & _
        "0000000003," & _
        "00000001," & _
        "会社番号を設定してください。　　　　　　　　　　　　     ," & _
        "                  ,"

        ' Hidden item record.
        mXml画面定義.Xmlサイズ = _
        "Dummy," & _
        "船名*:   　　," & _
        "0000," & _
        "021," & _
        "0220," & _
        "0270," & _
        "0000," & _
        "0000," & _
        "1392," & _
        "00000," & _
        "0000," & _
        "船名　                ," & _
        "000000001," & _
        "0000000000000," & _
        "0000000009999," & _
        "0000000003," & _
        "00000001," & _
        "船名番号を設定してください。　　　　　　　　　　　　     ," & _
        "                  ,"

        ' Hidden item record with a one-byte maximum length.
        mXml画面定義.Xml季節 = _
        "Dummy," & _
        "部署*:     　　," & _
        "0000," & _
        "021," & _
        "0220," & _
        "0320," & _
        "0000," & _
        "0000," & _
        "1393," & _
        "00000," & _
        "0000," & _
        "部署　　              ," & _
        "000000001," & _
        "0000000000000," & _
        "0000000009999," & _
        "0000000001," & _
        "00000001," & _
        "部署番号を設定してください。　　　　　　　　　　　　   ," & _
        "                  ,"

        ' Hidden (Flag 0), so its ToTxtFlag is forced to 0 despite field 12 being 1.
        mXml画面定義.Xml年月日 = _
              "Dummy," & _
              "  伝票日付*: ," & _
              "0000," & _
              "001," & _
              "0220," & _
              "0190," & _
              "0030," & _
              "0001," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "年月日                ," & _
              "000000001," & _
              "0000000000000," & _
              "0000099999999," & _
              "0000000010," & _
              "00000000," & _
              "納入日付を設定してください。                                 ," & _
              "                  ,"

        ' Hidden date item.
        mXml画面定義.Xml年月日２ = _
              "Dummy," & _
              "売上期間*: ," & _
              "0000," & _
              "001," & _
              "0220," & _
              "0265," & _
              "0000," & _
              "0000," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "年月日                ," & _
              "000000001," & _
              "0000000000000," & _
              "0000099999999," & _
              "0000000008," & _
              "00000000," & _
              "売上対象期間を設定してください。                                 ," & _
              "                  ,"

        ' Hidden date item.
        mXml画面定義.Xml年月日３ = _
              "Dummy," & _
              "年月日３*: ," & _
              "0000," & _
              "001," & _
              "0220," & _
              "0486," & _
              "0000," & _
              "0000," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "年月日                ," & _
              "000000001," & _
              "0000000000000," & _
              "0000099999999," & _
              "0000000008," & _
              "00000000," & _
              "年月日を設定してください。                                 ," & _
              "                  ,"

        ' Hidden date item.
        mXml画面定義.Xml年月日４ = _
              "Dummy," & _
              "年月日４*: ," & _
              "0000," & _
              "001," & _
              "0220," & _
              "0536," & _
              "0000," & _
              "0000," & _
              "0900," & _
              "00000," & _
              "0002," & _
              "年月日                ," & _
              "000000001," & _
              "0000000000000," & _
              "0000099999999," & _
              "0000000008," & _
              "00000000," & _
              "年月日を設定してください。                                 ," & _
              "                  ,"

        'チェックボックス項目定義
        'Dummy(テンプレート不要)
        'Flag:0:非表示、 1:表示、
        '項目名：左側のGroupBox名
        'PosX':位置X
        'PosY':位置Y
        'Width:横幅
        'Height:縦幅
        'チェック1 配置をセットする 2008/10/30
        'チェック1Flag:
        'チェック1_X:位置X
        'チェック1_Y:位置Y
        'チェック1　名称
        '以下チェック2~8まで繰り返し
        mXml画面定義.Xmlチェック1 = _
          "Dummy," & _
          "1," & _
          "出力項目選択  　," & _
          "220," & _
          "210," & _
          "590," & _
          "240," & _
          "1," & _
          "030," & _
          "040," & _
          "顧客買上明細:　," & _
          "1," & _
          "030," & _
          "080," & _
          "分類売上日別:," & _
          "1," & _
          "030," & _
          "120," & _
          "単品売上日別:," & _
          "1," & _
          "030," & _
          "160," & _
          "顧客ﾏｽﾀﾒﾝﾃ:," & _
          "1," & _
          "030," & _
          "200," & _
          "商品ﾏｽﾀﾒﾝﾃ:," & _
          "0,588,024,box6            ," & _
          "0,588,014,box7," & _
          "0,588,014,box8,"

        ' Second checkbox group: group Flag 0, with eight captions of which only the first has its
        ' flag set. Its parts still number 39 plus the trailing empty one, as the checkbox parser
        ' needs.
        mXml画面定義.Xmlチェック2 = _
          "Dummy," & _
          "0,０を印字する," & _
          "220,500,590,062," & _
          "1,152,024,数量０を印字する," & _
          "0,388,024,店舗合計," & _
          "0,588,024,box3    ," & _
          "0,788,024,box4    ," & _
          "0,588,024,box5    ," & _
          "0,588,024,box6    ," & _
          "0,588,014,box7," & _
          "0,588,014,box8,"

        'ラジオボックス設定
        '売上数(1)
        'Dummy(1)					'指定なし
        'Flag,0            以下8行で１ボックス
        'Name,               縦軸項目      'GroupBox明細(2)
        'PosX,0880				(3)
        'PosY,0140				(4)
        'Width,0160				(5)
        'Height,0250				(6)
        'Name,                   売上数                    'Month1チェック1(7)
        'PosX,0121				(8)
        'PosY,0216				(9)
        'Name,                   数量０を印字する          'Month1チェック2(10)
        'Name,                   大分類総計                'WeekMonthチェック(11)そのたテキスト(12)
        'Name(1),R6                                       (13)
        'Name(2),R7                                       (14)
        'Name(3),R8                                       (15)
        '　　　　　　　　　　　　　　　　　　　　　　　　　　X20
        '以下繰り返し

        mXml画面定義.Xmlラジオ1 = _
                "　Dummy," & _
                "0,縦軸項目　　," & _
                "820,100,180,250," & _
                "1,040,030,売上数  ," & _
                "1,040,055,売上額  ," & _
                "1,040,080,仕入数  ," & _
                "1,040,105,仕入額  ," & _
                "1,040,130,在庫数　," & _
                "1,040,155,在庫額　        ," & _
                "1,040,180,粗利益率," & _
                "1,040,205,粗利益額,"


        ' Radio group record with the same 38-position layout; the leading "Dummy" part is never
        ' read.
        mXml画面定義.Xmlラジオ2 = _
                "　Dummy," & _
                "0,期間指定    ," & _
                "010,100,200,300," & _
                "1,040,040,日 次   ," & _
                "1,040,080,週      ," & _
                "1,040,120,月　次  ," & _
                "1,040,160,４半期  ," & _
                "1,040,200,年　次  ," & _
                "1,040,240,期間指定        ," & _
                "0,588,014,box7," & _
                "0,588,014,box8,"

        ' Third radio group, placed below the first at Y 360.
        mXml画面定義.Xmlラジオ3 = _
            "　Dummy," & _
            "0,横軸項目    ," & _
            "820,360,180,250," & _
            "1,040,030,売上数  ," & _
            "1,040,055,売上額  ," & _
            "1,040,080,仕入数  ," & _
            "1,040,105,仕入額  ," & _
            "1,040,130,在庫数　," & _
            "1,040,155,在庫額　        ," & _
            "1,040,180,粗利益率," & _
            "1,040,205,粗利益額,"

        '帳票項目定義
        'Dummy(1)					'指定なし
        'ヘッダー(1),タイトル　　　(2)		ヘッッダー部（伝票単位）
        'ヘッダー(2),	({0}は店舗コードに1,2,ｶｽﾀﾑ設定)					(3)
        'ヘッダー(3),	({1}は明細無印字設定時、0は明細印字設定時に1, ({0},{1}はFkey処理でカスタム)					(4)
        mXml画面定義.Xml帳票ヘッダーA = _
          "帳表 ,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' CSV header record: part 0 "CSV  " is trimmed to "CSV", and parts 1 onward are column
        ' captions kept untrimmed.
        mXml画面定義.Xml帳票ヘッダーB = _
          "CSV  ," & _
          "店舗,仕入先,伝票日付,伝票番号,行,仕入区分,仕入区分名称,区分,区分名称,店舗名称,仕入先名称,製番,分類,分類名称,担当者,担当者名称,数量,原価率,原単価,原価,売単価,売価,商品名,二重価格,カテゴリ在庫更新,月次更新,登録年月日,,,,,,,,,,,,,,,,"


        ' Placeholder header records still need at least 31 comma-separated parts for the header
        ' parser.
        mXml画面定義.Xml帳票ヘッダーC = _
          "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーD = _
              "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"


        ' Blank printer name, so Shown adds no printer to the header.
        mXml画面定義.Xmlプリンター = ""

        ' Append False overwrites any existing file; Shift_JIS matches the reader.
        Dim objFileStream As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        '　書き込み
        serializer.Serialize(objFileStream, mXml画面定義)

        objFileStream.Close()

    End Sub
    ''' <summary>
    ''' Each item goes into the slot of gudt項目Data named by its constant: C_店舗 the store, C_日付
    ''' the processing date, C_大分 to C_メーカー the five exports, C_品番 the part number; 0 the title.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        gudt項目Data(0).mintHome = 14

        Dim arData() As String
        ' Split keeps empty parts, so padded and empty fields stay at their fixed positions.
        arData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(arData, 0)

        arData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(arData, C_店舗)

        arData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(arData, C_年月)

        arData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(arData, C_日付)

        arData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(arData, C_大分)

        arData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(arData, C_分類)

        arData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(arData, C_部門)

        arData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(arData, C_仕入先)

        arData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(arData, C_メーカー)

        arData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(arData, C_商品)

        arData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(arData, C_得意先)

        arData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(arData, C_担当者)

        arData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(arData, C_クラス)

        arData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(arData, C_委託)

        arData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(arData, C_レポート)

        arData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(arData, C_レジ)


        arData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(arData, C_品番)

        arData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(arData, C_カラー)

        arData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(arData, C_サイズ)

        arData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(arData, C_季節)

        arData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(arData, C_年月日)

        arData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(arData, C_年月日２)

        arData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(arData, C_年月日３)

        arData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(arData, C_年月日４)

        ' Checkbox and radio records go through 38-position parsers rather than the item parser.
        arData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(arData, C_チェック1)

        arData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(arData, C_チェック2)

        arData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(arData, C_ラジオ1)

        arData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(arData, C_ラジオ2)

        arData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(arData, C_ラジオ3)


        ' Header records fill slots C_ヘッダー1 to C_ヘッダー4 in order A to D.
        arData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(arData, C_ヘッダー1)

        arData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(arData, C_ヘッダー2)

        arData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(arData, C_ヘッダー3)

        arData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(arData, C_ヘッダー4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Split of an empty command line gives one empty token, so gudtCommandData(1) becomes ""
        ' and subCommand_処理 chooses manual mode; "1" gives one token "1" and automatic mode.
        arData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(arData)

    End Sub
    ''' <summary>
    ''' Copies one checkbox group record into slot i. Positions 1 to 6 are flag, group caption, X,
    ''' Y, width and height; then eight blocks of flag, X, Y and caption start at 7, 11, 15 and so
    ''' on up to 35. Flags convert from text, so "1" is True and "0" is False; other text throws.
    ''' Captions are trimmed, but the group caption is not.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudtチェックボックス項目Data(i).mintFlag = CType(strData(1), Integer)
        gudtチェックボックス項目Data(i).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(i).mintLocationX = CType(strData(3), Integer)
        gudtチェックボックス項目Data(i).mintLocationY = CType(strData(4), Integer)
        gudtチェックボックス項目Data(i).mintSizeWidth = CType(strData(5), Integer)
        gudtチェックボックス項目Data(i).mintSizeHeight = CType(strData(6), Integer)

        gudtチェックボックス項目Data(i).mblnchkNm1Flag = CType(strData(7), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm1_X = CType(strData(8), Integer)
        gudtチェックボックス項目Data(i).mintchkNm1_Y = CType(strData(9), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm1 = strData(10).Trim

        gudtチェックボックス項目Data(i).mblnchkNm2Flag = CType(strData(11), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm2_X = CType(strData(12), Integer)
        gudtチェックボックス項目Data(i).mintchkNm2_Y = CType(strData(13), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm2 = strData(14).Trim

        gudtチェックボックス項目Data(i).mblnchkNm3Flag = CType(strData(15), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm3_X = CType(strData(16), Integer)
        gudtチェックボックス項目Data(i).mintchkNm3_Y = CType(strData(17), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm3 = strData(18).Trim

        gudtチェックボックス項目Data(i).mblnchkNm4Flag = CType(strData(19), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm4_X = CType(strData(20), Integer)
        gudtチェックボックス項目Data(i).mintchkNm4_Y = CType(strData(21), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm4 = strData(22).Trim

        gudtチェックボックス項目Data(i).mblnchkNm5Flag = CType(strData(23), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm5_X = CType(strData(24), Integer)
        gudtチェックボックス項目Data(i).mintchkNm5_Y = CType(strData(25), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm5 = strData(26).Trim

        gudtチェックボックス項目Data(i).mblnchkNm6Flag = CType(strData(27), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm6_X = CType(strData(28), Integer)
        gudtチェックボックス項目Data(i).mintchkNm6_Y = CType(strData(29), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm6 = strData(30).Trim

        gudtチェックボックス項目Data(i).mblnchkNm7Flag = CType(strData(31), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm7_X = CType(strData(32), Integer)
        gudtチェックボックス項目Data(i).mintchkNm7_Y = CType(strData(33), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm7 = strData(34).Trim

        gudtチェックボックス項目Data(i).mblnchkNm8Flag = CType(strData(35), Boolean)
        gudtチェックボックス項目Data(i).mintchkNm8_X = CType(strData(36), Integer)
        gudtチェックボックス項目Data(i).mintchkNm8_Y = CType(strData(37), Integer)
        gudtチェックボックス項目Data(i).mstrchkNm8 = strData(38).Trim

    End Sub
    ''' <summary>
    ''' Same positional layout and conversions as the checkbox parser, written into the radio group
    ''' slot i.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudtラジオボックス項目Data(i).mintFlag = CType(strData(1), Integer)
        gudtラジオボックス項目Data(i).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(i).mintLocationX = CType(strData(3), Integer)
        gudtラジオボックス項目Data(i).mintLocationY = CType(strData(4), Integer)
        gudtラジオボックス項目Data(i).mintSizeWidth = CType(strData(5), Integer)
        gudtラジオボックス項目Data(i).mintSizeHeight = CType(strData(6), Integer)

        gudtラジオボックス項目Data(i).mblnchkNm1Flag = CType(strData(7), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm1_X = CType(strData(8), Integer)
        gudtラジオボックス項目Data(i).mintchkNm1_Y = CType(strData(9), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm1 = strData(10).Trim

        gudtラジオボックス項目Data(i).mblnchkNm2Flag = CType(strData(11), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm2_X = CType(strData(12), Integer)
        gudtラジオボックス項目Data(i).mintchkNm2_Y = CType(strData(13), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm2 = strData(14).Trim

        gudtラジオボックス項目Data(i).mblnchkNm3Flag = CType(strData(15), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm3_X = CType(strData(16), Integer)
        gudtラジオボックス項目Data(i).mintchkNm3_Y = CType(strData(17), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm3 = strData(18).Trim

        gudtラジオボックス項目Data(i).mblnchkNm4Flag = CType(strData(19), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm4_X = CType(strData(20), Integer)
        gudtラジオボックス項目Data(i).mintchkNm4_Y = CType(strData(21), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm4 = strData(22).Trim

        gudtラジオボックス項目Data(i).mblnchkNm5Flag = CType(strData(23), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm5_X = CType(strData(24), Integer)
        gudtラジオボックス項目Data(i).mintchkNm5_Y = CType(strData(25), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm5 = strData(26).Trim

        gudtラジオボックス項目Data(i).mblnchkNm6Flag = CType(strData(27), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm6_X = CType(strData(28), Integer)
        gudtラジオボックス項目Data(i).mintchkNm6_Y = CType(strData(29), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm6 = strData(30).Trim

        gudtラジオボックス項目Data(i).mblnchkNm7Flag = CType(strData(31), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm7_X = CType(strData(32), Integer)
        gudtラジオボックス項目Data(i).mintchkNm7_Y = CType(strData(33), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm7 = strData(34).Trim

        gudtラジオボックス項目Data(i).mblnchkNm8Flag = CType(strData(35), Boolean)
        gudtラジオボックス項目Data(i).mintchkNm8_X = CType(strData(36), Integer)
        gudtラジオボックス項目Data(i).mintchkNm8_Y = CType(strData(37), Integer)
        gudtラジオボックス項目Data(i).mstrchkNm8 = strData(38).Trim

    End Sub
    ''' <summary>
    ''' Fields 13 and 14 are the initial From and To values. Only slot C_品番 keeps them as text,
    ''' because its defaults are not numbers; every other slot must convert to Long.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal i As Integer)
        ' The name keeps its padding spaces; only positions 13 and 14 depend on the slot number.
        gudt項目Data(i).mstrName = strData(1)
        gudt項目Data(i).mintFlag = CType(strData(2), Integer)
        gudt項目Data(i).mintKey = CType(strData(3), Integer)
        gudt項目Data(i).mintPosX = CType(strData(4), Integer)
        gudt項目Data(i).mintPosY = CType(strData(5), Integer)
        gudt項目Data(i).mintIndex = CType(strData(6), Integer)
        gudt項目Data(i).mintTabStop = CType(strData(7), Integer)
        gudt項目Data(i).mintHome = CType(strData(8), Integer)
        gudt項目Data(i).mintOrder = CType(strData(9), Integer)
        gudt項目Data(i).mintNoteFlag = CType(strData(10), Integer)
        gudt項目Data(i).mstrNoteContents = strData(11)
        ' A To box is honoured only for items with Flag 1; for others ToTxtFlag is always 0.
        If gudt項目Data(i).mintFlag = 1 Then
            gudt項目Data(i).mintToTxtFlag = CType(strData(12), Integer)
        Else
            gudt項目Data(i).mintToTxtFlag = 0
        End If
        If i = C_品番 Then
            gudt項目Data(i).mstrInitFrom = strData(13)
            gudt項目Data(i).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(i).mlngInitFrom = CType(strData(13), Long)
            gudt項目Data(i).mlngInitTo = CType(strData(14), Long)
        End If

        gudt項目Data(i).mintNnsMaxByte = CType(strData(15), Integer)
        gudt項目Data(i).mintCopyFlag = CType(strData(16), Integer)
        gudt項目Data(i).mstrMemo1 = strData(17)
        gudt項目Data(i).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' Places command tokens 0 to 4 into slots 1 to 5; tokens after the fifth are ignored, and with
    ''' fewer tokens the later slots keep what they held.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer

        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Part 0 is trimmed and parts 1 to 30 are copied untrimmed; a record with fewer than 31 parts
    ''' throws.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal i As Integer)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm0 = strData(0).Trim
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(i).mstrHeaderNm30 = strData(30)

    End Sub
#End Region


    Private Sub SubKyakurifDataTable_Set()
        ' Key of seven columns (date, store, customer, time, register, slip, line);
        ' SubOutTableM_To_Kyakurif searches with these values in the same order. Adding a row with
        ' a duplicate key throws a ConstraintException.
        Dim PrimaryKeys(6) As DataColumn


        'DataTable,DataView列設定
        PrimaryKeys(0) = gdtbKyakurif.Columns.Add("SDATE", GetType(String))
        ' Dates are stored as yyyy-MM-dd text, so the text sort in FncGetKyakurifData follows date
        ' order.
        gdtbKyakurif.Columns("SDATE").DefaultValue = "0000-00-00"
        PrimaryKeys(1) = gdtbKyakurif.Columns.Add("TENPO", GetType(Integer))
        gdtbKyakurif.Columns("TENPO").DefaultValue = 0
        PrimaryKeys(2) = gdtbKyakurif.Columns.Add("KYAKU", GetType(Long))
        gdtbKyakurif.Columns("KYAKU").DefaultValue = 0
        PrimaryKeys(3) = gdtbKyakurif.Columns.Add("UTIME", GetType(Integer))
        gdtbKyakurif.Columns("UTIME").DefaultValue = 0
        PrimaryKeys(4) = gdtbKyakurif.Columns.Add("REGNO", GetType(Integer))
        gdtbKyakurif.Columns("REGNO").DefaultValue = 0
        PrimaryKeys(5) = gdtbKyakurif.Columns.Add("DENP", GetType(Integer))
        gdtbKyakurif.Columns("DENP").DefaultValue = 0
        PrimaryKeys(6) = gdtbKyakurif.Columns.Add("GYO", GetType(Integer))
        gdtbKyakurif.Columns("GYO").DefaultValue = 0

        gdtbKyakurif.PrimaryKey = PrimaryKeys

        ' Column order here is the CSV column order, since fncOutputCSV writes columns in
        ' DataTable order.
        gdtbKyakurif.Columns.Add("JAN", GetType(Long))
        gdtbKyakurif.Columns("JAN").DefaultValue = 0
        gdtbKyakurif.Columns.Add("KOSU", GetType(Decimal))
        gdtbKyakurif.Columns("KOSU").DefaultValue = 0
        gdtbKyakurif.Columns.Add("URKEI", GetType(Decimal))
        gdtbKyakurif.Columns("URKEI").DefaultValue = 0
        gdtbKyakurif.Columns.Add("DKEI", GetType(Decimal))
        gdtbKyakurif.Columns("DKEI").DefaultValue = 0
        gdtbKyakurif.Columns.Add("NEBK", GetType(Decimal))
        gdtbKyakurif.Columns("NEBK").DefaultValue = 0
        gdtbKyakurif.Columns.Add("REPORT", GetType(Integer))
        gdtbKyakurif.Columns("REPORT").DefaultValue = 0
        gdtbKyakurif.Columns.Add("KIKAKUCD", GetType(Long))
        gdtbKyakurif.Columns("KIKAKUCD").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT1", GetType(Long))
        gdtbKyakurif.Columns("POINT1").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT2", GetType(Long))
        gdtbKyakurif.Columns("POINT2").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT3", GetType(Long))
        gdtbKyakurif.Columns("POINT3").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT4", GetType(Long))
        gdtbKyakurif.Columns("POINT4").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT5", GetType(Long))
        gdtbKyakurif.Columns("POINT5").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT6", GetType(Long))
        gdtbKyakurif.Columns("POINT6").DefaultValue = 0
        gdtbKyakurif.Columns.Add("POINT", GetType(Long))
        gdtbKyakurif.Columns("POINT").DefaultValue = 0
        gdtbKyakurif.Columns.Add("HAKKENMAISU", GetType(Integer))
        gdtbKyakurif.Columns("HAKKENMAISU").DefaultValue = 0
        gdtbKyakurif.Columns.Add("SHIYOMAISU", GetType(Integer))
        gdtbKyakurif.Columns("SHIYOMAISU").DefaultValue = 0
        gdtbKyakurif.Columns.Add("UDATE", GetType(String))
        gdtbKyakurif.Columns("UDATE").DefaultValue = "0000-00-00"
        gdtbKyakurif.Columns.Add("JIKANTAI", GetType(String))
        gdtbKyakurif.Columns("JIKANTAI").DefaultValue = ""

    End Sub
    Private Sub SubBunurifDataTable_Set()
        ' Key: date, level, store and code. Level 0 is a store total (BUMON holds the store code),
        ' 1 a classification total and 2 a department total, as SubOutTable_To_Bunurif fills them.
        Dim PrimaryKeys(3) As DataColumn


        'DataTable,DataView列設定
        PrimaryKeys(0) = gdtbBunurif.Columns.Add("SDATE", GetType(String))
        gdtbBunurif.Columns("SDATE").DefaultValue = "0000-00-00"
        PrimaryKeys(1) = gdtbBunurif.Columns.Add("BUNRUIKBN", GetType(Integer))
        gdtbBunurif.Columns("BUNRUIKBN").DefaultValue = 0
        PrimaryKeys(2) = gdtbBunurif.Columns.Add("TENPO", GetType(Integer))
        gdtbBunurif.Columns("TENPO").DefaultValue = 0
        PrimaryKeys(3) = gdtbBunurif.Columns.Add("BUMON", GetType(Integer))
        gdtbBunurif.Columns("BUMON").DefaultValue = 0


        gdtbBunurif.PrimaryKey = PrimaryKeys

        ' Non-key columns start at 0; the quantity and discount columns are built up by
        ' SubBunurifUpdate.
        gdtbBunurif.Columns.Add("KOSU", GetType(Decimal))
        gdtbBunurif.Columns("KOSU").DefaultValue = 0
        gdtbBunurif.Columns.Add("UKEI", GetType(Decimal))
        gdtbBunurif.Columns("UKEI").DefaultValue = 0
        gdtbBunurif.Columns.Add("DKEI", GetType(Decimal))
        gdtbBunurif.Columns("DKEI").DefaultValue = 0
        gdtbBunurif.Columns.Add("KYKSU", GetType(Decimal))
        gdtbBunurif.Columns("KYKSU").DefaultValue = 0
        gdtbBunurif.Columns.Add("NEBKKOSU1", GetType(Decimal))
        gdtbBunurif.Columns("NEBKKOSU1").DefaultValue = 0
        gdtbBunurif.Columns.Add("NEBK1", GetType(Decimal))
        gdtbBunurif.Columns("NEBK1").DefaultValue = 0
        gdtbBunurif.Columns.Add("NEBKKOSU2", GetType(Decimal))
        gdtbBunurif.Columns("NEBKKOSU2").DefaultValue = 0
        gdtbBunurif.Columns.Add("NEBK2", GetType(Decimal))
        gdtbBunurif.Columns("NEBK2").DefaultValue = 0

    End Sub
    Private Sub SubTanurifDataTable_Set()
        ' Key: date, store and JAN, so all detail lines of one item on one day in one store merge
        ' into one row.
        Dim PrimaryKeys(2) As DataColumn


        'DataTable,DataView列設定
        PrimaryKeys(0) = gdtbTanurif.Columns.Add("SDATE", GetType(String))
        gdtbTanurif.Columns("SDATE").DefaultValue = "0000-00-00"
        PrimaryKeys(1) = gdtbTanurif.Columns.Add("TENPO", GetType(Integer))
        gdtbTanurif.Columns("TENPO").DefaultValue = 0
        PrimaryKeys(2) = gdtbTanurif.Columns.Add("JAN", GetType(Long))
        gdtbTanurif.Columns("JAN").DefaultValue = 0
        gdtbTanurif.PrimaryKey = PrimaryKeys

        gdtbTanurif.Columns.Add("SHOHINCD", GetType(Long))
        gdtbTanurif.Columns("SHOHINCD").DefaultValue = 0
        gdtbTanurif.Columns.Add("BUMON", GetType(Integer))
        gdtbTanurif.Columns("BUMON").DefaultValue = 0
        gdtbTanurif.Columns.Add("HINGUN", GetType(Integer))
        ' This default is the same value that SubTanurifInsert and the product query write for
        ' these columns.
        gdtbTanurif.Columns("HINGUN").DefaultValue = 999999998
        gdtbTanurif.Columns.Add("HINSYU", GetType(Integer))
        gdtbTanurif.Columns("HINSYU").DefaultValue = 999999998
        gdtbTanurif.Columns.Add("SYOHIN", GetType(String))
        gdtbTanurif.Columns("SYOHIN").DefaultValue = ""
        gdtbTanurif.Columns.Add("MAKER", GetType(Integer))
        gdtbTanurif.Columns("MAKER").DefaultValue = 999999998
        gdtbTanurif.Columns.Add("MAKERNM", GetType(String))
        gdtbTanurif.Columns("MAKERNM").DefaultValue = ""
        gdtbTanurif.Columns.Add("KIKAKU", GetType(String))
        gdtbTanurif.Columns("KIKAKU").DefaultValue = ""
        gdtbTanurif.Columns.Add("KOSU", GetType(Decimal))
        gdtbTanurif.Columns("KOSU").DefaultValue = 0
        gdtbTanurif.Columns.Add("URKEI", GetType(Decimal))
        gdtbTanurif.Columns("URKEI").DefaultValue = 0
        gdtbTanurif.Columns.Add("DKEI", GetType(Decimal))
        gdtbTanurif.Columns("DKEI").DefaultValue = 0
        gdtbTanurif.Columns.Add("DKIN", GetType(Decimal))
        gdtbTanurif.Columns("DKIN").DefaultValue = 0
        gdtbTanurif.Columns.Add("UKIN", GetType(Decimal))
        gdtbTanurif.Columns("UKIN").DefaultValue = 0
        gdtbTanurif.Columns.Add("SIIRE", GetType(Integer))
        gdtbTanurif.Columns("SIIRE").DefaultValue = 0
        gdtbTanurif.Columns.Add("NEBKKOSU1", GetType(Decimal))
        gdtbTanurif.Columns("NEBKKOSU1").DefaultValue = 0
        gdtbTanurif.Columns.Add("NEBK1", GetType(Decimal))
        gdtbTanurif.Columns("NEBK1").DefaultValue = 0
        gdtbTanurif.Columns.Add("NEBKKOSU2", GetType(Decimal))
        gdtbTanurif.Columns("NEBKKOSU2").DefaultValue = 0
        gdtbTanurif.Columns.Add("NEBK2", GetType(Decimal))
        gdtbTanurif.Columns("NEBK2").DefaultValue = 0
        gdtbTanurif.Columns.Add("KIKAKUCD", GetType(Long))
        gdtbTanurif.Columns("KIKAKU").DefaultValue = 0
        gdtbTanurif.Columns.Add("REPORT", GetType(Integer))
        gdtbTanurif.Columns("REPORT").DefaultValue = 0
        gdtbTanurif.Columns.Add("ZOKUSEI1", GetType(Integer))
        gdtbTanurif.Columns("ZOKUSEI1").DefaultValue = 0
        gdtbTanurif.Columns.Add("ZOKUSEI2", GetType(Integer))
        gdtbTanurif.Columns("ZOKUSEI2").DefaultValue = 0


    End Sub

    Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e

        End Select
    End Sub

    Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            ' The five export rows are output-only: combos are hidden and text boxes read-only,
            ' because fnc処理実行 writes counts, NG or an FTP failure message into them.
            .cbo大分類From.Visible = False
            .cbo分類From.Visible = False
            .cbo部門From.Visible = False
            .cbo仕入先from.Visible = False
            .cboメーカーFrom.Visible = False

            .txt大分類From.ReadOnly = True
            .txt分類From.ReadOnly = True
            .txt部門From.ReadOnly = True
            .txt仕入先From.ReadOnly = True
            .txtメーカーFrom.ReadOnly = True


            ' The header title is set again when the dialog is shown.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()
            ' In automatic mode all exports run at once, and then the dialog and this form close,
            ' with no user input.
            If gblnAutoRun = True Then
                Call fnc処理実行()
                .Close()
                Me.Close()
            End If
        End With
    End Sub

    Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲
            ' Processing store 99999 means the store is entered on screen: focus goes to the store
            ' box when it is shown and to the date box otherwise. Any fixed store sends focus
            ' straight to the processing date.
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(C_店舗).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                End If

            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub

    Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case e

            End Select
        End With
    End Sub
    Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Returns early when the dialog reference has already been released.
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case 0
                    Case 1

                    Case 2

                    Case 3

                End Select
            End If
            ' The cancel flag is cleared after every focus loss, so a cancel suppresses only one
            ' check.
            .mblnChk_Cancel = False
        End With
    End Sub

    Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    ''' <summary>
    ''' Index e (1 to 5) matches checkbox chk1_1 to chk1_5 and enables or disables the matching
    ''' export text box and label, the same boxes fnc処理実行 writes results into.
    ''' </summary>
    Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 1
                    If .chk1_1.Checked Then
                        .txt大分類From.Enabled = True
                        .lbl大分類.Enabled = True
                    Else
                        .txt大分類From.Enabled = False
                        .lbl大分類.Enabled = False
                    End If

                Case 2
                    If .chk1_2.Checked Then
                        .txt分類From.Enabled = True
                        .lbl分類.Enabled = True
                    Else
                        .txt分類From.Enabled = False
                        .lbl分類.Enabled = False
                    End If

                Case 3
                    If .chk1_3.Checked Then
                        .txt部門From.Enabled = True
                        .lbl部門.Enabled = True
                    Else
                        .txt部門From.Enabled = False
                        .lbl部門.Enabled = False
                    End If

                Case 4
                    If .chk1_4.Checked Then
                        .txt仕入先From.Enabled = True
                        .lbl仕入先.Enabled = True
                    Else
                        .txt仕入先From.Enabled = False
                        .lbl仕入先.Enabled = False
                    End If

                Case 5
                    If .chk1_5.Checked Then
                        .txtメーカーFrom.Enabled = True
                        .lblメーカー.Enabled = True
                    Else
                        .txtメーカーFrom.Enabled = False
                        .lblメーカー.Enabled = False
                    End If

            End Select
        End With
    End Sub
    Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Sub gFrmプリント範囲_Got(ByVal e As Integer)

        ' Repeated focus events for the same index do nothing.
        If mintBakGot_e = e Then Exit Sub
        mintBakGot_e = e

        With gFrmプリント範囲
            Select Case e
                Case 0

                Case 1

                Case 2

                Case 3


            End Select
        End With
    End Sub


    ''' <summary>
    ''' Runs the selected exports in a fixed order. The progress panel has 7 steps, with the current
    ''' step set to 1 at the start and 2 to 6 after each export. Each export backs up the old file,
    ''' shows gFrmSyoring with its process code and treats DialogResult.Yes as success; on success
    ''' it logs and shows the count and uploads, otherwise it logs and shows NG. Backup pruning
    ''' follows both outcomes. The function always returns True.
    ''' </summary>
    Private Function fnc処理実行() As Boolean
        fnc処理実行 = True
        ' Counts start from zero because fncOutputCSV only adds to them.
        mintCntKyakurif = 0
        mintCntBunurif = 0
        mintCntTanurif = 0
        mintCntKokyakuf = 0
        mintCntShohinf = 0

        If gblnAutoRun = True Then
            gobjCommDB.psbログ出力("自動実行モードで起動しました。")
        End If

        With gFrmプリント範囲
            ' Slot 0 is the step total and slot 1 the current step; cntsubFP_Disp(6) redraws the
            ' bar.
            .CntFP.mcntFPintPbar(0) = 7
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                ' Message 37 becomes the status text while the exports run, if it is found.
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

            .CntFP.Refresh()

            '処理開始
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            .CntFP.Refresh()

            gFrmSyoring.ShowInTaskbar = False

            If mblnGoKyakurif Then

                '****************　顧客買上明細　****************************
                SubBackUp(C_strFile_Name_Kyakurif)

                ' gFrmSyoring is told which export to run through mintSyoriKbn before being shown
                ' modally.
                gFrmSyoring.mintSyoriKbn = C_INT_KYAKURIF
                If gFrmSyoring.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    .CntFP.mcntFPintPbar(1) = 2
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    gobjCommDB.psbログ出力(String.Format("{0}処理成功：{1}件", C_STR_KYAKURIF, mintCntKyakurif))
                    ' The count is put into the text box through implicit conversion to text.
                    .txt大分類From.Text = mintCntKyakurif
                    ' Upload happens only after a successful export; a failed upload replaces the
                    ' count with the failure text but does not change the logged success.
                    If Not subFtpUpload(C_strFile_Name_Kyakurif) Then
                        .txt大分類From.Text = "FTP送信失敗"
                    End If
                Else
                    gobjCommDB.psbログ出力(String.Format("{0}処理失敗", C_STR_KYAKURIF))
                    .txt大分類From.Text = "NG"

                End If
                ' Old backups are pruned whether the export succeeded or not.
                Call SubOK_File_Delete(C_strFile_Name_Kyakurif)
            End If

            If mblnGoBunurif Then
                '***************　分類売上日別　*****************************
                SubBackUp(C_strFile_Name_Bunurif)

                gFrmSyoring.mintSyoriKbn = C_INT_BUNURIF
                ' Same pattern as the first export, for the category daily file; its result goes
                ' into the second text box.
                If gFrmSyoring.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    .CntFP.mcntFPintPbar(1) = 3
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    gobjCommDB.psbログ出力(String.Format("{0}処理成功：{1}件", C_STR_BUNURIF, mintCntBunurif))
                    .txt分類From.Text = mintCntBunurif
                    If Not subFtpUpload(C_strFile_Name_Bunurif) Then
                        .txt分類From.Text = "FTP送信失敗"
                    End If
                Else
                    gobjCommDB.psbログ出力(String.Format("{0}処理失敗", C_STR_BUNURIF))
                    .txt分類From.Text = "NG"
                End If
                Call SubOK_File_Delete(C_strFile_Name_Bunurif)
            End If

            If mblnGoTanurif Then
                '****************　単品売上日別　****************************
                SubBackUp(C_strFile_Name_Tanurif)

                ' Item daily file; the result goes into the third text box.
                gFrmSyoring.mintSyoriKbn = C_INT_TANURIF
                If gFrmSyoring.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    .CntFP.mcntFPintPbar(1) = 4
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    gobjCommDB.psbログ出力(String.Format("{0}処理成功：{1}件", C_STR_TANURIF, mintCntTanurif))
                    .txt部門From.Text = mintCntTanurif
                    If Not subFtpUpload(C_strFile_Name_Tanurif) Then
                        .txt部門From.Text = "FTP送信失敗"
                    End If
                Else
                    gobjCommDB.psbログ出力(String.Format("{0}処理失敗", C_STR_TANURIF))
                    .txt部門From.Text = "NG"
                End If
                Call SubOK_File_Delete(C_strFile_Name_Tanurif)
            End If

            If mblnGoKokyakuf Then
                '*****************　顧客ファイル　*****************************
                SubBackUp(C_strFile_Name_Kokyakuf)

                ' Customer master file; the result goes into the fourth text box.
                gFrmSyoring.mintSyoriKbn = C_INT_KOKYAKUF
                If gFrmSyoring.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    .CntFP.mcntFPintPbar(1) = 5
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    gobjCommDB.psbログ出力(String.Format("{0}処理成功：{1}件", C_STR_KOKYAKUF, mintCntKokyakuf))
                    .txt仕入先From.Text = mintCntKokyakuf
                    If Not subFtpUpload(C_strFile_Name_Kokyakuf) Then
                        .txt仕入先From.Text = "FTP送信失敗"
                    End If
                Else
                    gobjCommDB.psbログ出力(String.Format("{0}処理失敗", C_STR_KOKYAKUF))
                    .txt仕入先From.Text = "NG"

                End If
                Call SubOK_File_Delete(C_strFile_Name_Kokyakuf)
            End If

            If mblnGoShohinf Then
                '****************　商品ファイル　****************************
                SubBackUp(C_strFile_Name_Shohinf)

                ' Product master file; the result goes into the fifth text box.
                gFrmSyoring.mintSyoriKbn = C_INT_SHOHINF
                If gFrmSyoring.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                    .CntFP.mcntFPintPbar(1) = 6
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    gobjCommDB.psbログ出力(String.Format("{0}処理成功：{1}件", C_STR_SHOHINF, mintCntShohinf))
                    .txtメーカーFrom.Text = mintCntShohinf
                    If Not subFtpUpload(C_strFile_Name_Shohinf) Then
                        .txtメーカーFrom.Text = "FTP送信失敗"
                    End If
                Else
                    gobjCommDB.psbログ出力(String.Format("{0}処理失敗", C_STR_SHOHINF))
                    .txtメーカーFrom.Text = "NG"
                End If
                Call SubOK_File_Delete(C_strFile_Name_Shohinf)
            End If

            '下部メッセージ,ステータスパネルクリア
            .CntFP.mcntFPintPbar(0) = 0
            ' Clears the bar and the status message once all selected exports are done.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()
        End With

    End Function

    ''' <summary>
    ''' Uploads output folder\NAME.TXT to the FTP address followed by NAME.TXT, so gstrFtpAddr must
    ''' end with a slash. The "APPE" method appends to the remote file instead of replacing it, so
    ''' repeated runs add to a file already on the server. Any exception is logged and gives False;
    ''' the client is disposed in every case.
    ''' </summary>
    Private Function subFtpUpload(strFileName As String) As Boolean
        Dim strSourceFile, strTargetHost As String
        subFtpUpload = True

        Dim objWebClient As New System.Net.WebClient

        'ソースファイル名をフルパスで指定します。
        strSourceFile = gstrOutput_Folder & String.Format("\{0}.TXT", strFileName)

        'ホスト名もしくはIPアドレスを指定します（先頭に"ftp://"を付け、末尾にも"/"を付けてください）。
        strTargetHost = String.Format("{0}{1}.TXT", gstrFtpAddr, strFileName)

        'アップロードを行います。
        Try
            ' Credentials come from the user and password parsed from the other-names master in
            ' Load.
            objWebClient.Credentials = New System.Net.NetworkCredential(gstrFtpUser, gstrFtpPass)
            objWebClient.UploadFile(strTargetHost, "APPE", strSourceFile)
        Catch ex As Exception
            subFtpUpload = False
            gobjCommDB.psbログ出力(ex.Message)
        Finally
            objWebClient.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Moves output folder\NAME.TXT to backup folder\NAME_yyyyMMddHHmmss.TXT using the current
    ''' time. Any name already taken in the same second is deleted first, because File.Move throws
    ''' when the destination exists. With no current file nothing is moved. Errors are only logged.
    ''' </summary>
    Private Sub SubBackUp(strFileName As String)
        Dim strBack_FileName, strSource_FileName As String

        strSource_FileName = gstrOutput_Folder & String.Format("\{0}.TXT", strFileName)
        strBack_FileName = gstrBack_Folder & String.Format("\{0}_{1:yyyyMMddHHmmss}.TXT", strFileName, Now)
        Try
            ' File.Delete does not throw when the file is missing.
            File.Delete(strBack_FileName)

            If File.Exists(strSource_FileName) Then
                ' Moving the file away also clears the way for fncOutputCSV, whose final File.Move
                ' needs NAME.TXT to be absent.
                File.Move(strSource_FileName, strBack_FileName)
            End If

        Catch ex As Exception
            gobjCommDB.psbログ出力(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Deletes backups of one export whose date part is older than gintBack_Date days. The cutoff
    ''' is today minus that many days as a yyyyMMdd integer. With 7 days, a backup dated 8 days ago
    ''' is below the cutoff and is deleted, and one dated exactly 7 days ago equals it and is kept.
    ''' </summary>
    Public Sub SubOK_File_Delete(strFileName As String)

        Dim strBack_Folder As String
        Dim intDel_Date As Integer
        Dim intFile_Datatake As Integer
        Dim strBackDateTake As String


        strBack_Folder = gstrBack_Folder

        ' Format returns yyyyMMdd text that is converted implicitly to the Integer cutoff.
        intDel_Date = Format(Now.AddDays(gintBack_Date * -1), "yyyyMMdd")

        ' Retention 0 turns pruning off entirely.
        If gintBack_Date = 0 Then Exit Sub

        ' Only files named NAME_*.TXT in the backup folder are considered, so other exports'
        ' backups are never touched.
        For Each strBuf As String In System.IO.Directory.GetFiles(strBack_Folder, strFileName & "_*.TXT")

            ' Strips NAME_ from the file name without its extension, leaving the yyyyMMddHHmmss stamp.
            strBackDateTake = Replace(Path.GetFileNameWithoutExtension(strBuf), strFileName & "_", "")

            ' The first eight characters of the stamp are the date; a matching file whose stamp is
            ' shorter or not numeric throws here and is not caught in this method.
            intFile_Datatake = CType(strBackDateTake.Substring(0, 8), Integer)

            If intFile_Datatake < intDel_Date Then
                File.Delete(strBuf)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Customer purchase detail export: gather into gdtbKyakurif, then write it. The progress bar
    ''' goes 40, 50, then 60, 70 and 80 inside fncOutputCSV, and ends at 90 even after a failure.
    ''' Exceptions are logged and give False.
    ''' </summary>
    Function fncKyakurif() As Boolean
        fncKyakurif = True

        Try
            gFrmSyoring.pbrsyori.Value = 40
            ' DoEvents lets the progress bar repaint during the long synchronous work.
            Application.DoEvents()

            '***************
            '***************　データベースから明細作成
            '***************
            If FncGetKyakurifData() = True Then
                gFrmSyoring.pbrsyori.Value = 50
                Application.DoEvents()
                '***************
                '***************　ファイル書き込み
                '***************
                fncKyakurif = fncOutputCSV(C_strFile_Name_Kyakurif, gdtbKyakurif, mintCntKyakurif)
            Else
                fncKyakurif = False
            End If

        Catch ex As Exception
            fncKyakurif = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

        ' Runs outside the Try, so the bar reaches 90 on every path.
        gFrmSyoring.pbrsyori.Value = 90
        Application.DoEvents()

    End Function
    ''' <summary>
    ''' Same flow as fncKyakurif, over gdtbBunurif and its own count.
    ''' </summary>
    Function fncBunurif() As Boolean
        fncBunurif = True

        Try
            gFrmSyoring.pbrsyori.Value = 40
            Application.DoEvents()

            '***************
            '***************　データベースから明細作成
            '***************
            If FncGetBunurifData() = True Then
                gFrmSyoring.pbrsyori.Value = 50
                Application.DoEvents()
                '***************
                '***************　ファイル書き込み
                '***************
                fncBunurif = fncOutputCSV(C_strFile_Name_Bunurif, gdtbBunurif, mintCntBunurif)
            Else
                fncBunurif = False
            End If

        Catch ex As Exception
            fncBunurif = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

        gFrmSyoring.pbrsyori.Value = 90
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Same flow as fncKyakurif, over gdtbTanurif and its own count.
    ''' </summary>
    Function fncTanurif() As Boolean
        fncTanurif = True

        Try
            gFrmSyoring.pbrsyori.Value = 40
            Application.DoEvents()

            '***************
            '***************　データベースから明細作成
            '***************
            If FncGetTanurifData() = True Then
                gFrmSyoring.pbrsyori.Value = 50
                Application.DoEvents()
                '***************
                '***************　ファイル書き込み
                '***************
                fncTanurif = fncOutputCSV(C_strFile_Name_Tanurif, gdtbTanurif, mintCntTanurif)
            Else
                fncTanurif = False
            End If

        Catch ex As Exception
            fncTanurif = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

        gFrmSyoring.pbrsyori.Value = 90
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Customer master export: builds the query, runs it through the customer helper and writes
    ''' that helper's result table as returned, with no reshaping.
    ''' </summary>
    Function fncKokyakuf() As Boolean
        fncKokyakuf = True
        Dim mstrSQL As String

        ' Built before the Try, so an error here, such as non-numeric date text, is not caught by
        ' this method.
        mstrSQL = makeSqlForKokyakuf()
        'SQL文をデータテーブルにセット
        gFrmSyoring.pbrsyori.Value = 40
        Application.DoEvents()

        Try
            ' The query result lands in gobjKyaku.mDBTable, which is written next; its SELECT
            ' column order is the file's column order.
            If gobjKyaku.fncSQL_DataTable_EXEC(mstrSQL) = True Then
                gFrmSyoring.pbrsyori.Value = 50
                Application.DoEvents()
                '***************
                '***************　ファイル書き込み
                '***************
                fncKokyakuf = fncOutputCSV(C_strFile_Name_Kokyakuf, gobjKyaku.mDBTable, mintCntKokyakuf)
            Else
                fncKokyakuf = False
            End If

        Catch ex As Exception
            fncKokyakuf = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

        gFrmSyoring.pbrsyori.Value = 90
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Product master export: same flow as fncKokyakuf, using the product helper and its result
    ''' table.
    ''' </summary>
    Function fncSyohinf() As Boolean
        fncSyohinf = True
        Dim mstrSQL As String

        mstrSQL = makeSqlForShohinf()
        'SQL文をデータテーブルにセット
        gFrmSyoring.pbrsyori.Value = 40
        Application.DoEvents()

        Try
            ' The query result lands in gobjSyohn.mDBTable.
            If gobjSyohn.fncSQL_DataTable_EXEC(mstrSQL) = True Then
                gFrmSyoring.pbrsyori.Value = 50
                Application.DoEvents()
                '***************
                '***************　ファイル書き込み
                '***************
                fncSyohinf = fncOutputCSV(C_strFile_Name_Shohinf, gobjSyohn.mDBTable, mintCntShohinf)
            Else
                fncSyohinf = False
            End If

        Catch ex As Exception
            fncSyohinf = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

        gFrmSyoring.pbrsyori.Value = 90
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Writes every row of DBTable as one comma-separated line, ending in CrLf, in the system ANSI
    ''' encoding. Columns are written in DataTable order and fields are not quoted. Output goes to
    ''' WORK.TXT first and is renamed to NAME.TXT only after the loop ends, so an exception part-way
    ''' through leaves no partial NAME.TXT. intCnt is added to and never reset here; the caller
    ''' resets it.
    ''' </summary>
    Private Function fncOutputCSV(strFileName As String, ByVal DBTable As DataTable, ByRef intCnt As Integer) As Boolean
        Dim strLine As String
        Dim strOutput_FileName, strWork_FileName As String
        Dim intDBX, intDBY As Integer
        Dim ix, iy As Integer
        Dim lngWork As Long


        fncOutputCSV = True

        ' One shared work file name serves every export; they run one after another, so they never
        ' overlap.
        strWork_FileName = gstrOutput_Folder & "\WORK.TXT"

        strOutput_FileName = gstrOutput_Folder & String.Format("\{0}.TXT", strFileName)

        Try
            ' Removes any work file left by an earlier failed run, so the Append open below starts
            ' empty.
            File.Delete(strWork_FileName)

            gFrmSyoring.pbrsyori.Value = 60
            Application.DoEvents()

            ' Append mode on a just-deleted file creates it fresh. FileShare.None keeps other
            ' processes from opening it while it is written, and Encoding.Default is the system
            ' ANSI code page.
            Using stw As New StreamWriter(File.Open(strWork_FileName, System.IO.FileMode.Append, FileAccess.Write, FileShare.None), System.Text.Encoding.Default)
                stw.AutoFlush = True
                intDBY = DBTable.Rows.Count - 1
                intDBX = DBTable.Columns.Count - 1

                For ix = 0 To intDBY
                    'ワークセットクリア
                    strLine = ""
                    ' Column 0 is written as plain text with no conversion, so code columns only
                    ' get special treatment from position 1 onward.
                    strLine = strLine & DBTable.Rows(ix).Item(0).ToString

                    For iy = 1 To intDBX
                        ' Code columns get JAN handling: 0 stays "0"; a value below 10000000 gets
                        ' a check digit appended and is padded to 13 digits; larger values are
                        ' only padded. 1234568 becomes 12345687 and then "0000012345687";
                        ' 1234567890123 is written unchanged.
                        If strFileName = C_strFile_Name_Kyakurif AndAlso DBTable.Columns(iy).ColumnName = "JAN" Then
                            ' The cell value is converted implicitly to Long, so a non-numeric
                            ' cell throws and the whole file fails.
                            lngWork = DBTable.Rows(ix).Item(iy)
                            If lngWork = 0 Then
                                strLine = strLine & "," & lngWork
                            ElseIf lngWork < 10000000 Then
                                ' Short codes up to seven digits gain a check digit, making eight
                                ' digits before padding.
                                strLine = strLine & "," & Format(fncＪＡＮ_Chk_Add(lngWork), "0000000000000")
                            Else
                                strLine = strLine & "," & Format(lngWork, "0000000000000")
                            End If
                        ElseIf strFileName = C_strFile_Name_Tanurif AndAlso (DBTable.Columns(iy).ColumnName = "JAN" Or DBTable.Columns(iy).ColumnName = "SHOHINCD") Then
                            ' The item daily file treats both its JAN and its SHOHINCD columns as
                            ' codes; they hold the same value.
                            lngWork = DBTable.Rows(ix).Item(iy)
                            If lngWork = 0 Then
                                strLine = strLine & "," & lngWork
                            ElseIf lngWork < 10000000 Then
                                strLine = strLine & "," & Format(fncＪＡＮ_Chk_Add(lngWork), "0000000000000")
                            Else
                                strLine = strLine & "," & Format(lngWork, "0000000000000")
                            End If
                        ElseIf strFileName = C_strFile_Name_Shohinf AndAlso (DBTable.Columns(iy).ColumnName = "CD" Or DBTable.Columns(iy).ColumnName = "PLU") Then
                            ' The product file treats CD and PLU as codes; the query fills both
                            ' from the same product code.
                            lngWork = DBTable.Rows(ix).Item(iy)
                            If lngWork = 0 Then
                                strLine = strLine & "," & lngWork
                            ElseIf lngWork < 10000000 Then
                                strLine = strLine & "," & Format(fncＪＡＮ_Chk_Add(lngWork), "0000000000000")
                            Else
                                strLine = strLine & "," & Format(lngWork, "0000000000000")
                            End If
                        Else
                            ' Every other value is written with ToString and no quoting, so a
                            ' comma inside a value adds a column.
                            strLine = strLine & "," & DBTable.Rows(ix).Item(iy).ToString
                        End If
                    Next
                    ' Every line ends with CrLf, including the last.
                    strLine = strLine & ControlChars.CrLf

                    stw.Write(strLine)
                    ' Raised once per written line, so the caller's count equals the file's line
                    ' count.
                    intCnt = intCnt + 1

                    Application.DoEvents()
                Next
            End Using
            gFrmSyoring.pbrsyori.Value = 70
            Application.DoEvents()

            ' File.Move throws if NAME.TXT already exists; SubBackUp, which runs first, has moved
            ' it away.
            If File.Exists(strWork_FileName) Then
                File.Move(strWork_FileName, strOutput_FileName)
            End If


            gFrmSyoring.pbrsyori.Value = 80
            Application.DoEvents()

        Catch ex As Exception
            ' The work file may remain after a failure; the next call deletes it first.
            fncOutputCSV = False
            gobjCommDB.psbログ出力(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the customer master query over KMF for one company. The processing date comes from
    ''' the dialog's date box, slashes removed. Date columns stored as yyyymmdd numbers become
    ''' yyyy-mm-dd text, or empty when null or 0. Constant columns fill the fixed file layout, and
    ''' the SELECT order is the file's column order.
    ''' </summary>
    Private Function makeSqlForKokyakuf() As String
        Dim mstrSQL As String = ""
        Dim lngDate As Long

        ' Slashes are stripped and the text converts implicitly to Long, e.g. "yyyy/mm/dd" becomes
        ' yyyymmdd; Format with "0000-00-00" below then inserts hyphens after the fourth and sixth
        ' digits.
        lngDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        mstrSQL = " SELECT "

        '売上処理日付
        mstrSQL &= "  '" & Format(lngDate, "0000-00-00") & "' AS SYORIDATE "

        '顧客コード
        mstrSQL &= " ,NVL(CCD       ,0   ) AS CCD "
        '*変更日付
        mstrSQL &= " ,RPAD('1', 50, '1') AS CHANGEFLG "

        '顧客名
        mstrSQL &= " ,NVL(NM        ,'' ) AS NM "
        'フリカナ
        mstrSQL &= " ,NVL(KANA      ,'' ) AS KANA "
        '*性別
        mstrSQL &= " ,DECODE(SEX, 1, 2, 2, 1, 3) AS SEX "
        '誕生日
        mstrSQL &= " ,DECODE(TYMD, null, '', 0, '', SUBSTR(TYMD, 1, 4) || '-' || SUBSTR(TYMD, 5, 2) || '-' || SUBSTR(TYMD, 7, 2)) AS TYMD "
        '郵便番号
        mstrSQL &= " ,TO_NUMBER('0' || REPLACE(ZIPCD,'-','')) AS ZIPCD "
        '住所1
        mstrSQL &= " ,NVL(ADDR1     ,'' ) AS ADDR1 "
        '住所2　&3
        mstrSQL &= " ,TRIM(ADDR2) || TRIM(ADDR3) AS ADDR2 "
        '電話番号
        mstrSQL &= " ,NVL(TEL       ,'' ) AS TEL "
        'FAX
        mstrSQL &= " ,NVL(FAX       ,'' ) AS FAX "
        'メール
        mstrSQL &= " ,NVL(MAIL      ,'' ) AS MAIL "
        '入会店舗
        mstrSQL &= " ,NVL(TENPO     ,0   ) AS TENPO "
        '地区コード
        mstrSQL &= " ,NVL(CHIKU     ,0   ) AS CHIKU "
        '入会日
        mstrSQL &= " ,DECODE(NYUKAI, null, '', 0, '', SUBSTR(NYUKAI, 1, 4) || '-' || SUBSTR(NYUKAI, 5, 2) || '-' || SUBSTR(NYUKAI, 7, 2)) AS NYUKAI "

        '初回来店日
        mstrSQL &= " ,(SELECT "
        ' First-visit date is the minimum formatted S_DATE over this company's URTZT rows for the
        ' customer with DKUBN 0. The yyyy-mm-dd text sorts like the date, and empty strings are
        ' null in Oracle, so MIN ignores them.
        mstrSQL &= "      MIN( "
        mstrSQL &= "          DECODE(S_DATE, null, '', 0, '', SUBSTR(S_DATE, 1, 4) || '-' || SUBSTR(S_DATE, 5, 2) || '-' || SUBSTR(S_DATE, 7, 2)) "
        mstrSQL &= "      ) "
        mstrSQL &= "   FROM URTZT "
        mstrSQL &= "   WHERE URTZT.KAISYA = " & gintIni会社
        mstrSQL &= "     AND URTZT.KYAKU = KMF.CCD"
        mstrSQL &= "     AND URTZT.DKUBN = 0 "
        mstrSQL &= "  ) AS SYOKAIYMD "

        'クレームチェック
        mstrSQL &= " ,0 AS NEGACHK "
        'DMフラグ
        mstrSQL &= " ,DECODE(DMFLG, 0, 1, 0) AS DMFLG "
        'メールフラグ FLAG RVS 20170517
        mstrSQL &= " ,DECODE(MAILFLG, 0, 1, 0) AS MAILFLG "
        'TELフラグ
        mstrSQL &= " ,0 AS TELFLG "
        '不買フラグ
        mstrSQL &= " ,0 AS FUNSHITUFLG "
        '抹消フラグ
        mstrSQL &= " ,0 AS MASSYOFLG "
        '家族フラグ
        mstrSQL &= " ,1 AS KADOFLG "

        '*顧客属性
        mstrSQL &= " ,SKUBN1 AS ZOKUSEI1 "
        '*顧客属性
        mstrSQL &= " ,SKUBN2 AS ZOKUSEI2 "
        '*顧客属性
        mstrSQL &= " ,SKUBN3 AS ZOKUSEI3 "
        '*顧客属性
        mstrSQL &= " ,SKUBN4 AS ZOKUSEI4 "
        '*顧客属性
        mstrSQL &= " ,SKUBN5 AS ZOKUSEI5 "
        '*顧客属性
        mstrSQL &= " ,SKUBN6 AS ZOKUSEI6 "
        '*顧客属性
        mstrSQL &= " ,0 AS ZOKUSEI7 "
        '*顧客属性
        mstrSQL &= " ,0 AS ZOKUSEI8 "
        '*顧客属性
        mstrSQL &= " ,0 AS ZOKUSEI9 "
        '*顧客属性
        mstrSQL &= " ,0 AS ZOKUSEI10 "

        '*フラグ1
        mstrSQL &= " ,0 AS FLG1 "
        '*フラグ2
        mstrSQL &= " ,0 AS FLG2 "
        '*フラグ3
        mstrSQL &= " ,0 AS FLG3 "
        '*フラグ4
        mstrSQL &= " ,0 AS FLG4 "
        '*フラグ5
        mstrSQL &= " ,0 AS FLG5 "
        '*フラグ6
        mstrSQL &= " ,0 AS FLG6 "
        '*フラグ7
        mstrSQL &= " ,0 AS FLG7 "
        '*フラグ8
        mstrSQL &= " ,0 AS FLG8 "
        '*フラグ9
        mstrSQL &= " ,0 AS FLG9 "
        '*フラグ10
        mstrSQL &= " ,0 AS FLG10 "

        '*予備項目
        mstrSQL &= " ,' ' AS YOBI1 "
        '予約・精算項目
        mstrSQL &= " ,' ' AS YOBI2 "
        'ポイント
        mstrSQL &= " ,NVL(POINT     ,0   ) AS POINT"
        'ポイント更新日
        mstrSQL &= " ,DECODE(PDATE, null, '', 0, '', SUBSTR(PDATE, 1, 4) || '-' || SUBSTR(PDATE, 5, 2) || '-' || SUBSTR(PDATE, 7, 2)) AS PDATE "
        'ポイント更新時間
        mstrSQL &= " ,NVL(PTIME     ,0   ) AS PTIME "
        '個数/売上金額最終更新日
        mstrSQL &= " ,DECODE(KOSDATE, null, '', 0, '', SUBSTR(KOSDATE, 1, 4) || '-' || SUBSTR(KOSDATE, 5, 2) || '-' || SUBSTR(KOSDATE, 7, 2)) AS KOSDATE "
        '1,2の既存顧客単位
        mstrSQL &= " ,1 AS SYORIKBN "


        ' Every customer of the company is exported; there is no date condition on KMF.
        mstrSQL &= " FROM KMF "
        mstrSQL &= " WHERE "
        '会社コード
        mstrSQL &= "       KAISYA  = " & gintIni会社


        ' The company code is concatenated as a number, not bound as a parameter.
        Return mstrSQL
    End Function
    ''' <summary>
    ''' Builds the product master query: one row per product code from SYOHN for the company, with
    ''' the store fixed at 9999, prices multiplied by 100 and the code emitted twice as CD and PLU.
    ''' </summary>
    Private Function makeSqlForShohinf() As String
        Dim mstrSQL As String = ""

        Dim lngDate As Long

        ' Same date conversion as the customer query; only the constant SYORIDATE column uses it.
        lngDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        mstrSQL &= " SELECT "
        '売上処理日付
        mstrSQL &= "  '" & Format(lngDate, "0000-00-00") & "' AS SYORIDATE "


        '*店舗
        mstrSQL &= " ,9999 AS TENPO "
        '*部門
        mstrSQL &= " ,NVL(BUMON      ,999999998) AS BUMON "
        '*分類1
        mstrSQL &= " ,999999998 AS HINGUN "
        '*分類2
        mstrSQL &= " ,999999998 AS HINSYU "
        '*商品コード
        mstrSQL &= " ,NVL(CD        ,0   ) AS CD "
        'PLU
        mstrSQL &= " ,NVL(CD        ,0   ) AS PLU "
        '*職員単価
        mstrSQL &= " ,NVL(DKIN       ,0   ) * 100 AS DKIN "
        '*売単価
        mstrSQL &= " ,NVL(UKIN       ,0   ) * 100 AS UKIN "
        '*仕入先コード
        mstrSQL &= " ,NVL(SIIRE      ,0   ) AS SIIRE "
        '*商品名
        mstrSQL &= " ,NVL(NM         ,'' ) AS NM "
        '*メーカーコード
        mstrSQL &= " ,NVL(MAKER      ,0   ) AS MAKER "
        '*メーカー名
        mstrSQL &= " ,'' AS MAKERNM "
        '*規格
        mstrSQL &= " ,NVL(KIKAKU     ,'' ) AS KIKAKU "
        '*属性
        mstrSQL &= " ,NVL(CLASS      ,0   ) AS ZOKUSEI1 "
        '*属性
        mstrSQL &= " ,NVL(REPOT      ,0   ) AS ZOKUSEI2 "
        '*属性
        mstrSQL &= " ,0 AS ZOKUSEI3 "
        '*属性
        mstrSQL &= " ,0 AS ZOKUSEI4 "
        '*属性
        mstrSQL &= " ,0 AS ZOKUSEI5 "
        '予約・精算項目
        mstrSQL &= " ,' ' AS YOBI1 "
        '予約・精算項目
        mstrSQL &= " ,' ' AS YOBI2 "
        '削除フラグ
        mstrSQL &= " ,0 AS DELFLG "

        mstrSQL &= " FROM ( "
        mstrSQL &= "   SELECT "
        mstrSQL &= "      SYOHN.* "
        ' ROW_NUMBER per CD keeps exactly one row per product code when several stores or rows
        ' share it. The ORDER BY is the partition key itself, so it does not decide which
        ' duplicate is kept.
        mstrSQL &= "     ,ROW_NUMBER() OVER (PARTITION BY SYOHN.CD ORDER BY SYOHN.CD) RNUM "
        mstrSQL &= "   FROM SYOHN "
        mstrSQL &= "   WHERE "
        '会社コード
        mstrSQL &= "       KAISYA  = " & gintIni会社
        mstrSQL &= " ) "
        mstrSQL &= " WHERE "
        ' Filtering on RNUM in the outer query is needed because a window function cannot be used
        ' in the inner WHERE.
        mstrSQL &= "   RNUM = 1 "

        Return mstrSQL
    End Function

    ''' <summary>
    ''' Appends a modulus-10 check digit with weights 3,1 alternating. The input is multiplied by 10
    ''' and padded to 14 digits, so its last digit takes weight 3 and the reserved zero slot weight
    ''' 1. For 1234568 the work value is 00000012345680; the weighted sum is 3+2+9+4+15+6+24+0 = 63,
    ''' and (10 - 63 Mod 10) Mod 10 = 7, so the result is 12345687.
    ''' </summary>
    Private Function fncＪＡＮ_Chk_Add(ByVal lngInJAN As Long) As Long
        If lngInJAN = 0 Then
            ' Zero is returned unchanged, matching fncOutputCSV, which writes 0 as "0".
            Return 0
        End If


        Dim wAns As Integer
        ' Mod binds tighter than subtraction in the check-digit line below, so it computes 10
        ' minus the remainder, then Mod 10 turns a remainder of 0 into a check digit of 0 instead
        ' of 10.
        Dim wJAN As String = Format(lngInJAN * 10, "00000000000000")
        Dim Wait_Cdigit As Integer
        Dim i As Integer
        For i = 1 To 14
            'JAN値をかけて合計する
            Wait_Cdigit = Wait_Cdigit + (CInt(Mid(wJAN, i, 1)) * CInt(Mid(mstrJAN_Value, i, 1)))

        Next

        'mod値のあまりをだして、その結果を引く
        wAns = ((mintMOD_Value - Wait_Cdigit Mod mintMOD_Value) Mod mintMOD_Value)

        'JAN値を０と見て、再編成し、チェック行を加える
        Return lngInJAN * 10 + wAns

    End Function

#Region "顧客買上明細"
    ''' <summary>
    ''' Fills gdtbKyakurif with slip totals first and line details second, then replaces it with a
    ''' copy sorted by the full key. The detail step looks up the total rows, so the order of the
    ''' two calls matters. The function always returns True.
    ''' </summary>
    Private Function FncGetKyakurifData() As Boolean
        FncGetKyakurifData = True
        Dim strSortOrderBy As String = "SDATE , TENPO , KYAKU, UTIME, REGNO, DENP , GYO "
        Dim dtbSORTED As DataTable
        Dim drvRow As DataRowView
        ' The table is reused across runs; clearing it keeps an earlier run's rows from being
        ' written again.
        gdtbKyakurif.Clear()

        Call FncGetKyakurifDataT()
        Call FncGetKyakurifDataM()

        Dim dtv As DataView
        dtv = gdtbKyakurif.DefaultView


        ' Clone copies the columns and the primary key, so the sorted table still supports Find
        ' and keeps the CSV column order.
        dtbSORTED = gdtbKyakurif.Clone
        dtv.Sort = strSortOrderBy

        For Each drvRow In dtv
            dtbSORTED.ImportRow(drvRow.Row)
        Next
        gdtbKyakurif.Clear()
        ' The global now refers to the sorted copy, which fncKyakurif passes to fncOutputCSV
        ' afterwards.
        gdtbKyakurif = dtbSORTED

    End Function

    ''' <summary>
    ''' Asks the monitor form for totals (not details) from table 34 and copies its gdtbOutTableT
    ''' into gdtbKyakurif as one row per slip. Store and date conditions come from subモニター明細_共通項目作成;
    ''' item 28 is added as a condition with range 0 to 0.
    ''' </summary>
    Private Function FncGetKyakurifDataT() As Boolean
        FncGetKyakurifDataT = True

        Dim i As Integer

        With gFrmモニター明細

            ' Resets all parameters, so each request to the shared monitor form starts from
            ' defaults.
            Call .subPara_new()

            .gintBaraType = C_基本
            .gintTABLE = 34  'URTDT 実績日別売上        

            .gblnGeT明細 = False
            .gblnGet合計 = True

            .gblnFrmDisp = True  'モニター用画面表示
            .gblnSort = False    '並び順不定

            '各項目ダミー
            For i = 1 To 40
                ' Clears sort settings for items 1 to 40.
                .gPara基本(i).intOrderBy = 0                                               'ＯｒｄｅｒＢｙ設定
            Next

            '基本条件型のスキーマ順

            '計上日付


            '基本条件(単体項目）

            '各表項目　M表項目　条件項目　T表項目

            '項目について 順番3-10-16-17-24-25-18
            .gPara基本(28).blnWhereFlag = True                                                 'デフォルトまたはインプットboxの値
            .gPara基本(28).lngFrom = 0                                          'ジェネレートで処理行うもの
            .gPara基本(28).lngTo = 0                                            'ジェネレートで処理行うもの


            ' Adds the store and date conditions from the dialog; it must follow subPara_new,
            ' which would otherwise clear them.
            Call subモニター明細_共通項目作成()

            ' Requested total columns: date, store, customer, time, register and slip plus the
            ' quantity and amount fields that appear as DATA2, DATA3, DATA4, DATA10 and DATA11 in
            ' the output.
            .gPara取得T(2).blnGetFlag = True    '実績年月日            S_DATE 　　　　　　　　'行事計画マスタ
            .gPara取得T(3).blnGetFlag = True    '店舗テーブルから　　　TENPO
            .gPara取得T(6).blnGetFlag = True    '客番                  KYAKU
            .gPara取得T(13).blnGetFlag = True    '更新T                 UTIME
            .gPara取得T(4).blnGetFlag = True    'レジテーブルから　　　REGNO

            .gPara取得T(9).blnGetFlag = True    '伝票番号              DENP
            .gPara取得T(16).blnGetFlag = True    '個数（延べ数)         DATA2  'KOSU
            .gPara取得T(17).blnGetFlag = True    '売上金額　　　　　　　DATA3  'URKEI
            .gPara取得T(24).blnGetFlag = True    '値引額                DATA10  'NEBK
            .gPara取得T(25).blnGetFlag = True    '手引額                DATA11  'NEBK
            .gPara取得T(18).blnGetFlag = True    '客数 (実数)           DATA4   'KYSU

            .WindowState = FormWindowState.Minimized
            ' Shown minimized and modally; its output table is read once it returns.
            .ShowDialog()

            Call SubOutTableT_To_Kyakurif()

        End With


    End Function
    Private Sub SubOutTableT_To_Kyakurif()
        Dim i As Integer
        Dim dtRow As DataRow
        Dim dtRowInsert As DataRow

        For i = 0 To gFrmモニター明細.gdtbOutTableT.Rows.Count - 1
            dtRow = gFrmモニター明細.gdtbOutTableT.Rows(i)
            dtRowInsert = gdtbKyakurif.NewRow
            ' An 8-digit yyyymmdd integer formatted with "####-##-##" becomes yyyy-mm-dd text,
            ' matching the key format used everywhere else.
            dtRowInsert("SDATE") = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            dtRowInsert("TENPO") = CType(dtRow("TENPO"), Integer)
            dtRowInsert("KYAKU") = CType(dtRow("KYAKU"), Long)
            dtRowInsert("UTIME") = CType(dtRow("UTIME"), Integer)
            dtRowInsert("REGNO") = CType(dtRow("REGNO"), Integer)
            dtRowInsert("DENP") = CType(dtRow("DENP"), Integer)
            dtRowInsert("GYO") = 0
            dtRowInsert("JAN") = 0
            dtRowInsert("KOSU") = CType(dtRow("DATA2"), Decimal)
            dtRowInsert("URKEI") = CType(dtRow("DATA3"), Decimal) - CType(dtRow("DATA10"), Decimal) - CType(dtRow("DATA11"), Decimal)
            ' Starts at 0 and is built up from the detail lines later.
            dtRowInsert("DKEI") = 0
            dtRowInsert("NEBK") = CType(dtRow("DATA10"), Decimal) + CType(dtRow("DATA11"), Decimal)
            dtRowInsert("REPORT") = 0
            dtRowInsert("KIKAKUCD") = 0
            dtRowInsert("POINT1") = 0
            dtRowInsert("POINT2") = 0
            dtRowInsert("POINT3") = 0
            dtRowInsert("POINT4") = 0
            dtRowInsert("POINT5") = 0
            dtRowInsert("POINT6") = 0
            dtRowInsert("POINT") = 0
            dtRowInsert("HAKKENMAISU") = 0
            dtRowInsert("SHIYOMAISU") = 0
            dtRowInsert("UDATE") = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            dtRowInsert("JIKANTAI") = ""

            gdtbKyakurif.Rows.Add(dtRowInsert)
            Application.DoEvents()
        Next
    End Sub


    ''' <summary>
    ''' Asks the monitor form for line details from table 34 and merges them into gdtbKyakurif after
    ''' the slip totals.
    ''' </summary>
    Private Function FncGetKyakurifDataM() As Boolean
        FncGetKyakurifDataM = True

        Dim i As Integer

        With gFrmモニター明細

            Call .subPara_new()

            .gintBaraType = C_基本
            .gintTABLE = 34  'URUDT                        

            .gblnGeT明細 = True
            .gblnGet合計 = False

            .gblnFrmDisp = True  'モニター用画面表示
            .gblnSort = False    '並び順不定

            '各項目ダミー
            For i = 1 To 40
                .gPara基本(i).intOrderBy = 0                                               'ＯｒｄｅｒＢｙ設定
            Next

            '基本条件型のスキーマ順


            Call subモニター明細_共通項目作成()

            ' Detail columns requested include line number, JAN, department, quantity, amount,
            ' DKEI and NEBK, which SubOutTableM_To_Kyakurif reads by name.
            .gPara取得M(2).blnGetFlag = True    '年月日 　             S_DATE 　　　　　　　　'行事計画マスタ
            .gPara取得M(3).blnGetFlag = True    '店舗テーブルから　　　TENPO
            .gPara取得M(7).blnGetFlag = True    '客番                  KYAKU
            .gPara取得M(44).blnGetFlag = True    '更新T                 UTIME
            .gPara取得M(4).blnGetFlag = True    'レジテーブルから　　　REGNO

            .gPara取得M(10).blnGetFlag = True    '伝票番号              DENP
            .gPara取得M(11).blnGetFlag = True    '行                    GYO
            .gPara取得M(16).blnGetFlag = True    'JAN値　　　　　　　　 JAN
            .gPara取得M(18).blnGetFlag = True    '部門                  BUMON
            .gPara取得M(23).blnGetFlag = True    '個数　                KOSU
            .gPara取得M(34).blnGetFlag = True    '売上金額　　　　　　　URKEI
            .gPara取得M(30).blnGetFlag = True    '手引額               　DKEI
            .gPara取得M(37).blnGetFlag = True    'ネ引額　標準売価と原価の差       NEBK


            .WindowState = FormWindowState.Minimized
            .ShowDialog()

            Call SubOutTableM_To_Kyakurif()
        End With

    End Function
    Private Sub SubOutTableM_To_Kyakurif()
        Dim i As Integer
        Dim dtRow As DataRow
        Dim dtRowFind As DataRow
        Dim dtRowInsert As DataRow
        Dim lngWorkJAN As Long
        Dim intBUMON As Integer
        ' The seven values follow the primary-key column order set in SubKyakurifDataTable_Set.
        Dim objFind(6) As Object

        For i = 0 To gFrmモニター明細.gdtbOutTableM.Rows.Count - 1
            dtRow = gFrmモニター明細.gdtbOutTableM.Rows(i)

            objFind(0) = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            objFind(1) = CType(dtRow("TENPO"), Integer)
            objFind(2) = CType(dtRow("KYAKU"), Long)
            objFind(3) = CType(dtRow("UTIME"), Integer)
            objFind(4) = CType(dtRow("REGNO"), Integer)
            objFind(5) = CType(dtRow("DENP"), Integer)
            objFind(6) = 0

            dtRowFind = gdtbKyakurif.Rows.Find(objFind)

            ' A detail with no matching slip total is still inserted below; only the DKEI
            ' accumulation is skipped.
            If dtRowFind Is Nothing Then
            Else
                dtRowFind("DKEI") = CType(dtRowFind("DKEI"), Decimal) + _
                                    CType(dtRow("DKEI"), Decimal)
            End If

            dtRowInsert = gdtbKyakurif.NewRow

            dtRowInsert("SDATE") = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            dtRowInsert("TENPO") = CType(dtRow("TENPO"), Integer)
            dtRowInsert("KYAKU") = CType(dtRow("KYAKU"), Long)
            dtRowInsert("UTIME") = CType(dtRow("UTIME"), Integer)
            dtRowInsert("REGNO") = CType(dtRow("REGNO"), Integer)
            dtRowInsert("DENP") = CType(dtRow("DENP"), Integer)
            dtRowInsert("GYO") = CType(dtRow("GYO"), Integer)

            lngWorkJAN = CType(dtRow("JAN"), Long)
            intBUMON = CType(dtRow("BUMON"), Integer)
            If lngWorkJAN = 0 Then
                ' A line with no JAN gets a 13-digit code of "999", the department padded to nine
                ' digits and a final "0": department 12 gives 9990000000120. Being above 10000000,
                ' fncOutputCSV only pads it.
                lngWorkJAN = CType("999" & Format(intBUMON, "000000000") & "0", Long)
            End If

            dtRowInsert("JAN") = lngWorkJAN
            dtRowInsert("KOSU") = CType(dtRow("KOSU"), Decimal)
            dtRowInsert("URKEI") = CType(dtRow("URKEI"), Decimal)
            dtRowInsert("DKEI") = CType(dtRow("DKEI"), Decimal)
            dtRowInsert("NEBK") = CType(dtRow("NEBK"), Decimal)
            dtRowInsert("REPORT") = 0
            dtRowInsert("KIKAKUCD") = 0
            dtRowInsert("POINT1") = 0
            dtRowInsert("POINT2") = 0
            dtRowInsert("POINT3") = 0
            dtRowInsert("POINT4") = 0
            dtRowInsert("POINT5") = 0
            dtRowInsert("POINT6") = 0
            dtRowInsert("POINT") = 0
            dtRowInsert("HAKKENMAISU") = 0
            dtRowInsert("SHIYOMAISU") = 0
            dtRowInsert("UDATE") = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            dtRowInsert("JIKANTAI") = ""

            gdtbKyakurif.Rows.Add(dtRowInsert)
            Application.DoEvents()
        Next
    End Sub

#End Region

#Region "分類売上日別"

    ''' <summary>
    ''' Inserts level rows first: store totals (0), classification totals (1) and department totals
    ''' (2) from the aggregate form. Then the detail pass adds discount figures and customer counts
    ''' into those rows, so it must run last. The result is sorted by date, level, store and code.
    ''' The function always returns True.
    ''' </summary>
    Private Function FncGetBunurifData() As Boolean
        FncGetBunurifData = True

        Dim strSortOrderBy As String = "SDATE , BUNRUIKBN, TENPO , BUMON "
        Dim dtbSORTED As DataTable
        Dim drvRow As DataRowView
        ' Clears rows left by an earlier run before inserting.
        gdtbBunurif.Clear()

        Call FncGetBunurifDataTenpo()
        Call FncGetBunurifDataBunrui()
        Call FncGetBunurifDataBumon()
        Call FncGetBunurifDataMeisai()

        Dim dtv As DataView
        dtv = gdtbBunurif.DefaultView


        dtbSORTED = gdtbBunurif.Clone
        dtv.Sort = strSortOrderBy

        For Each drvRow In dtv
            dtbSORTED.ImportRow(drvRow.Row)
        Next
        gdtbBunurif.Clear()
        ' The global now refers to the sorted copy, which fncBunurif writes out.
        gdtbBunurif = dtbSORTED

    End Function

    ''' <summary>
    ''' Requests both details and totals in one monitor-form run: the details feed the discount
    ''' buckets and the totals feed the store customer counts.
    ''' </summary>
    Private Function FncGetBunurifDataMeisai() As Boolean
        FncGetBunurifDataMeisai = True

        Dim i As Integer

        With gFrmモニター明細

            Call .subPara_new()

            .gintBaraType = C_基本
            .gintTABLE = 34  'URTDT 実績日別売上        

            .gblnGeT明細 = True
            .gblnGet合計 = True

            .gblnFrmDisp = True  'モニター用画面表示
            .gblnSort = False    '並び順不定

            '各項目ダミー
            For i = 1 To 40
                .gPara基本(i).intOrderBy = 0                                               'ＯｒｄｅｒＢｙ設定
            Next

            '基本条件型のスキーマ順


            '各表項目　M表項目　共通項目　条件項目　T表項目

            Call subモニター明細_共通項目作成()

            .gPara取得M(2).blnGetFlag = True    '年月日 　             S_DATE 　　　　　　　　'行事計画マスタ
            .gPara取得M(3).blnGetFlag = True    '店舗テーブルから　　　TENPO
            .gPara取得M(16).blnGetFlag = True    'JAN値　　　　　　　　 JAN
            .gPara取得M(23).blnGetFlag = True    '個数　                KOSU
            .gPara取得M(36).blnGetFlag = True    '仕入金額              UKIN
            .gPara取得M(37).blnGetFlag = True    '標準売価              DKIN

            .gPara取得T(2).blnGetFlag = True    '実績年月日            S_DATE 　　　　　　　　'行事計画マスタ
            .gPara取得T(3).blnGetFlag = True    '店舗テーブルから　　　TENPO
            .gPara取得T(14).blnGetFlag = True    '数量０を印字　　　　　KYKSU
            .gPara取得T(5).blnGetFlag = True    '部門                  BUMON
            .gPara取得T(15).blnGetFlag = True    '明細区分　（０合計)   DKUBN

            .WindowState = FormWindowState.Minimized
            .ShowDialog()

            ' Details are applied before totals; both only update rows that the three aggregate
            ' passes inserted.
            Call SubOutTableM_To_Bunurif()

            Call SubOutTableT_To_Bunurif()

        End With


    End Function
    ''' <summary>
    ''' Adds each detail line's discount figures to three existing rows: the store row (level 0,
    ''' code = store), the classification row (level 1, code from fncBunruiGet on the department)
    ''' and the department row (level 2). Missing rows are skipped.
    ''' </summary>
    Private Sub SubOutTableM_To_Bunurif()
        Dim i As Integer
        Dim dtRow As DataRow
        Dim dtRowFind As DataRow
        Dim objFind(3) As Object

        For i = 0 To gFrmモニター明細.gdtbOutTableM.Rows.Count - 1
            dtRow = gFrmモニター明細.gdtbOutTableM.Rows(i)

            ' Key positions 0 to 3 are date, level, store and code, the primary-key order; the
            ' level and code are changed between the three lookups.
            objFind(0) = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            objFind(2) = CType(dtRow("TENPO"), Integer)
            objFind(1) = 0
            ' Level-0 rows store the store code in their code column, as SubOutTable_To_Bunurif
            ' case 0 writes it.
            objFind(3) = CType(dtRow("TENPO"), Integer)

            dtRowFind = gdtbBunurif.Rows.Find(objFind)
            Call SubBunurifUpdate(dtRowFind, dtRow)

            objFind(1) = 1
            objFind(3) = fncBunruiGet(CType(dtRow("BUMON"), Integer))

            dtRowFind = gdtbBunurif.Rows.Find(objFind)
            Call SubBunurifUpdate(dtRowFind, dtRow)

            objFind(1) = 2
            objFind(3) = CType(dtRow("BUMON"), Integer)

            dtRowFind = gdtbBunurif.Rows.Find(objFind)
            Call SubBunurifUpdate(dtRowFind, dtRow)

            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Adds a detail line's KOSU and NEBK to one level row, with NKUBN choosing the bucket: 6 goes
    ''' to the second pair, 0 adds nothing and any other value to the first pair. With NKUBN 3, KOSU
    ''' 2 and NEBK 100, NEBKKOSU1 gains 2 and NEBK1 gains 100.
    ''' </summary>
    Private Sub SubBunurifUpdate(dRowFind As DataRow, dRow As DataRow)
        If dRowFind Is Nothing Then
            ' Nothing is added when the lookup found no row.
            Exit Sub
        End If

        Select Case CType(dRow("NKUBN"), Integer)
            Case 6
                dRowFind("NEBKKOSU2") = CType(dRowFind("NEBKKOSU2"), Decimal) + _
                                CType(dRow("KOSU"), Decimal)
                dRowFind("NEBK2") = CType(dRowFind("NEBK2"), Decimal) + _
                                CType(dRow("NEBK"), Decimal)
            Case 0

            Case Else
                dRowFind("NEBKKOSU1") = CType(dRowFind("NEBKKOSU1"), Decimal) + _
                                CType(dRow("KOSU"), Decimal)
                dRowFind("NEBK1") = CType(dRowFind("NEBK1"), Decimal) + _
                                CType(dRow("NEBK"), Decimal)
        End Select
    End Sub

    ''' <summary>
    ''' Adds the DATA1 customer count of the monitor's total records with DKUBN 0 and KUBN 1 or 2 to
    ''' the store-level row of that date and store. That store row must exist, since the found row
    ''' is used without a Nothing check.
    ''' </summary>
    Private Sub SubOutTableT_To_Bunurif()
        Dim i As Integer
        Dim dtRow As DataRow
        Dim dtRowFind As DataRow
        Dim objFind(3) As Object

        For i = 0 To gFrmモニター明細.gdtbOutTableT.Rows.Count - 1
            dtRow = gFrmモニター明細.gdtbOutTableT.Rows(i)
            ' Other total records are skipped, so only these kinds add to the store customer
            ' count.
            If CType(dtRow("DKUBN"), Integer) = 0 AndAlso (CType(dtRow("KUBN"), Integer) = 1 Or CType(dtRow("KUBN"), Integer) = 2) Then
                objFind(0) = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
                objFind(2) = CType(dtRow("TENPO"), Integer)
                objFind(1) = 0
                objFind(3) = CType(dtRow("TENPO"), Integer)

                dtRowFind = gdtbBunurif.Rows.Find(objFind)

                dtRowFind("KYKSU") = CType(dtRowFind("KYKSU"), Decimal) + _
                                     CType(dtRow("DATA1"), Decimal)
            End If
            Application.DoEvents()
        Next
    End Sub


    ''' <summary>
    ''' Aggregate pass for level 0: grouped by date (item 1) and store (item 3), with results read
    ''' from output table 1.
    ''' </summary>
    Private Function FncGetBunurifDataTenpo() As Boolean
        FncGetBunurifDataTenpo = True

        With gFrm集計明細

            Call .subPara_new()

            ' Output table 1 is gudtOutTable_1, which SubOutTable_To_Bunurif reads.
            .gintDataTableNo = 1
            .gintBaraType = C_バラ
            .gblnFrmDisp = True
            .gintTanaDate = 0

            ' Group positions: item 1 (date) first, item 3 (store) second; the department passes
            ' add more items.
            .gPara基本(1).intGroup = 0
            .gPara基本(3).intGroup = 1

            ' Called after the groups are set and before the fetch flags; it only sets WHERE
            ' conditions.
            Call sub集計明細_共通項目作成()


            .gPara取得(51).blnGetFlag = True        '店舗　　　　　　　　            TENPO
            .gPara取得(39).blnGetFlag = True        '日付　　　　　　　　　　　　　　DATE
            .gPara明細(1).blnGetFlag = True         '客数 　        　　数値明細1    KEI2    -> KYKSU
            .gPara明細(4).blnGetFlag = True         '売上個数             数値明細4    KEI5    -> UKSU
            .gPara明細(2).blnGetFlag = True         '売上金額　　　　　　数値明細2    KEI3    -> UKIN
            .gPara明細(6).blnGetFlag = True         '手引額               数値明細6    KEI7    -> DKEI

            .WindowState = FormWindowState.Minimized
            .ShowDialog()
            ' Level 0 marks these rows as store totals.
            Call SubOutTable_To_Bunurif(0)

        End With

    End Function

    ''' <summary>
    ''' Level-1 pass: the same request with items 4 and 5 added as grouping levels, read as
    ''' classification totals.
    ''' </summary>
    Private Function FncGetBunurifDataBunrui() As Boolean
        FncGetBunurifDataBunrui = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_バラ
            .gblnFrmDisp = True
            .gintTanaDate = 0

            .gPara基本(1).intGroup = 0
            .gPara基本(3).intGroup = 1
            .gPara基本(4).intGroup = 2
            ' One more group level than the store pass, so there is one row per classification
            ' within each store and date.
            .gPara基本(5).intGroup = 3

            Call sub集計明細_共通項目作成()


            .gPara取得(51).blnGetFlag = True        '店舗　　　　　　　　            TENPO
            .gPara取得(39).blnGetFlag = True        '日付　　　　　　　　　　　　　　DATE
            .gPara明細(1).blnGetFlag = True         '客数 　        　　数値明細1    KEI2    -> KYKSU
            .gPara明細(4).blnGetFlag = True         '売上個数             数値明細4    KEI5    -> UKSU
            .gPara明細(2).blnGetFlag = True         '売上金額　　　　　　数値明細2    KEI3    -> UKIN
            .gPara明細(6).blnGetFlag = True         '手引額               数値明細6    KEI7    -> DKEI

            .WindowState = FormWindowState.Minimized
            .ShowDialog()
            Call SubOutTable_To_Bunurif(1)

        End With

    End Function
    ''' <summary>
    ''' Level-2 pass: adds item 6 as a fifth group level and reads department totals.
    ''' </summary>
    Private Function FncGetBunurifDataBumon() As Boolean
        FncGetBunurifDataBumon = True

        With gFrm集計明細

            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_バラ
            .gblnFrmDisp = True
            .gintTanaDate = 0

            .gPara基本(1).intGroup = 0
            .gPara基本(3).intGroup = 1
            .gPara基本(4).intGroup = 2
            .gPara基本(5).intGroup = 3
            ' The deepest grouping gives one row per department.
            .gPara基本(6).intGroup = 4

            Call sub集計明細_共通項目作成()

            .gPara取得(51).blnGetFlag = True        '店舗　　　　　　　　            TENPO
            .gPara取得(39).blnGetFlag = True        '日付　　　　　　　　　　　　　　DATE
            .gPara明細(1).blnGetFlag = True         '客数 　        　　数値明細1    KEI2    -> KYKSU
            .gPara明細(4).blnGetFlag = True         '売上個数             数値明細4    KEI5    -> UKSU
            .gPara明細(2).blnGetFlag = True         '売上金額　　　　　　数値明細2    KEI3    -> UKIN
            .gPara明細(6).blnGetFlag = True         '手引額               数値明細6    KEI7    -> DKEI

            .WindowState = FormWindowState.Minimized
            .ShowDialog()
            Call SubOutTable_To_Bunurif(2)

        End With

    End Function

    ''' <summary>
    ''' Copies each aggregate row into gdtbBunurif at the given level. The code column takes the
    ''' store, classification or department group value. Discount buckets start at 0, and customer
    ''' count starts at 0 for store rows, which SubOutTableT_To_Bunurif fills later. A repeated
    ''' date, level, store and code throws on Rows.Add.
    ''' </summary>
    Private Sub SubOutTable_To_Bunurif(intBunKbn As Integer)
        Dim i As Integer
        Dim dtRow As DataRow
        Dim dtRowInsert As DataRow


        For i = 0 To gFrm集計明細.gudtOutTable_1.Rows.Count - 1
            dtRow = gFrm集計明細.gudtOutTable_1.Rows(i)
            dtRowInsert = gdtbBunurif.NewRow

            dtRowInsert("SDATE") = Format(CType(dtRow("GDATE"), Integer), "####-##-##")
            dtRowInsert("BUNRUIKBN") = intBunKbn
            dtRowInsert("TENPO") = CType(dtRow("GTENPO"), Integer)
            Select Case intBunKbn
                Case 0
                    ' Store rows repeat the store code in the code column, which
                    ' SubOutTableM_To_Bunurif relies on when it searches.
                    dtRowInsert("BUMON") = CType(dtRow("GTENPO"), Integer)
                Case 1
                    dtRowInsert("BUMON") = CType(dtRow("GBUNRI"), Integer)
                Case 2
                    dtRowInsert("BUMON") = CType(dtRow("GBUMON"), Integer)
            End Select

            dtRowInsert("KOSU") = CType(dtRow("URIALL_KOSU"), Decimal)
            dtRowInsert("UKEI") = CType(dtRow("URIALL_URKEI"), Decimal)
            dtRowInsert("DKEI") = CType(dtRow("URIALL_DKEI"), Decimal)
            Select Case intBunKbn
                Case 0
                    ' Store-level customer counts come from the monitor totals instead of this
                    ' aggregate.
                    dtRowInsert("KYKSU") = 0
                Case 1, 2
                    dtRowInsert("KYKSU") = CType(dtRow("KYAKU_KSUU"), Decimal)
            End Select

            dtRowInsert("NEBKKOSU1") = 0
            dtRowInsert("NEBK1") = 0
            dtRowInsert("NEBKKOSU2") = 0
            dtRowInsert("NEBK2") = 0

            gdtbBunurif.Rows.Add(dtRowInsert)
            Application.DoEvents()
        Next
    End Sub

#End Region

#Region "単品売上日別"
    ''' <summary>
    ''' Fetches item-level details from table 34 through the monitor form, merges them by date,
    ''' store and JAN into gdtbTanurif, and replaces the table with a copy sorted by that key. The
    ''' function always returns True.
    ''' </summary>
    Private Function FncGetTanurifData() As Boolean
        FncGetTanurifData = True

        Dim i As Integer
        Dim strSortOrderBy As String = "SDATE, TENPO , JAN "
        Dim dtbSORTED As DataTable
        Dim dtv As DataView
        Dim drvRow As DataRowView

        With gFrmモニター明細

            Call .subPara_new()

            .gintBaraType = C_基本
            .gintTABLE = 34
            .gblnGeT明細 = True
            .gblnGet合計 = False
            .gblnFrmDisp = True  'モニター用画面表示
            .gblnSort = False    '並び順不定


            For i = 1 To 40
                .gPara基本(i).intOrderBy = 0
            Next

            ' Store and date conditions are added after subPara_new, as in the other passes.
            Call subモニター明細_共通項目作成()

            '各表項目　M表項目　共通項目　条件項目　T表項目

            .gPara取得M(2).blnGetFlag = True    '実績年月日               S_DATE 　　　　　　　　'行事計画マスタ
            .gPara取得M(3).blnGetFlag = True    '店舗テーブルから　　　   TENPO
            .gPara取得M(18).blnGetFlag = True    'JAN                     JAN
            .gPara取得M(16).blnGetFlag = True    '個数　                  KOSU
            .gPara取得M(15).blnGetFlag = True    '降順　何の数だフラグ　　KUBN
            .gPara取得M(23).blnGetFlag = True    '原価　　　　　          UKIN
            .gPara取得M(34).blnGetFlag = True    '金額　　　　　　　　　  URKEI
            .gPara取得M(30).blnGetFlag = True    '手引額                  DKEI
            .gPara取得M(24).blnGetFlag = True    '店別棚卸一覧            DKUBN
            .gPara取得M(26).blnGetFlag = True    '在庫用売価　            DKIN
            .gPara取得M(14).blnGetFlag = True    '値（単価）              UKIN


            .gPara取得M(36).blnGetFlag = True    '仕入金額　　　
            .gPara取得M(37).blnGetFlag = True    '標準売価-原価　　　　　NEBK


            .WindowState = FormWindowState.Minimized
            .ShowDialog()

            ' Cleared after the monitor form returns and before merging, so only this run's rows
            ' remain.
            gdtbTanurif.Clear()
            Call SubOutTableM_To_Tanurif()

            dtv = gdtbTanurif.DefaultView
            ' Clone keeps the key and column order, so the written file keeps the schema's column
            ' order.
            dtbSORTED = gdtbTanurif.Clone
            dtv.Sort = strSortOrderBy

            For Each drvRow In dtv
                dtbSORTED.ImportRow(drvRow.Row)
            Next
            gdtbTanurif.Clear()
            ' The global now refers to the sorted copy, which fncTanurif writes out.
            gdtbTanurif = dtbSORTED
        End With


    End Function
    ''' <summary>
    ''' Merges detail lines into one row per date, store and JAN: the first line creates the row
    ''' with product data, and later lines add their amounts.
    ''' </summary>
    Private Sub SubOutTableM_To_Tanurif()
        Dim i As Integer
        Dim lngWorkJAN As Long
        Dim intBUMON As Integer
        Dim dtRow As DataRow
        Dim dtRowFind As DataRow
        Dim objFind(2) As Object

        For i = 0 To gFrmモニター明細.gdtbOutTableM.Rows.Count - 1

            dtRow = gFrmモニター明細.gdtbOutTableM.Rows(i)

            lngWorkJAN = CType(dtRow("JAN"), Long)
            intBUMON = CType(dtRow("BUMON"), Integer)
            ' The JAN is replaced by the department code in the same way as in the customer detail
            ' export, so all lines without a JAN in one department merge into one row.
            If lngWorkJAN = 0 Then
                lngWorkJAN = CType("999" & Format(intBUMON, "000000000") & "0", Long)
            End If


            ' Key values follow the primary-key order of SubTanurifDataTable_Set.
            objFind(0) = Format(CType(dtRow("S_DATE"), Integer), "####-##-##")
            objFind(1) = CType(dtRow("TENPO"), Integer)
            objFind(2) = lngWorkJAN

            dtRowFind = gdtbTanurif.Rows.Find(objFind)

            If dtRowFind Is Nothing Then
                Call SubTanurifInsert(dtRow)
            Else
                Call SubTanurifUpdate(dtRowFind, dtRow)
            End If

            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Builds a new item row and applies the first detail line's amounts before adding it. Lines
    ''' with no JAN get the department-based code and the department name as item name. Others look
    ''' up the product master by company, store and code; when that fails, name and spec stay empty
    ''' and class and report stay 0.
    ''' </summary>
    Private Sub SubTanurifInsert(dRow As DataRow)

        Dim dtRowInsert As DataRow
        Dim intZOKUSEI1 As Integer
        Dim intREPORT As Integer
        Dim strSHOHIN As String
        Dim strKIKAKU As String
        ' Defaults used when the product lookup finds nothing.
        strSHOHIN = ""
        strKIKAKU = ""

        Dim intTENPO As Integer
        Dim lngJAN As Long
        Dim intMAKER As Integer
        Dim intBUMON As Integer

        intTENPO = CType(dRow("TENPO"), Integer)
        lngJAN = CType(dRow("JAN"), Long)
        intMAKER = CType(dRow("MAKER"), Integer)
        intBUMON = CType(dRow("BUMON"), Integer)

        If lngJAN = 0 Then
            ' Same 13-digit department code as SubOutTableM_To_Tanurif, so this row matches the
            ' key that caller searched with.
            lngJAN = CType("999" & Format(intBUMON, "000000000") & "0", Long)
            strSHOHIN = fncBumon_Nm_Get(intBUMON).Trim
        Else
            With gobjSyohn
                .sub商品_Clear_All()

                ' The lookup uses the line's store, so the store's own product record supplies the
                ' name.
                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mintTENPO = intTENPO
                .mudtSYOHN(0).mlngCD = lngJAN

                If .fnc商品_get() = True Then
                    strSHOHIN = .mudtSYOHN(0).mstrNM
                    strKIKAKU = .mudtSYOHN(0).mstrKIKAKU.Trim()
                    intZOKUSEI1 = .mudtSYOHN(0).mintCLASS
                    intREPORT = .mudtSYOHN(0).mintREPOT
                End If
            End With
        End If

        dtRowInsert = gdtbTanurif.NewRow

        dtRowInsert("SDATE") = Format(CType(dRow("S_DATE"), Integer), "####-##-##")
        dtRowInsert("TENPO") = intTENPO
        dtRowInsert("JAN") = lngJAN
        ' The item code column repeats the key JAN; fncOutputCSV formats both the same way.
        dtRowInsert("SHOHINCD") = lngJAN
        dtRowInsert("BUMON") = intBUMON
        dtRowInsert("HINGUN") = 999999998
        dtRowInsert("HINSYU") = 999999998
        dtRowInsert("SYOHIN") = strSHOHIN
        dtRowInsert("MAKER") = intMAKER
        ' The maker name is looked up for every row, including rows without a JAN.
        dtRowInsert("MAKERNM") = fncMaker_Nm_Get(intMAKER).Trim
        dtRowInsert("KIKAKU") = strKIKAKU
        dtRowInsert("DKIN") = CType(dRow("DKIN"), Decimal)
        dtRowInsert("UKIN") = CType(dRow("UKIN"), Decimal)
        dtRowInsert("SIIRE") = CType(dRow("SIIRE"), Integer)
        dtRowInsert("KIKAKUCD") = 0
        dtRowInsert("REPORT") = 0
        dtRowInsert("ZOKUSEI1") = intZOKUSEI1
        dtRowInsert("ZOKUSEI2") = intREPORT

        ' The amount columns begin at their 0 defaults from NewRow, so this adds the first line's
        ' amounts exactly once; the row is added to the table on the next line.
        Call SubTanurifUpdate(dtRowInsert, dRow)
        '新規レコード挿入が終わったので格納
        gdtbTanurif.Rows.Add(dtRowInsert)

    End Sub

    ''' <summary>
    ''' Adds a detail line's quantity, amount and DKEI to a row. NKUBN 1 adds its KOSU and NEBK to
    ''' the first discount pair, 2 to the second pair, and any other value to neither pair.
    ''' </summary>
    Private Sub SubTanurifUpdate(dRowFind As DataRow, dRow As DataRow)

        dRowFind("KOSU") = CType(dRowFind("KOSU"), Decimal) + _
                                CType(dRow("KOSU"), Decimal)
        dRowFind("URKEI") = CType(dRowFind("URKEI"), Decimal) + _
                                CType(dRow("URKEI"), Decimal)
        dRowFind("DKEI") = CType(dRowFind("DKEI"), Decimal) + _
                                CType(dRow("DKEI"), Decimal)
        Select Case CType(dRow("NKUBN"), Integer)
            Case 1
                dRowFind("NEBKKOSU1") = CType(dRowFind("NEBKKOSU1"), Decimal) + _
                                CType(dRow("KOSU"), Decimal)
                dRowFind("NEBK1") = CType(dRowFind("NEBK1"), Decimal) + _
                                CType(dRow("NEBK"), Decimal)
            Case 2
                dRowFind("NEBKKOSU2") = CType(dRowFind("NEBKKOSU2"), Decimal) + _
                                CType(dRow("KOSU"), Decimal)
                dRowFind("NEBK2") = CType(dRowFind("NEBK2"), Decimal) + _
                                CType(dRow("NEBK"), Decimal)
        End Select
    End Sub

#End Region
    ''' <summary>
    ''' Shows message 15, returns focus to the store box when it is enabled and to the date box
    ''' otherwise, and clears the progress step.
    ''' </summary>
    Private Sub SubNo_Data()

        With gobjCommDB
            If .FncGET_MSG(15, 15) = True Then
                MsgBox(.mstrMsg_1)
                If gFrmプリント範囲.txt店舗From.Enabled = True Then
                    gFrmプリント範囲.txt店舗From.Focus()
                Else
                    gFrmプリント範囲.txt日付From.Focus()
                End If

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Handles the dialog's function keys. Every press first resets the progress panel and status
    ''' text. Settings opens the settings dialog modally and redraws the keys; End copies the
    ''' dialog's staff number back (FormClosed saves it) and closes both forms; Execute checks the
    ''' conditions and runs the exports. The print, PDF and CSV keys do nothing here.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim objSy_Home_Set As FrmSY0761_設定

        With gFrmプリント範囲
            ' The step total is set to 20 with step 0 and the message cleared, before any key is
            ' handled.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)


            Select Case e
                Case C_F中止
                    With gFrmプリント範囲
                    End With


                Case C_F設定

                    objSy_Home_Set = New FrmSY0761_設定
                    ' Modal: the function keys are redrawn only after the settings dialog closes.
                    objSy_Home_Set.ShowDialog()
                    objSy_Home_Set = Nothing
                    .CntFP.cntsubFP_Disp(1)


                Case C_F終了
                    ' Copying before closing keeps the staff number chosen in the dialog, and
                    ' FormClosed then writes it to the settings.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case C_F印刷
                Case C_F即印刷
                Case C_FＰＤＦ
                Case C_FＣＳＶ

                Case C_F実行
                    ' Exports run only when the dialog reports no input error.
                    If fnc実行条件チェック() Then
                        Call fnc処理実行()
                    End If
            End Select

        End With
        e = 0
    End Sub
    ''' <summary>
    ''' Loads the five export selections from the dialog's checkboxes before the error check, so
    ''' they are updated even when it fails. If the dialog flags an input error, message 17 is shown
    ''' in the status bar and the result is False.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            ' Checkbox 1 to 5 select the exports in the order fnc処理実行 runs them.
            mblnGoKyakurif = .chk1_1.Checked
            mblnGoBunurif = .chk1_2.Checked
            mblnGoTanurif = .chk1_3.Checked
            mblnGoKokyakuf = .chk1_4.Checked
            mblnGoShohinf = .chk1_5.Checked

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                .CntFP.cntsubFP_Disp(5)

                fnc実行条件チェック = False
                Exit Function
            End If
        End With

    End Function

    ''' <summary>
    ''' Sets the store and date conditions on the monitor form. The store applies only when the
    ''' store item is shown. With processing store 99999 the screen range is used, and a range from
    ''' 0 to 99999 or more means no store filter; any other processing store filters on that store
    ''' alone. The date condition uses From, and To only when the item has a To box; otherwise both
    ''' ends are the From date.
    ''' </summary>
    Private Sub subモニター明細_共通項目作成()

        With gFrmモニター明細

            '店舗 処理店舗が99999以外の時は画面から
            If gudt項目Data(C_店舗).mintFlag <> 0 Then
                If gintIni処理店舗 = 99999 Then
                    ' Both boxes are converted to Long, so empty or non-numeric text throws here.
                    If CType(gFrmプリント範囲.txt店舗From.Text, Long) = 0 And CType(gFrmプリント範囲.txt店舗To.Text, Long) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CType(gFrmプリント範囲.txt店舗From.Text, Long)
                        .gPara基本(3).lngTo = CType(gFrmプリント範囲.txt店舗To.Text, Long)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '納品日　伝票日付
            Dim lngDateTo As Long
            Dim lngDate As Long

            ' Slashes are stripped and the text is converted implicitly, turning yyyy/mm/dd into
            ' yyyymmdd.
            lngDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            ' Without a To box lngDateTo stays 0, which keeps the no-filter test below false for
            ' any date.
            If gudt項目Data(C_日付).mintToTxtFlag = 1 Then
                lngDateTo = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            End If

            If gudt項目Data(C_日付).mintFlag = 1 Then
                ' From 0 with To 99999999 or more means all dates, so no date condition is set.
                If lngDate = 0 And lngDateTo >= 99999999 Then
                Else

                    .gPara基本(1).blnWhereFlag = True
                    If gudt項目Data(C_日付).mintToTxtFlag = 1 Then
                        .gPara基本(1).lngFrom = lngDate
                        .gPara基本(1).lngTo = lngDateTo
                    Else
                        .gPara基本(1).lngFrom = lngDate
                        .gPara基本(1).lngTo = lngDate
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Same store and date rules as subモニター明細_共通項目作成, applied to the aggregate form. The one
    ''' difference is that with processing store 99999 the From and To values are copied even when
    ''' the store filter is off.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()
        With gFrm集計明細

            '店舗 処理店舗が99999以外の時は画面から
            If gudt項目Data(C_店舗).mintFlag <> 0 Then
                If gintIni処理店舗 = 99999 Then
                    If CType(gFrmプリント範囲.txt店舗From.Text, Long) = 0 And CType(gFrmプリント範囲.txt店舗To.Text, Long) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                    End If
                    ' Copied in both branches; with the filter off the values are set but the
                    ' condition stays inactive.
                    .gPara基本(3).lngFrom = CType(gFrmプリント範囲.txt店舗From.Text, Long)
                    .gPara基本(3).lngTo = CType(gFrmプリント範囲.txt店舗To.Text, Long)
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '納品日　伝票日付
            Dim lngDateTo As Long
            Dim lngDate As Long

            lngDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            If gudt項目Data(C_日付).mintToTxtFlag = 1 Then
                lngDateTo = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            End If

            ' The date condition is added only when the processing-date item is shown (Flag 1).
            If gudt項目Data(C_日付).mintFlag = 1 Then
                If lngDate = 0 And lngDateTo >= 99999999 Then
                Else

                    .gPara基本(1).blnWhereFlag = True
                    If gudt項目Data(C_日付).mintToTxtFlag = 1 Then
                        .gPara基本(1).lngFrom = lngDate
                        .gPara基本(1).lngTo = lngDateTo
                    Else
                        .gPara基本(1).lngFrom = lngDate
                        .gPara基本(1).lngTo = lngDate
                    End If
                End If
            End If

        End With

    End Sub


End Class
