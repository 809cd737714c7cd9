' Stand-in for the maker's common database class (clsCommDB): the common settings file
' INI\初期設定.xml, the database connection, the database clock, the message table and the log.
Imports System.IO
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>The common settings, one element per field in INI\初期設定.xml.</summary>
    Public Structure Xml初期設定Data
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    Public Class mclsCommDB

        Public mstrPATH As String
        Public Xml初期設定 As Xml初期設定Data
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""

        Private ReadOnly mSerializer As New XmlSerializer(GetType(Xml初期設定Data))

        Private ReadOnly Property 初期設定File As String
            Get
                Return Path.Combine(Path.Combine(mstrPATH, "INI"), "初期設定.xml")
            End Get
        End Property

        ''' <summary>Reads the common settings; False when the file is missing or unreadable.</summary>
        Public Function pfc共通開始(ByVal objOwner As Object) As Boolean
            Try
                Using stm As New StreamReader(初期設定File)
                    Xml初期設定 = CType(mSerializer.Deserialize(stm), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Opens mcnnMate with the connection string of Xmlオラクル.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>Date (yyyyMMdd) and time (HHmmss) from the database clock.</summary>
        Public Sub pfcGetSysdate()
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT DATE_FORMAT(NOW(), '%Y%m%d') AS D, DATE_FORMAT(NOW(), '%H%i%s') AS T")
            mintSYSDATE = CInt(row("D"))
            mintSYSDATE_Time = CInt(row("T"))
        End Sub

        ''' <summary>Puts message intFrom of the MSG table into mstrMsg_1; False when it is absent.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Dim row = DbRun.FirstRow(mcnnMate, "SELECT MSG FROM MSG WHERE NO BETWEEN @p0 AND @p1 ORDER BY NO", intFrom, intTo)
            If row Is Nothing Then Return False
            mstrMsg_1 = DbRun.Str(row, "MSG")
            Return True
        End Function

        ''' <summary>Appends a dated line to the day's log file in XmlLOG_PATH.</summary>
        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strFolder = Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH & "")
            Directory.CreateDirectory(strFolder)
            File.AppendAllText(Path.Combine(strFolder, Format(Now, "yyyyMMdd") & ".LOG"), _
                               Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbCrLf)
        End Sub

        ''' <summary>Writes Xml初期設定 back to the settings file.</summary>
        Public Sub psb共通終了()
            Using stm As New StreamWriter(初期設定File, False)
                mSerializer.Serialize(stm, Xml初期設定)
            End Using
        End Sub

    End Class

End Namespace
