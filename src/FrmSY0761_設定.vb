''' <summary>
''' Settings screen for purchase data creation that builds the shared header and function-key footer
''' once it is shown, then asks for a password before it can be used. The Shown handler sets the
''' title and the F1, F3 and F12 buttons on the footer control, copies every key's enabled flag into
''' Fkey, draws the footer, and runs the password check last. Key presses F1 to F12 become key
''' numbers that are passed to the footer control, which raises its cntFkey_Down event back into
''' this form, where F1 closes it.
''' </summary>
Public Class FrmSY0761_設定

    ''' <summary>
    ''' Indexed by key number 1 to 24, since the Shown handler never fills slot 0; holds a copy of
    ''' the footer's enabled flags taken after the keys are configured.
    ''' </summary>
    Dim Fkey(24) As Boolean     'ファンクションキーに対応したＢＴＮのＥＮＡＢＬＥ退避

#Region "定数宣言"
    '/// Fｷｰ
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' Key numbers double as footer slot indexes and as the values the footer event passes back, so
    ''' F3 uses slot 3 and F12 uses slot 12.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const F実行 As Integer = 12

#End Region

#Region "FrmSY0761_設定_Shown   初期処理            "
    '***************************************************************************************
    '*  NAME         :  FrmSY0761_設定_Shown                                                  *
    '*  Function     :  初期処理                                                            *
    '*  Parameter    :  なし                                                                *
    '*  Returns      :  なし                                                                *
    '*  Comment      :  なし                                                                *
    '*  Update       :                                                                      *
    '***************************************************************************************
    Private Sub FrmSY0761_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim intCNT As Integer

        'フォーム初期処理(共通フォーム)
        Call CntHP.mcntHP_Init()             'ヘッダー初期処理
        Call CntFP.mcntFP_Init()             'フッター初期処理

        CntHP.mcntHP_NAME(0) = "仕入データ作成 設定"
        CntHP.mcntHP_Disp()

        'Fkey表示設定
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        'Fkey退避
        For intCNT = 1 To 24
            ' The copy is taken after all three keys are enabled, so Fkey(1), Fkey(3) and Fkey(12)
            ' hold True beside whatever the other slots held after initialisation.
            Fkey(intCNT) = CntFP.mcntFPintF_FUNC(intCNT)
        Next

        Call CntFP.cntsubFP_Disp(1)

        ' The password check runs last, after the header and footer are set up; a wrong password
        ' closes the form from inside this handler.
        Call sub処理開始()

    End Sub
#End Region

#Region "FrmSY0761_設定_KeyDown  ファンクションキー押下処理         "
    '***************************************************************************************
    '*  NAME         :  FrmSY0761_設定_KeyDown                                               *
    '*  Function     :  Fｷｰ押下処理                                                         *
    '*  Parameter    :  なし                                                                 *
    '*  Returns      :  なし                                                                 *
    '*  Comment      :  なし                                                                 *
    '*  Update       :                                                                       *
    '***************************************************************************************
    Private Sub FrmSY0761_設定_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Keys.F1 has code 112, so subtracting 111 gives the key number: F1 gives 1, F3 gives 3,
        ' F12 gives 12. Every other key, F13 and above included, is ignored here.
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            Call CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If

    End Sub
#End Region

#Region "CntFP_cntFkey_Down                 "
    '****************************************************************
    '*　関数名　：　CntFP_cntFkey_Down         　　　　　　         *
    '*  NAME         :                                              *
    '*　機能    ：　呼び出し元 functionキー処理                      *
    '*　戻り値  ：　なし                                             *
    '*　備考    ：　                                                 *
    '****************************************************************
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' e is the key number sent back by the footer control and is compared with the same
        ' constants used to build the footer.
        Select Case e
            Case F終了                                         'Ｆ１　終了ボタン
                Me.Close()                                              '終了

            Case F中止                                         'Ｆ３　中止ボタン

            Case F実行                                         'Ｆ12　実行ボタン

        End Select
    End Sub
#End Region

#Region "sub処理開始"
    '****************************************************************
    '*  処理概要     :   処理の開始                                 *
    '*  処理説明     :                                              *
    '*  備考         :   なし                                       *
    '****************************************************************
    Private Sub sub処理開始()

        'パスワード入力
        gobjPassWord.ShowDialog()

        ' mintPassWord is read after ShowDialog returns and is compared as an integer with the
        ' super password from the module settings; on a mismatch the user is told, the form
        ' closes, and Exit Sub stops any later start-up step.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
            Exit Sub
        End If

    End Sub
#End Region

End Class
