Imports System.IO
Imports Npgsql

Namespace clsCommDB

    ''' <summary>
    ''' The settings file (INI\初期設定.xml): every value is kept as a string.
    ''' </summary>
    Public Class cls初期設定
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
    End Class

    ''' <summary>
    ''' Common class: settings file, database connection, clock, log, messages and the CSV/PDF
    ''' save dialog and writer.
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>
        ''' The path is appended to mstrPATH, so mstrPATH must be set before pfc共通開始 or psb共通終了 is
        ''' called.
        ''' </summary>
        Private Const mcstr初期設定_File As String = "\INI\初期設定.xml"

        Public mstrPATH As String
        ''' <summary>
        ''' This starts as an empty instance, so every setting is Nothing until pfc共通開始 succeeds. A
        ''' successful read replaces the whole object rather than merging into it.
        ''' </summary>
        Public Xml初期設定 As New cls初期設定
        ''' <summary>
        ''' pfcDBOpen opens this connection. pfcGetSysdate, fncDataTable_Fill and FncGET_MSG all run
        ''' their commands on it and need it open.
        ''' </summary>
        Public mcnnMate As NpgsqlConnection
        ''' <summary>
        ''' The value is the DB date text 'YYYYMMDD' passed through CInt. mintSYSDATE_Time is built
        ''' the same way from 'HH24MISS', so a leading zero is lost: '093005' becomes 93005.
        ''' </summary>
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        ''' <summary>
        ''' This holds the last text that FncGET_MSG read. A failed lookup leaves the previous text
        ''' in place.
        ''' </summary>
        Public mstrMsg_1 As String = ""
        Public mintPrintSEQ_999 As Integer
        Public mbln起動終了No_Log As Boolean

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>
        ''' pfcCSV_Write_Main sets this value, and callers check it for 0 before they call
        ''' pfcCSV_Write_Item.
        ''' </summary>
        Public mintCSV_Write_Status As Integer

        ''' <summary>
        ''' Only the settings file is read and written with this encoding. CSV output uses
        ''' Encoding.Default.
        ''' </summary>
        Private mShift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' One serializer is built per instance and shared by the read and the write, so both use
        ''' the same XML element layout of cls初期設定.
        ''' </summary>
        Private mserializer As New System.Xml.Serialization.XmlSerializer(GetType(cls初期設定))

        '共通開始：初期設定ファイルの読込
        Public Function pfc共通開始(ByVal obj As Object) As Boolean
            ' Any failure returns False and leaves Xml初期設定 unchanged. This covers a missing file,
            ' unreadable text and XML that does not match cls初期設定.
            Try
                Using sr As New StreamReader(mstrPATH & mcstr初期設定_File, mShift_JIS)
                    Xml初期設定 = CType(mserializer.Deserialize(sr), cls初期設定)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '共通終了：初期設定ファイルの書込
        Public Sub psb共通終了()
            ' The whole file is overwritten (append False) with the current Xml初期設定, so values
            ' changed during the run are kept. There is no Try, so an IO error reaches the caller.
            Using sw As New StreamWriter(mstrPATH & mcstr初期設定_File, False, mShift_JIS)
                mserializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                ' Each call replaces the field with a new connection built from Xmlオラクル. A failure
                ' is logged through psbログ出力, which swallows its own errors, and the method then
                ' returns False.
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG(gstrPGMID, "データベースに接続できませんでした。", ex)
                Return False
            End Try
        End Function

        'データベースの現在日付／時間
        Public Sub pfcGetSysdate()
            ' Both values come from one statement, so date and time agree. to_char gives
            ' zero-padded strings, and CInt turns them into numbers.
            Using cmd As New NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
                Using dr As NpgsqlDataReader = cmd.ExecuteReader()
                    dr.Read()
                    mintSYSDATE = CInt(dr.GetString(0))
                    mintSYSDATE_Time = CInt(dr.GetString(1))
                End Using
            End Using
        End Sub

        '会社のマスター行をキー付きDataTableに読み込む（@kaisya が会社）
        Public Function fncDataTable_Fill(ByVal strSQL As String, ByVal dt As DataTable, ByVal intKaisya As Integer) As Boolean
            Try
                Using da As New NpgsqlDataAdapter(strSQL, mcnnMate)
                    ' The SQL passed in must reference @kaisya. intKaisya is bound to that name.
                    da.SelectCommand.Parameters.AddWithValue("kaisya", intKaisya)
                    ' Clearing first makes the table hold only this load's rows. If Fill then
                    ' fails, dt is left empty or partly filled.
                    dt.Clear()
                    da.Fill(dt)
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR_LOG(gstrPGMID, "マスター読込エラー", ex)
                Return False
            End Try
        End Function

        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Xml初期設定.XmlLOG_PATH
            Try
                If String.IsNullOrEmpty(strDir) Then strDir = mstrPATH & "\LOG"
                ' CreateDirectory does nothing when the folder already exists, so it runs on every
                ' write.
                Directory.CreateDirectory(strDir)
                ' There is one file per program ID and day, named <gstrPGMID>_yyyyMMdd.log. Each
                ' line reads "yyyy/MM/dd HH:mm:ss,<msg>". The empty Catch keeps logging errors
                ' away from callers.
                File.AppendAllText(strDir & "\" & gstrPGMID & "_" & Format(Now, "yyyyMMdd") & ".log", _
                                   Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strMsg & vbCrLf)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            ' The line takes the form ERR,<pgmid>,<msg>,<ex.Message>. When ex is Nothing, the last
            ' field is dropped.
            psbログ出力("ERR," & strPGMID & "," & strMsg & If(ex Is Nothing, "", "," & ex.Message))
        End Sub

        'メッセージマスターから intFrom 番のメッセージを mstrMsg_1 に取得する
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            Try
                Using cmd As New NpgsqlCommand("SELECT msg FROM qm_message WHERE no = @no", mcnnMate)
                    cmd.Parameters.AddWithValue("no", intFrom)
                    Dim objMsg As Object = cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row matches and DBNull when msg is null.
                    ' Both cases return False and leave mstrMsg_1 as it was.
                    If objMsg Is Nothing OrElse IsDBNull(objMsg) Then Return False
                    mstrMsg_1 = CStr(objMsg)
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        '保存ファイル名の指定 0:OK 1:ファイル使用中 2:フォルダ無し 9:キャンセル
        Public Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                ' The dialog does not ask about overwriting. An existing file is instead judged
                ' below by whether it can be opened exclusively.
                dlg.OverwritePrompt = False
                ' Cancel sets 9 and leaves mstrCSV_Write_File_Name and mstrCSV_Write_Path
                ' unchanged.
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 9
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' The chosen folder is stored back into mstrCSV_Write_Path, so the next dialog opens
            ' there.
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            If Not Directory.Exists(mstrCSV_Write_Path) Then
                mintCSV_Write_Status = 2
            ElseIf File.Exists(mstrCSV_Write_File_Name) AndAlso Not fncFile_Writable(mstrCSV_Write_File_Name) Then
                mintCSV_Write_Status = 1
            Else
                mintCSV_Write_Status = 0
            End If
        End Sub

        Private Function fncFile_Writable(ByVal strFile As String) As Boolean
            Try
                ' The file is opened exclusively and closed at once, so its content is never
                ' changed.
                File.Open(strFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'False:新規作成(文字列のまま)  True:追加(文字列＋改行)
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                If blnAppend Then
                    ' AppendAllText creates the file if it is missing. A typical sequence is one
                    ' call with False, which replaces any old file, followed by calls with True
                    ' for each further line.
                    File.AppendAllText(mstrCSV_Write_File_Name, strText & vbCrLf, System.Text.Encoding.Default)
                Else
                    File.WriteAllText(mstrCSV_Write_File_Name, strText, System.Text.Encoding.Default)
                End If
                Return True
            Catch ex As Exception
                ' The error is logged under the caller's strPGMID rather than gstrPGMID.
                psbログ出力ERR_LOG(strPGMID, "ファイル書込エラー", ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
