' Test helpers: the program started as mFrmSY0761.Main starts it, on a UI thread of its own; the
' stand-in database; the FTP peer (Debian's pyftpdlib).
Imports System.Threading
Imports MySqlConnector

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of FtpPeer)
End Class

''' <summary>An FTP server on 127.0.0.1 with a user and write rights, for the whole run.</summary>
Public Class FtpPeer
    Implements IDisposable
    Friend Const Port As Integer = 2161
    Private mProcess As Process

    Public Sub New()
        Start()
    End Sub

    Friend Sub Start()
        Directory.CreateDirectory(Host.FtpDir)
        mProcess = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            $"-m pyftpdlib -i 127.0.0.1 -p {Port} -u sy -P pw -w -d {Host.FtpDir}") With {.UseShellExecute = False, .RedirectStandardError = True})
        Host.WaitFor(Function()
                         Try
                             Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                                 Return True
                             End Using
                         Catch ex As Exception
                             Return False
                         End Try
                     End Function)
    End Sub

    Friend Sub [Stop]()
        mProcess.Kill()
        mProcess.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mProcess.HasExited Then [Stop]()
    End Sub
End Class

Friend Module Host
    Friend ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "sy0761-tests")
    Friend ReadOnly OutDir As String = Path.Combine(Work, "out")
    Friend ReadOnly BackDir As String = Path.Combine(Work, "back")
    Friend ReadOnly FtpDir As String = Path.Combine(Work, "ftp")
    Friend ReadOnly IniFile As String = Path.Combine(AppDir, "INI", "初期設定.xml")
    Private ReadOnly mIniFirst As String = File.ReadAllText(IniFile)
    Private mThread As Thread

    ''' <summary>Fresh folders and data: SNAME 999/230, 231 (retention days) and 239 (the FTP peer).</summary>
    Friend Sub ResetData(Optional ByVal intRetention As Integer = 0)
        For Each d In {OutDir, BackDir, FtpDir}
            If Directory.Exists(d) Then Directory.Delete(d, True)
            Directory.CreateDirectory(d)
        Next
        For Each t In {"KMF", "SYOHN", "URTZT", "URMZT", "TENPO", "BUMON", "MAKER", "SYSTM", "SNAME"}
            Exec("DELETE FROM " & t)
        Next
        Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, NM2, VALUE1) VALUES (1, 999, 230, @p0, 0), (1, 999, 231, @p1, @p2), (1, 999, 239, @p3, 0)",
             OutDir, BackDir, intRetention, $"""sy""：""pw""：""ftp://127.0.0.1:{FtpPeer.Port}/""")
    End Sub

    Friend Sub Exec(ByVal strSQL As String, ParamArray values() As Object)
        Query(strSQL, values)
    End Sub

    Friend Function Query(ByVal strSQL As String, ParamArray values() As Object) As DataTable
        Using cnn As New System.Data.OracleClient.OracleConnection(ConnectionString), cmd = cnn.CreateCommand()
            cnn.Open()
            cmd.CommandText = strSQL
            For i = 0 To values.Length - 1
                cmd.Parameters.Add(New MySqlParameter("@p" & i, values(i)))
            Next
            Dim dtb As New DataTable
            Using rdr = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
            Return dtb
        End Using
    End Function

    ''' <summary>SQL as the database's root (socket authentication), e.g. server-wide settings.</summary>
    Friend Sub AdminSql(ByVal strSQL As String)
        Dim sock = Path.Combine(If(Environment.GetEnvironmentVariable("SY0761_DB_DIR"), "/tmp/sy0761-mariadb"), "mysqld.sock")
        Using p = Process.Start(New ProcessStartInfo("mariadb", $"--socket={sock} -uroot -e ""{strSQL}""") With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>Runs SY0761.exe as its own process with the first settings file; returns its exit code.</summary>
    Friend Function RunProcess(ByVal strArgs As String) As Integer
        File.WriteAllText(IniFile, mIniFirst)
        Dim psi As New ProcessStartInfo("mono", "SY0761.exe " & strArgs) With {.UseShellExecute = False, .WorkingDirectory = AppDir}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(120000), "the program did not end by itself")
            Return p.ExitCode
        End Using
    End Function

    Private ReadOnly Property ConnectionString As String
        Get
            Return Xml.Linq.XDocument.Load(IniFile).Root.Element("Xmlオラクル").Value
        End Get
    End Property

    ''' <summary>
    ''' Starts the program as a new process would (fresh module state, the first settings file) and
    ''' returns once the range dialog is shown and its start handlers have run.
    ''' </summary>
    Friend Sub StartProgram(Optional ByVal blnFirstIni As Boolean = True)
        If blnFirstIni Then File.WriteAllText(IniFile, mIniFirst)
        mThread = New Thread(Sub()
                                 gobjCommDB = New clsCommDB.mclsCommDB
                                 gobjTenpo = New clsTENPO.mclsTENPO
                                 gobjSystm = New clsSYSTM.mclsSYSTM
                                 gobjBumon = New clsBUMON.mclsBUMON
                                 gobjSyohn = New clsSYOHN.mclsSYOHN
                                 gobjKyaku = New clsKMF.mclsKMF
                                 gobjMaker = New clsMAKER.mclsMAKER
                                 gobjSNAME = New clsSNAME.mclsSNAME
                                 gobjPassWord = New cls共通.mFrmPassWord
                                 gFrmMs_Get = New frmMASTER_GET.mfrmMASTER_GET
                                 gFrmモニター明細 = New Frmモニター明細.mFrmモニター明細
                                 gFrm集計明細 = New Frm集計明細.mFrm集計明細
                                 gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
                                 gFrmSyoring = New FrmSyoring
                                 gdtbKyakurif = New DataTable
                                 gdtbBunurif = New DataTable
                                 gdtbTanurif = New DataTable
                                 mcnnMate = New System.Data.OracleClient.OracleConnection
                                 gblnAutoRun = False
                                 mFrmSY0761.Main()
                             End Sub)
        mThread.SetApartmentState(ApartmentState.STA)
        mThread.IsBackground = True
        mThread.Start()
        WaitFor(Function() gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.IsHandleCreated AndAlso Ui(Function() gFrmプリント範囲.txt大分類From.ReadOnly))
        Ui(Function() True)
    End Sub

    ''' <summary>F1 on the dialog, then waits for the program to end.</summary>
    Friend Sub EndProgram()
        If mThread Is Nothing OrElse Not mThread.IsAlive Then Return
        Dim frm = gFrmプリント範囲
        frm.BeginInvoke(New MethodInvoker(Sub() frm.CntFP.cntFkey_Down_Chk(1)))
        Assert.True(mThread.Join(20000), "the program did not end")
    End Sub

    ''' <summary>Runs f on the program's UI thread.</summary>
    Friend Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Return CType(gFrmプリント範囲.Invoke(f), T)
    End Function

    Friend Sub Ui(ByVal a As Action)
        gFrmプリント範囲.Invoke(a)
    End Sub

    ''' <summary>Presses key n of the dialog's panel (13..24 are Shift+F1..F12) and waits for its work.</summary>
    Friend Sub Key(ByVal n As Integer)
        Dim ar = gFrmプリント範囲.BeginInvoke(New MethodInvoker(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(n)))
        Assert.True(ar.AsyncWaitHandle.WaitOne(60000), "key " & n & " did not finish")
        gFrmプリント範囲.EndInvoke(ar)
    End Sub

    ''' <summary>The open form of type T once it shows (a modal opened by a key pressed with KeyLater).</summary>
    Friend Function OpenForm(Of T As Form)(Optional ByVal fits As Func(Of T, Boolean) = Nothing) As T
        Dim frm As T = Nothing
        WaitFor(Function()
                    frm = Ui(Function() Application.OpenForms.OfType(Of T).ToArray.FirstOrDefault(Function(f) f.Visible AndAlso (fits Is Nothing OrElse fits(f))))
                    Return frm IsNot Nothing
                End Function)
        Return frm
    End Function

    ''' <summary>Presses key n without waiting, for keys that open a modal dialog.</summary>
    Friend Sub KeyLater(ByVal n As Integer)
        gFrmプリント範囲.BeginInvoke(New MethodInvoker(Sub() gFrmプリント範囲.CntFP.cntFkey_Down_Chk(n)))
    End Sub

    Friend Sub WaitFor(ByVal f As Func(Of Boolean), Optional ByVal intSeconds As Integer = 20)
        Dim limit = Now.AddSeconds(intSeconds)
        Do Until f()
            If Now > limit Then Throw New TimeoutException("condition not reached")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Today's log lines of the program (none before its first line).</summary>
    Friend Function LogLines() As String()
        Dim strLog = Path.Combine(AppDir, "LOG", Format(Now, "yyyyMMdd") & ".LOG")
        Return If(File.Exists(strLog), File.ReadAllLines(strLog), {})
    End Function

    ''' <summary>The lines of an export file in the output folder.</summary>
    Friend Function Lines(ByVal strName As String) As String()
        Return File.ReadAllLines(Path.Combine(OutDir, strName & ".TXT"))
    End Function
End Module
