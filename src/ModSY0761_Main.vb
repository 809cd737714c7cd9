' Shared state and helpers for the SY0761 program: settings fields, one Oracle connection,
' master-data objects, single form instances, and integer constants used as indexes and codes.
' Three parallel sets of constants describe the five extraction kinds (file name, code 1 to 5,
' display name), and FrmSyoring uses them to pick and label its work. Each name lookup function
' loads a key into a shared object or into the shared print-range form and reads back one field,
' so every call overwrites that object's state. Fncバイトカット pads text and cuts it to a Shift_JIS
' byte width.
Imports System.Data.OracleClient
Imports cls共通


Module ModSY0761_Main

    '///////////////////////////////////////////////////////////////////////////////////
    '//                 IniFile関連定数/変数宣言                                　      //
    '///////////////////////////////////////////////////////////////////////////////////
    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = ""

    ''' <summary>
    ''' These settings fields get no values in this module; within it, gintIni会社 keys every master
    ''' lookup, and gintIniSuperPassWord is the value that the settings screen's password must
    ''' match.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String        '接続先ＤＢ
    Public gstrIniCSV_READ_PATH As String 'CSV読込みフォルダー
    Public gstrIniCSV_READ_PATHLast As String 'CSV読込み最終
    Public gintIniCSV_READ_Last As Integer    '1:していする
    Public gstrIniCSV_WRITE_PATH As String 'CSV書込みフォルダー
    Public gstrIniCSV_WRITE_PATHLast As String 'CSV書込み最終
    Public gintIniCSV_WRITE_Last As Integer    '1:していする
    Public gstrIniEXCEL_PATH As String      'EXCEL標準出力
    Public gstrIniPDF_PATH As String        'PDF標準出力
    Public gstrIniLOG_PATH As String        'LOGフォルダー
    Public gstrIniLOG As String             'LOGフォルダー
    Public gintIni端末Level As Integer      'このＰＣのレベル
    Public gintIni担当Level As Integer      'このＰＣのレベル
    Public gintIniメンテMode As Integer     'メモMode
    Public gblnIni実行chk As Boolean        'メモMode
    Public gintIniSuperPassWord As Integer  'スーパーパスワード
    Public gintIniPrintNo As Integer        'このＰＣは何番か？
    Public gintIni検索 As Integer           '1:自動検索　2：実行 ボタンを押して検索
    Public gintIni処理店舗 As Integer           '1:一括処理　2：店舗指定 
    Public gstrIniプリンター As String           'デフォルトプリンター 
    Public gintIni週開始曜日 As Integer           '週開始曜日
    Public gintIni下代表示 As Integer           '下代表示
    Public gintIniTotalPage As Integer

    '///////////////////////////////////////////////////////////////////////////////////
    '//                                                                              //
    '///////////////////////////////////////////////////////////////////////////////////
    Public gstrPGMID As String = "SY0761"

    '/// テーブル関数
    Public mcnnMate As New OracleConnection
    '/// 共通クラス
    Public gobjCommDB As New clsCommDB.mclsCommDB

    '/// マスター共通クラス
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKyaku As New clsKMF.mclsKMF
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSNAME As New clsSNAME.mclsSNAME
    '/// 共通処理
    Public gobjPassWord As New mFrmPassWord '/// パスワード入力関連
    Public gobj日付管理 As New mCls日付管理


    Public gblnAutoRun As Boolean = False


    '//////////////////////////////////////////////////////////////////////////////////////////////////
    '/// 条件書き込み　↓  START
    '/// F5 印刷
    '/// F6 即印字
    '/// F7 PDF
    '/// F8 CSV
    '/// F実行 F12  実行
    '/// F担当 F13
    '/// F設定 F17

    Public gcolF表示 As Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = Color.FromArgb(0, 130, 255)

    Public gcolB表示 As Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = Color.FromArgb(190, 255, 255)

    '/// 条件書き込み　↑  END
    '//////////////////////////////////////////////////////////////////////////////////////////////////
    Public Const C_strFile_Name_Kyakurif As String = "KYAKURIF"
    Public Const C_strFile_Name_Bunurif As String = "BUNURIF"
    Public Const C_strFile_Name_Tanurif As String = "TANURIF"
    Public Const C_strFile_Name_Kokyakuf As String = "KOKYAKUF"
    Public Const C_strFile_Name_Shohinf As String = "SHOHINF"

    ''' <summary>
    ''' Values for FrmSyoring.mintSyoriKbn; for example 3 makes it run fncTanurif and put
    ''' C_STR_TANURIF in its caption.
    ''' </summary>
    Public Const C_INT_KYAKURIF = 1
    Public Const C_INT_BUNURIF = 2
    Public Const C_INT_TANURIF = 3
    Public Const C_INT_KOKYAKUF = 4
    Public Const C_INT_SHOHINF = 5

    Public Const C_STR_KYAKURIF = "顧客買上明細"
    Public Const C_STR_BUNURIF = "分類売上日別"
    Public Const C_STR_TANURIF = "単品売上日別"
    Public Const C_STR_KOKYAKUF = "顧客ﾏｽﾀﾒﾝﾃ"
    Public Const C_STR_SHOHINF = "商品ﾏｽﾀﾒﾝﾃ"

    Public gstrOutput_Folder As String
    Public gstrBack_Folder As String
    Public gintBack_Date As Integer
    Public gstrFtpAddr As String
    Public gstrFtpUser As String
    Public gstrFtpPass As String
    ''' <summary>
    ''' These forms are created once and reused on every call; gFrmSyoring is the progress dialog,
    ''' and gFrmプリント範囲 also serves the name lookups below.
    ''' </summary>
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrmモニター明細 As New Frmモニター明細.mFrmモニター明細
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gFrmSyoring As New FrmSyoring
    Public gobjJAN管理 As New mClsＪＡＮ管理
    ''' <summary>
    ''' Holds 31 header captions, mstrHeaderNm0 through mstrHeaderNm30.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Dim mstrHeaderNm0 As String '//
        Dim mstrHeaderNm1 As String '//
        Dim mstrHeaderNm2 As String '//
        Dim mstrHeaderNm3 As String '//
        Dim mstrHeaderNm4 As String '//
        Dim mstrHeaderNm5 As String '//
        Dim mstrHeaderNm6 As String '//
        Dim mstrHeaderNm7 As String '//
        Dim mstrHeaderNm8 As String '//
        Dim mstrHeaderNm9 As String '//
        Dim mstrHeaderNm10 As String '//
        Dim mstrHeaderNm11 As String '//
        Dim mstrHeaderNm12 As String '//
        Dim mstrHeaderNm13 As String '//
        Dim mstrHeaderNm14 As String '//
        Dim mstrHeaderNm15 As String '//
        Dim mstrHeaderNm16 As String '//
        Dim mstrHeaderNm17 As String '//
        Dim mstrHeaderNm18 As String '//
        Dim mstrHeaderNm19 As String '//
        Dim mstrHeaderNm20 As String '//
        Dim mstrHeaderNm21 As String '//
        Dim mstrHeaderNm22 As String '//
        Dim mstrHeaderNm23 As String '//
        Dim mstrHeaderNm24 As String '//
        Dim mstrHeaderNm25 As String '//
        Dim mstrHeaderNm26 As String '//
        Dim mstrHeaderNm27 As String '//
        Dim mstrHeaderNm28 As String '//
        Dim mstrHeaderNm29 As String '//
        Dim mstrHeaderNm30 As String '//

    End Structure
    ''' <summary>
    ''' Visual Basic array sizes are upper bounds, so gudtCommandData has 6 entries (0 to 5) and
    ''' gudt項目Data has 24 (0 to 23), enough for the item constants 1 to 23 below.
    ''' </summary>
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    ''' <summary>
    ''' The upper bounds 4, 2 and 3 cover the values of C_ヘッダー1 to 4, C_チェック1 to 2 and C_ラジオ1 to 3.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudt項目Data(23) As Frmプリント範囲.mFrmプリント範囲.項目

    '軽 商品データ　000
    Public gdtbKyakurif As New DataTable
    Public gdtbBunurif As New DataTable
    Public gdtbTanurif As New DataTable

    ''' <summary>
    ''' Item numbers that index gudt項目Data, in the way the lookup functions below use C_店舗, C_メーカー
    ''' and C_部門.
    ''' </summary>
    Public Const C_店舗 As Integer = 1
    Public Const C_年月 As Integer = 2
    Public Const C_日付 As Integer = 3
    Public Const C_大分 As Integer = 4
    Public Const C_分類 As Integer = 5
    Public Const C_部門 As Integer = 6
    Public Const C_仕入先 As Integer = 7
    Public Const C_メーカー As Integer = 8
    Public Const C_商品 As Integer = 9
    Public Const C_得意先 As Integer = 10
    Public Const C_担当者 As Integer = 11
    Public Const C_担当者変更 As Integer = 91
    Public Const C_クラス As Integer = 12
    Public Const C_委託 As Integer = 13
    Public Const C_レポート As Integer = 14
    Public Const C_レジ As Integer = 15
    Public Const C_品番 As Integer = 16
    Public Const C_カラー As Integer = 17
    Public Const C_サイズ As Integer = 18
    Public Const C_季節 As Integer = 19
    Public Const C_年月日 As Integer = 20
    Public Const C_年月日２ As Integer = 21
    Public Const C_年月日３ As Integer = 22
    Public Const C_年月日４ As Integer = 23

    ''' <summary>
    ''' Item n gets an F value of 2n-1 and a T value of 2n: C_商品 is 9, so C_商品F is 17 and C_商品T is
    ''' 18, and C_年月日４ (23) gives 45 and 46. C_担当者変更 has no such pair.
    ''' </summary>
    Public Const C_店舗F As Integer = 1
    Public Const C_年月F As Integer = 3
    Public Const C_日付F As Integer = 5
    Public Const C_大分F As Integer = 7
    Public Const C_分類F As Integer = 9
    Public Const C_部門F As Integer = 11
    Public Const C_仕入先F As Integer = 13
    Public Const C_メーカーF As Integer = 15
    Public Const C_商品F As Integer = 17
    Public Const C_得意先F As Integer = 19
    Public Const C_担当者F As Integer = 21
    Public Const C_クラスF As Integer = 23
    Public Const C_委託F As Integer = 25
    Public Const C_レポートF As Integer = 27
    Public Const C_レジF As Integer = 29
    Public Const C_品番F As Integer = 31
    Public Const C_カラーF As Integer = 33
    Public Const C_サイズF As Integer = 35
    Public Const C_季節F As Integer = 37
    Public Const C_年月日F As Integer = 39
    Public Const C_年月日２F As Integer = 41
    Public Const C_年月日３F As Integer = 43
    Public Const C_年月日４F As Integer = 45
    '軽 商品データ　000
    Public Const C_店舗T As Integer = 2
    Public Const C_年月T As Integer = 4
    Public Const C_日付T As Integer = 6
    Public Const C_大分T As Integer = 8
    Public Const C_分類T As Integer = 10
    Public Const C_部門T As Integer = 12
    Public Const C_仕入先T As Integer = 14
    Public Const C_メーカーT As Integer = 16
    Public Const C_商品T As Integer = 18
    Public Const C_得意先T As Integer = 20
    Public Const C_担当者T As Integer = 22
    Public Const C_クラスT As Integer = 24
    Public Const C_委託T As Integer = 26
    Public Const C_レポートT As Integer = 28
    Public Const C_レジT As Integer = 30
    Public Const C_品番T As Integer = 32
    Public Const C_カラーT As Integer = 34
    Public Const C_サイズT As Integer = 36
    Public Const C_季節T As Integer = 38
    Public Const C_年月日T As Integer = 40
    Public Const C_年月日２T As Integer = 42
    Public Const C_年月日３T As Integer = 44
    Public Const C_年月日４T As Integer = 46
    Public Const C_チェック1 As Integer = 1
    Public Const C_チェック2 As Integer = 2
    Public Const C_ラジオ1 As Integer = 1
    Public Const C_ラジオ2 As Integer = 2
    Public Const C_ラジオ3 As Integer = 3
    Public Const C_ヘッダー1 As Integer = 1
    Public Const C_ヘッダー2 As Integer = 2
    Public Const C_ヘッダー3 As Integer = 3
    Public Const C_ヘッダー4 As Integer = 4
    Public Const C_基本 As Integer = 0
    Public Const C_バラ As Integer = 1

    Public gHeaderTitle As String '//
    Public gintRbnFlag As Integer '//
    Public gstrPrinterNm As String
    Public gHandle As IntPtr
    Public gintPrintType As Integer

    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gintRbnFlag5 As Integer
    Public gintRbnFlag6 As Integer
    Public gintRbnFlag7 As Integer
    Public gintRbnFlag8 As Integer

    Public gblnChk1_1 As Boolean
    Public gblnChk1_2 As Boolean
    Public gblnChk1_3 As Boolean
    Public gblnChk1_4 As Boolean
    Public gblnChk1_5 As Boolean

    Public gblnChk1_6 As Boolean
    Public gblnChk1_7 As Boolean
    Public gblnChk1_8 As Boolean

    ''' <summary>
    ''' Footer key numbers; C_F終了, C_F中止 and C_F実行 have the same values (1, 3, 12) as the settings
    ''' screen's own F終了, F中止 and F実行.
    ''' </summary>
    Public Const C_F終了 As Integer = 1
    Public Const C_F中止 As Integer = 3
    Public Const C_F印刷 As Integer = 5
    Public Const C_F即印刷 As Integer = 6
    Public Const C_FＰＤＦ As Integer = 7
    Public Const C_FＣＳＶ As Integer = 8
    Public Const C_F実行 As Integer = 12
    Public Const C_F担当 As Integer = 13
    Public Const C_F設定 As Integer = 17

    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gstrAPL_PATH As String

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gstrSysADDR As String
    Public gstrSysNM As String
    Public gstrSysTel As String

    Public g日付管理 As New mCls日付管理

    ''' <summary>
    ''' Sets the print-range form's 店舗 item flag to 1 for the lookup and returns whatever the form's
    ''' own lookup gives.
    ''' </summary>
    Public Function FncTenpo_Nm_Get(ByVal intCd As Integer) As String

        Dim strRtn As String = ""

        With gFrmプリント範囲
            .gudt項目Data(C_店舗).mintFlag = 1
            strRtn = .fncTenpo_Nm_Get(intCd)     '//店舗名称取得

            ' Inside the With, .gudt項目Data is the form's array and the bare gudt項目Data is this
            ' module's, so the form ends up with the module's flag and not with the value it held
            ' before the call.
            .gudt項目Data(C_店舗).mintFlag = gudt項目Data(C_店舗).mintFlag
        End With

        Return strRtn

    End Function
    ''' <summary>
    ''' Calls psbClear on the shared store object, puts the company and store code into its first
    ''' record, and reads the kana name only when fnc店舗_get returns True; otherwise the result is an
    ''' empty string.
    ''' </summary>
    Public Function FncTenpo_kana_Get(ByVal intCd As Integer) As String

        Dim strRtn As String = ""

        With gobjTenpo
            .psbClear()
            .mudtTENPO(0).mintKAISYA = gintIni会社
            .mudtTENPO(0).mintCD = intCd
            If .fnc店舗_get = True Then
                strRtn = .mudtTENPO(0).mstrKANA
            End If
        End With

        Return strRtn

    End Function
    Public Function fncKMF_Nm_Get(ByVal lngCD As Long) As String

        Dim strRtn As String = ""

        ' Same pattern on the shared customer object: when the check fails the empty default is
        ' returned, so a missing customer and an empty name look alike to callers.
        With gobjKyaku
            .mintKaisya = gintIni会社
            .mlngCd = lngCD

            If .fncKmf_Check = True Then
                strRtn = .mstrKmf_Name
            End If

        End With

        Return strRtn

    End Function
    Public Function fncSyohn_Nm_Get(ByVal intTENPO As Integer, ByVal lngCD As Long) As String

        Dim strRtn As String = ""

        ' The store is part of the product key, together with the company and the code.
        With gobjSyohn
            .mintKaisya = gintIni会社
            .mintTenpo = intTENPO
            .mlngCd = lngCD

            If .fncSyohn_Check = True Then
                strRtn = .mstrSyohn_Name
            End If

        End With

        Return strRtn

    End Function
    Public Function fncMaker_Nm_Get(ByVal intCD As Integer) As String

        Dim strRtn As String = ""

        ' Same flag-set-and-restore pattern as FncTenpo_Nm_Get, applied to the メーカー item.
        With gFrmプリント範囲
            .gudt項目Data(C_メーカー).mintFlag = 1
            strRtn = .fncmaker_Nm_Get(intCD)
            .gudt項目Data(C_メーカー).mintFlag = gudt項目Data(C_メーカー).mintFlag
        End With


        Return strRtn

    End Function
    Public Function fncBumon_Nm_Get(ByVal intCD As Integer) As String

        Dim strRtn As String = ""


        ' Same pattern again, applied to the 部門 item.
        With gFrmプリント範囲
            .gudt項目Data(C_部門).mintFlag = 1
            strRtn = .fncBumon_Nm_Get(intCD)
            .gudt項目Data(C_部門).mintFlag = gudt項目Data(C_部門).mintFlag
        End With

        Return strRtn

    End Function
    ''' <summary>
    ''' Returns the department record's group number; intRtn is assigned only on a successful fetch,
    ''' so an unknown department yields the Integer default 0.
    ''' </summary>
    Public Function fncBunruiGet(ByVal intCD As Integer) As Integer

        Dim intRtn As Integer

        With gobjBumon

            Call .sub部門_Clear_All()

            .mudtBUMON(0).mintKAISYA = gintIni会社
            .mudtBUMON(0).mintCD = intCD

            If .fnc部門_get() = True Then
                intRtn = .mudtBUMON(0).mintGRUP
            End If
        End With


        Return intRtn

    End Function

#Region "バイトカット関数"
    ''' <summary>
    ''' Returns text cut to intBYTE Shift_JIS bytes; padding comes first, so shorter text is
    ''' returned filled out, for example "AB" with intBYTE 5 becomes "AB" followed by three spaces.
    ''' </summary>
    Public Function Fncバイトカット(ByVal strDATA As String, ByVal intBYTE As Integer) As String

        Dim myEncoding As System.Text.Encoding
        Dim intbytecnt As Integer       'バイト数  
        Dim myByte() As Byte            'バイト数取得
        Dim strRTN As String

        strRTN = ""

        ' Shift_JIS stores full-width Japanese characters in two bytes and half-width ones in one
        ' byte, so byte counts and character counts differ.
        myEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")        ' Shift-JIS コードページを取得し、コードページを取得します
        strDATA = strDATA & "                                                         "

        If strDATA = Nothing Then
            Return strRTN
        End If

        intbytecnt = myEncoding.GetByteCount(strDATA)         'バイト数カウント

        ' Only when the padded text already fits is it returned whole; otherwise it is cut at
        ' exactly intBYTE bytes.
        If intbytecnt <= intBYTE Then
            strRTN = strDATA
            Return strRTN
        End If

        myByte = myEncoding.GetBytes(strDATA)
        ' A cut can fall between the two bytes of a full-width character: in "AあB" with intBYTE 2,
        ' byte 2 is the first half of あ.
        strRTN = myEncoding.GetString(myByte, 0, intBYTE)

        ' When the decoded text ends in ・ it is decoded again from intBYTE-1 bytes, so in the
        ' "AあB" case such a result shrinks to "A".
        If strRTN.EndsWith("・") = True Then
            strRTN = myEncoding.GetString(myByte, 0, intBYTE - 1)
        End If

        Fncバイトカット = strRTN

    End Function
#End Region

End Module
