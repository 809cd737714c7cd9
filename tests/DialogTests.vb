' Jobs 9 to 11: export choice, input check, operator change and exit, settings screen.
<Collection("program")>
Public Class DialogTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test starts from reset data with the program
    ''' running.
    ''' </summary>
    Public Sub New()
        Host.ResetData()
        Host.StartProgram()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.EndProgram()
    End Sub

    <Fact>
    Public Sub Unticking_an_export_disables_its_result_box_and_F12_skips_it()
        ' chk1_2 governs the 分類 result box and the BUNURIF export, as the asserts below check.
        Ui(Sub() gFrmプリント範囲.chk1_2.Checked = False)
        Assert.False(Ui(Function() gFrmプリント範囲.txt分類From.Enabled OrElse gFrmプリント範囲.lbl分類.Enabled))
        Key(12)
        Assert.False(File.Exists(Path.Combine(OutDir, "BUNURIF.TXT")))
        Assert.True(File.Exists(Path.Combine(OutDir, "KYAKURIF.TXT")))
        Assert.True(File.Exists(Path.Combine(OutDir, "SHOHINF.TXT")))
    End Sub

    <Fact>
    Public Sub A_bad_date_sets_the_error_and_F12_shows_message_17_and_runs_nothing()
        Ui(Sub()
               ' Focus leaves the date box after the text is set, so its leave check runs and
               ' raises the error flag.
               gFrmプリント範囲.txt日付From.Focus()
               gFrmプリント範囲.txt日付From.Text = "2026/13/45"
               gFrmプリント範囲.txt店舗From.Focus()
           End Sub)
        Assert.True(Ui(Function() gFrmプリント範囲.mblnERR_On))
        Assert.NotEqual("", Ui(Function() gFrmプリント範囲.CntFP.lblMsg.Text))
        Key(12)
        ' While the flag is set, F12 replaces the panel message with message 17 and writes no
        ' file.
        Assert.Equal("入力エラーがあります。処理を実行できません。", Ui(Function() gFrmプリント範囲.CntFP.lblMsg.Text))
        Assert.Empty(Directory.GetFiles(OutDir))
        ' a store box with no number is a fault too; corrected boxes clear it
        Ui(Sub()
               ' The date is corrected first. Then the store To box gets text with no number and
               ' loses focus, which raises the flag again.
               gFrmプリント範囲.txt日付From.Text = "20261101"
               gFrmプリント範囲.txt店舗To.Focus()
               gFrmプリント範囲.txt店舗To.Text = "abc"
               gFrmプリント範囲.txt日付From.Focus()
           End Sub)
        Assert.True(Ui(Function() gFrmプリント範囲.mblnERR_On))
        ' A numeric store To value, followed by a focus change, clears the flag, and F12 then
        ' writes the exports.
        Ui(Sub()
               gFrmプリント範囲.txt店舗To.Text = "99999"
               gFrmプリント範囲.txt店舗To.Focus()
               gFrmプリント範囲.txt日付From.Focus()
           End Sub)
        Assert.False(Ui(Function() gFrmプリント範囲.mblnERR_On))
        Key(12)
        Assert.True(File.Exists(Path.Combine(OutDir, "KYAKURIF.TXT")))
    End Sub

    <Fact>
    Public Sub Shift_F1_changes_the_operator_and_F1_writes_it_back_for_the_next_start()
        ' Key 13 is Shift+F1, since keys 13 to 24 are the shifted ones on the panel.
        KeyLater(13)
        Dim frm = OpenForm(Of Frmプリント範囲.Frm担当者入力)()
        Ui(Sub()
               frm.txt担当者.Text = "123"
               frm.btnOK.PerformClick()
           End Sub)
        ' The operator code typed as 123 is shown zero-padded to five digits in header slot 8.
        WaitFor(Function() Ui(Function() gFrmプリント範囲.CntHP.lblHP(8).Text) = "00123")
        Host.EndProgram()
        ' Ending the program writes Xml初期設定 back through psb共通終了, so the settings file holds the
        ' new operator.
        Assert.Contains("<Xml担当者>00123</Xml担当者>", File.ReadAllText(IniFile))
        Host.StartProgram(False)
        Assert.Equal("00123", Ui(Function() gFrmプリント範囲.CntHP.lblHP(8).Text))
    End Sub

    <Fact>
    Public Sub Shift_F5_opens_the_settings_screen_behind_the_password_on_every_opening()
        ' a wrong number: the message, then the screen closes
        KeyLater(17)
        Password(1)
        Dim msg = OpenForm(Of Form)(Function(f) f.GetType.Name = "MessageBoxForm")
        ' The message text is read by reflection from a non-public field of the message box form.
        Assert.Contains("パスワードが違います", Ui(Function() msg.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(msg).ToString))
        Ui(Sub() msg.Close())
        ' A wrong password must leave no settings screen open.
        WaitFor(Function() Ui(Function() Not Application.OpenForms.OfType(Of FrmSY0761_設定).Any))
        ' the supervisor password of the settings opens it, with F1 終了, F3 中止 and F12 実行
        KeyLater(17)
        Password(7761)
        Dim frm = OpenForm(Of FrmSY0761_設定)()
        Ui(Sub()
               Assert.Equal({"F1" & vbCrLf & "終了", "F3" & vbCrLf & "中止", "F12" & vbCrLf & "実行"},
                            {frm.CntFP.btnF(1).Text, frm.CntFP.btnF(3).Text, frm.CntFP.btnF(12).Text})
               ' the three keys lie inside the screen, also when its font scales the key panel
               For Each n In {1, 3, 12}
                   ' Button bounds are relative to the key panel. Offsetting them by the panel's
                   ' location gives client coordinates of the screen for the containment check.
                   Dim r = frm.CntFP.btnF(n).Bounds
                   r.Offset(frm.CntFP.Location)
                   Assert.True(frm.ClientRectangle.Contains(r), "F" & n & " " & r.ToString & " outside " & frm.ClientRectangle.ToString)
               Next
               ' F1 through the panel closes the settings screen, and the main form must still be
               ' visible afterwards.
               frm.CntFP.cntFkey_Down_Chk(1)
           End Sub)
        WaitFor(Function() Ui(Function() Not Application.OpenForms.OfType(Of FrmSY0761_設定).Any))
        Assert.True(Ui(Function() gFrmプリント範囲.Visible))
    End Sub

    ''' <summary>
    ''' Fills the shared password dialog, which parses the text back to a number, and presses OK.
    ''' </summary>
    Private Sub Password(ByVal intPassWord As Integer)
        Dim frm = OpenForm(Of cls共通.mFrmPassWord)()
        Ui(Sub()
               frm.txtPassWord.Text = intPassWord.ToString
               frm.btnOK.PerformClick()
           End Sub)
    End Sub
End Class
