' Jobs 7 and 8: backup, FTP upload with APPE, pruning, and the automatic run `SY0761.exe 1`.
<Collection("program")>
Public Class DeliveryTests
    Implements IDisposable

    ''' <summary>
    ''' Injected by xUnit from a fixture. The failure test stops it and restarts it, so later tests
    ''' still find it running.
    ''' </summary>
    Private ReadOnly mFtp As FtpPeer

    Public Sub New(ByVal ftp As FtpPeer)
        mFtp = ftp
    End Sub

    ''' <summary>
    ''' Runs after each test. It ends the program and empties the global init_connect that the
    ''' automatic-run test sets, so later connections read the real clock again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Host.EndProgram()
        AdminSql("SET GLOBAL init_connect = ''")
    End Sub

    <Fact>
    Public Sub Automatic_run_exports_the_day_before_backs_up_the_last_files_appends_by_FTP_and_ends()
        Host.ResetData()
        ' the database clock on the first of a month: the day before is the last of the month before
        AdminSql("SET GLOBAL init_connect = 'SET timestamp = UNIX_TIMESTAMP(''2026-12-01 09:00:00'')'")
        ' One slip on the day before the fixed clock and one on the clock's own day, so the export
        ' must take only the first.
        Exec("INSERT INTO URTZT (KAISYA, S_DATE, TENPO, REGNO, DENP, DKUBN, KUBN, DATA1, DATA2, DATA3) VALUES " &
             "(1, 20261130, 1, 1, 1, 0, 1, 1, 1, 100), (1, 20261201, 1, 1, 2, 0, 1, 1, 1, 200)")
        Exec("INSERT INTO URMZT (KAISYA, S_DATE, TENPO, REGNO, DENP, GYO, JAN, BUMON, KOSU, URKEI) VALUES " &
             "(1, 20261130, 1, 1, 1, 1, 1234568, 12, 1, 100), (1, 20261201, 1, 1, 2, 1, 1234568, 12, 1, 200)")
        ' Taken before the runs, so that only the log lines these runs add are checked at the end.
        Dim intLines = LogLines().Length
        ' Argument 1 selects the automatic run, which must end with exit code 0.
        Assert.Equal(0, RunProcess("1"))
        Dim first = Lines("KYAKURIF")
        Assert.Equal(2, first.Length)
        ' The byte-order mark U+FEFF is stripped from the first line before its date is checked.
        Assert.All(first, Sub(l) Assert.StartsWith("2026-11-30,", l.TrimStart(ChrW(&HFEFF))))
        Assert.Equal(File.ReadAllBytes(Path.Combine(OutDir, "KYAKURIF.TXT")), File.ReadAllBytes(Path.Combine(FtpDir, "KYAKURIF.TXT")))

        ' On the second run the first run's files go to the backup folder with a 14-digit stamp.
        ' The upload appends, so the FTP copy holds the first lines twice.
        Assert.Equal(0, RunProcess("1"))
        For Each strName In {"KYAKURIF", "BUNURIF", "TANURIF", "KOKYAKUF", "SHOHINF"}
            Dim back = Directory.GetFiles(BackDir, strName & "_*.TXT").Single
            Assert.Matches(strName & "_\d{14}\.TXT$", back)
            Assert.Equal(File.ReadAllBytes(back), File.ReadAllBytes(Path.Combine(OutDir, strName & ".TXT")))
        Next
        Assert.Equal(first.Concat(first), File.ReadAllLines(Path.Combine(FtpDir, "KYAKURIF.TXT")))
        Dim log = String.Join(vbLf, LogLines().Skip(intLines))
        Assert.Contains("自動実行モードで起動しました。", log)
        Assert.Contains("顧客買上明細処理成功：2件", log)
        Assert.Contains("商品ﾏｽﾀﾒﾝﾃ処理成功：0件", log)
    End Sub

    <Fact>
    Public Sub Without_the_FTP_peer_the_result_boxes_show_the_failure_the_files_stay_and_the_log_holds_it()
        Host.ResetData()
        Host.StartProgram()
        Dim intLines = LogLines().Length
        ' The peer is stopped only around F12 and restarted in Finally, so an exception cannot
        ' leave it down for later tests.
        mFtp.Stop()
        Try
            Key(12)
        Finally
            mFtp.Start()
        End Try
        Assert.Equal(Enumerable.Repeat("FTP送信失敗", 5), Ui(Function() {gFrmプリント範囲.txt大分類From.Text, gFrmプリント範囲.txt分類From.Text,
            gFrmプリント範囲.txt部門From.Text, gFrmプリント範囲.txt仕入先From.Text, gFrmプリント範囲.txtメーカーFrom.Text}))
        ' The five export files stay in the output folder after the failed upload.
        Assert.Equal(5, Directory.GetFiles(OutDir).Length)
        ' Exactly five of the new log lines lack 処理成功, one per failed export.
        Assert.Equal(5, LogLines().Skip(intLines).Count(Function(l) Not l.Contains("処理成功")))
    End Sub

    <Fact>
    Public Sub Backups_older_than_the_retention_days_are_pruned_and_retention_0_keeps_them()
        ' With retention 7 the backup from eight days back is pruned and the one from seven days
        ' back is kept. With 0 both are kept.
        For Each intRetention In {7, 0}
            Host.ResetData(intRetention)
            Dim strOlder = Path.Combine(BackDir, $"KYAKURIF_{Now.AddDays(-8):yyyyMMdd}120000.TXT")
            Dim strKept = Path.Combine(BackDir, $"KYAKURIF_{Now.AddDays(-7):yyyyMMdd}120000.TXT")
            File.WriteAllText(strOlder, "")
            File.WriteAllText(strKept, "")
            Host.StartProgram()
            Key(12)
            Host.EndProgram()
            Assert.Equal(intRetention = 0, File.Exists(strOlder))
            Assert.True(File.Exists(strKept))
        Next
    End Sub
End Class
