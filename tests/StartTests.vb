' Job 1: the start to the range dialog, and the screen definition file.
<Collection("program")>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly mDefFile As String = Path.Combine(AppDir, "INI", "SY0761_春華堂夜間書出.xml")

    Public Sub New()
        Host.ResetData()
        File.Delete(mDefFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.EndProgram()
        File.Delete(mDefFile)
    End Sub

    <Fact>
    Public Sub First_start_writes_the_definition_file_and_shows_the_range_dialog()
        Host.StartProgram()
        Assert.True(File.Exists(mDefFile))
        Dim today = Query("SELECT DATE_FORMAT(NOW(), '%Y/%m/%d') AS D").Rows(0)("D").ToString
        Ui(Sub()
               With gFrmプリント範囲
                   Assert.Equal("SY0761売上マスタＣＳＶ作成", .Text)
                   Assert.Equal({"売上マスタＣＳＶ作成", "NNS_MATE", "1", "1", "00001"},
                                {.CntHP.lblHP(0).Text, .CntHP.lblHP(1).Text, .CntHP.lblHP(4).Text, .CntHP.lblHP(6).Text, .CntHP.lblHP(8).Text})
                   Assert.Equal({today, today, "0", "99999"}, {.txt日付From.Text, .txt日付To.Text, .txt店舗From.Text, .txt店舗To.Text})
                   Assert.True({ .chk1_1, .chk1_2, .chk1_3, .chk1_4, .chk1_5}.All(Function(c) c.Visible AndAlso c.Checked))
                   ' 処理店舗 99999 with the store item shown: the store box takes the focus
                   Assert.Same(.txt店舗From, .ActiveControl)
               End With
           End Sub)
    End Sub

    <Fact>
    Public Sub Later_starts_read_the_definition_file_and_a_fixed_store_puts_the_focus_on_the_date()
        Host.StartProgram()
        Host.EndProgram()
        Dim sjis = Text.Encoding.GetEncoding("Shift_JIS")
        File.WriteAllText(mDefFile, File.ReadAllText(mDefFile, sjis).Replace("売上マスタＣＳＶ作成", "売上ＣＳＶ"), sjis)
        File.WriteAllText(IniFile, File.ReadAllText(IniFile).Replace("<Xml処理店舗>99999<", "<Xml処理店舗>1<"))
        Host.StartProgram(False)
        Assert.Equal("SY0761売上ＣＳＶ", Ui(Function() gFrmプリント範囲.Text))
        Assert.Same(gFrmプリント範囲.txt日付From, Ui(Function() gFrmプリント範囲.ActiveControl))
    End Sub
End Class
