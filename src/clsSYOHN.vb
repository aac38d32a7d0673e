Imports Npgsql

Namespace clsSYOHN

    ''' <summary>
    ''' One product row: the product master's columns (named as the fields without their prefix)
    ''' and the import's own error and processing fields.
    ''' </summary>
    Public Structure typSYOHN
        ''' <summary>
        ''' Field names are also column names. fncColumns drops the first four characters and
        ''' lowercases the rest, so mintKAISYA becomes kaisya, mlngCD becomes cd and mstrNM becomes
        ''' nm. A new field needs a four-character prefix and a matching syohn column.
        ''' </summary>
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mlngCD As Long
        Public mlngSCD As Long
        Public mstrNM As String
        Public mstrKANA As String
        Public mstrKIKAKU As String
        Public mintBUMON As Integer
        Public mintMAKER As Integer
        Public mintCLASS As Integer
        Public mintREPOT As Integer
        Public mstrHINBAN As String
        Public mstrCOLOR As String
        Public mstrSSIZE As String
        Public mintURITAX As Integer
        Public mintSIRTAX As Integer
        Public mintITAK As Integer
        Public mintSETKUB As Integer
        Public mintNKUBN1 As Integer
        Public mintNKUBN2 As Integer
        Public mintPBAISU As Integer
        Public mintMIX As Integer
        Public mintTANABAN As Integer
        Public mlngTANTO As Long
        Public mintSYUKYU As Integer
        Public mdecDOSUU As Decimal
        Public mdecYOURYOU As Decimal
        Public mdecIRISUU As Decimal
        Public mintTANI As Integer
        Public mdecTEIKA As Decimal
        Public mdecIDKIN As Decimal
        Public mintSIIRE As Integer
        Public mdecUKINS As Decimal
        Public mdecUKIN As Decimal
        Public mdecDKINS As Decimal
        Public mdecDKIN As Decimal
        Public mdecTUKINS As Decimal
        Public mdecTUKIN As Decimal
        Public mdecTDKINS As Decimal
        Public mdecTDKIN As Decimal
        Public mintSIIRE1 As Integer
        Public mdecUKINS1 As Decimal
        Public mdecUKIN1 As Decimal
        Public mdecDKINS1 As Decimal
        Public mdecDKIN1 As Decimal
        Public mintSIIRE2 As Integer
        Public mdecUKINS2 As Decimal
        Public mdecUKIN2 As Decimal
        Public mdecDKINS2 As Decimal
        Public mdecDKIN2 As Decimal
        Public mdecKUKIN1 As Decimal
        Public mdecKUKIN2 As Decimal
        Public mdecKUKIN3 As Decimal
        Public mintUDATE As Integer
        Public mintSETDATE As Integer
        Public mintHENDATE As Integer
        Public mintDELDATE As Integer
        Public mintKOSDATE As Integer
        Public mintKOSTIME As Integer
        Public mintTNMTNO As Integer
        ''' <summary>
        ''' Through the naming rule this becomes pgmid, and mintTNMTNO becomes tnmtno. fnc商品_変更
        ''' always writes both.
        ''' </summary>
        Public mstrPGMID As String
        Public mintSSDATE As Integer
        Public mintESDATE As Integer
        Public mintCOLONO As Integer
        Public mintSIZENO As Integer
        Public mintKISETU As Integer
        Public mintGENKA As Integer
        Public mintPRES As Integer
        Public mintKIKAKCD1 As Integer
        Public mintKIKAKCD2 As Integer
        Public mintKIKAKCD3 As Integer
        Public mintKIKAKCD4 As Integer
        Public mintKIKAKCD5 As Integer
        Public mintKIKAKCD6 As Integer
        Public mintHINKUBN1 As Integer
        Public mintHINKUBN2 As Integer
        Public mdecZKOSU As Decimal
        Public mdecZDKEI As Decimal
        Public mdecZUKEI As Decimal
        Public mstrOPEN1 As String
        Public mintKINKYU As Integer
        '取込用
        Public mintERR As Integer
        Public mstrErr As String
        Public mintSyoriDate As Integer
        Public mintSyoriTime As Integer
    End Structure

    ''' <summary>
    ''' Product master: existence check, insert, update of the enabled items and the send table.
    ''' </summary>
    Public Class mclsSYOHN

        '定義の項目番号(2～74) → 商品マスターの列
        Private Shared ReadOnly mstrItemCol() As String = { _
            "", "", "tenpo", "cd", "scd", "nm", "kana", "kikaku", "bumon", "maker", "class", "repot", _
            "hinban", "color", "ssize", "uritax", "sirtax", "itak", "setkub", "nkubn1", "nkubn2", "pbaisu", _
            "mix", "tanaban", "tanto", "syukyu", "dosuu", "youryou", "irisuu", "tani", "teika", "idkin", _
            "siire", "ukins", "ukin", "dkins", "dkin", "tukins", "tukin", "tdkins", "tdkin", "siire1", _
            "ukins1", "ukin1", "dkins1", "dkin1", "siire2", "ukins2", "ukin2", "dkins2", "dkin2", "kukin1", _
            "kukin2", "kukin3", "udate", "ssdate", "esdate", "colono", "sizeno", "kisetu", "genka", "pres", _
            "kikakcd1", "kikakcd2", "kikakcd3", "kikakcd4", "kikakcd5", "kikakcd6", "hinkubn1", "hinkubn2", _
            "zkosu", "zdkei", "zukei", "open1", "kinkyu"}
        ''' <summary>
        ''' These names must match the structure's field names exactly. They are left out of both
        ''' the INSERT and the UPDATE.
        ''' </summary>
        Private Shared ReadOnly mstrImportOnly() As String = {"mintERR", "mstrErr", "mintSyoriDate", "mintSyoriTime"}

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Only the send-table command runs under this transaction. It must be begun on mcnnMate
        ''' before Fnc送信商品ファイル処理, which rolls it back on error.
        ''' </summary>
        Public mtrnOracle As NpgsqlTransaction
        ''' <summary>
        ''' This array is indexed like mstrItemCol: index i enables mstrItemCol(i) in the UPDATE.
        ''' For example, mbln有効(30) enables teika. The update reads indexes 4 to 74.
        ''' </summary>
        Public mbln有効(80) As Boolean
        ''' <summary>
        ''' mintKaisya, mintTenpo and mlngCd serve only fncSyohn_Check. Insert and update take their
        ''' keys from mudtSYOHN(0).
        ''' </summary>
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mudtSYOHN(0) As typSYOHN

        Public Sub sub商品_Clear_All()
            mudtSYOHN(0) = New typSYOHN
        End Sub

        '会社・店舗・コードの商品があるか
        Public Function fncSyohn_Check() As Boolean
            ' count(*) comes back as bigint, hence CLng. Any count above 0 means the product
            ' exists.
            Using cmd As New NpgsqlCommand("SELECT count(*) FROM syohn WHERE kaisya = @kaisya AND tenpo = @tenpo AND cd = @cd", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                cmd.Parameters.AddWithValue("tenpo", mintTenpo)
                cmd.Parameters.AddWithValue("cd", mlngCd)
                Return CLng(cmd.ExecuteScalar()) > 0
            End Using
        End Function

        '列名と値（フィールド名から接頭辞を除いたもの）
        Private Function fncColumns() As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)
            ' Every public field is read by reflection. String fields that are Nothing are
            ' replaced by "", so the column receives an empty string. Numeric fields are passed as
            ' their boxed values.
            For Each fld As Reflection.FieldInfo In GetType(typSYOHN).GetFields()
                If Array.IndexOf(mstrImportOnly, fld.Name) < 0 Then
                    ' For example, "mstrKANA" becomes the key "kana". Two fields that reduce to
                    ' the same name would make Add throw.
                    dic.Add(fld.Name.Substring(4).ToLower(), If(fld.GetValue(mudtSYOHN(0)), ""))
                End If
            Next
            Return dic
        End Function

        Public Function fnc商品_新規() As Boolean
            Dim dic As Dictionary(Of String, Object) = fncColumns()
            Dim strCols As String = String.Join(", ", dic.Keys)
            ' With keys kaisya, tenpo and cd, this builds "kaisya, tenpo, cd" and "@kaisya,
            ' @tenpo, @cd". Every non-import field is inserted, including fields left at 0.
            Dim strVals As String = "@" & String.Join(", @", dic.Keys)
            Return fncExecute("INSERT INTO syohn (" & strCols & ") VALUES (" & strVals & ")", dic)
        End Function

        '定義で有効な項目の列と端末・プログラムIDだけを変更する
        Public Function fnc商品_変更() As Boolean
            Dim dic As Dictionary(Of String, Object) = fncColumns()
            Dim lst As New List(Of String)
            Dim i As Integer
            ' The loop starts at 4, so tenpo (2) and cd (3) are never SET. They serve as keys in
            ' the WHERE clause.
            For i = 4 To mstrItemCol.Length - 1
                If mbln有効(i) Then lst.Add(mstrItemCol(i) & " = @" & mstrItemCol(i))
            Next
            ' These two columns are written on every update, whatever mbln有効 holds.
            lst.Add("tnmtno = @tnmtno")
            lst.Add("pgmid = @pgmid")
            Return fncExecute("UPDATE syohn SET " & String.Join(", ", lst) & _
                              " WHERE kaisya = @kaisya AND tenpo = @tenpo AND cd = @cd", dic)
        End Function

        Private Function fncExecute(ByVal strSQL As String, ByVal dic As Dictionary(Of String, Object)) As Boolean
            Try
                Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
                    For Each kv As KeyValuePair(Of String, Object) In dic
                        ' Only names that appear in the SQL are bound. For example, an update with
                        ' only teika enabled binds teika, tnmtno, pgmid, kaisya, tenpo and cd.
                        If strSQL.Contains("@" & kv.Key) Then cmd.Parameters.AddWithValue(kv.Key, kv.Value)
                    Next
                    ' This runs without mtrnOracle, unlike the send-table command.
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR_LOG(gstrPGMID, "商品マスター更新エラー", ex)
                Return False
            End Try
        End Function

        '送信商品ファイル  3:未送信分の削除  1:追加
        Public Function Fnc送信商品ファイル処理(ByVal intMode As Integer) As Boolean
            Dim strSQL As String
            ' Mode 3 deletes only rows still marked sent = 0. Every other mode inserts a new row
            ' with sent = 0.
            If intMode = 3 Then
                strSQL = "DELETE FROM syohn_send WHERE kaisya = @kaisya AND tenpo = @tenpo AND cd = @cd AND sent = 0"
            Else
                strSQL = "INSERT INTO syohn_send (kaisya, tenpo, cd, nm, bumon, uritax, ukin, ukins, send_date, send_time, sent) " & _
                         "VALUES (@kaisya, @tenpo, @cd, @nm, @bumon, @uritax, @ukin, @ukins, @send_date, @send_time, 0)"
            End If
            Try
                Using cmd As New NpgsqlCommand(strSQL, mcnnMate, mtrnOracle)
                    With mudtSYOHN(0)
                        ' Both modes bind all parameters from mudtSYOHN(0), although the DELETE
                        ' uses only kaisya, tenpo and cd.
                        cmd.Parameters.AddWithValue("kaisya", .mintKAISYA)
                        cmd.Parameters.AddWithValue("tenpo", .mintTENPO)
                        cmd.Parameters.AddWithValue("cd", .mlngCD)
                        cmd.Parameters.AddWithValue("nm", If(.mstrNM, ""))
                        cmd.Parameters.AddWithValue("bumon", .mintBUMON)
                        cmd.Parameters.AddWithValue("uritax", .mintURITAX)
                        cmd.Parameters.AddWithValue("ukin", .mdecUKIN)
                        cmd.Parameters.AddWithValue("ukins", .mdecUKINS)
                        ' The date and time come from the local clock, not from the DB time that
                        ' pfcGetSysdate reads. 09:30:05 becomes "093005" and then 93005.
                        cmd.Parameters.AddWithValue("send_date", CInt(Format(Now, "yyyyMMdd")))
                        cmd.Parameters.AddWithValue("send_time", CInt(Format(Now, "HHmmss")))
                    End With
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR_LOG(gstrPGMID, "送信商品ファイル更新エラー", ex)
                ' The rollback ends the transaction, so the caller must begin a new one before
                ' further work under mtrnOracle.
                mtrnOracle.Rollback()
                Return False
            End Try
        End Function

    End Class

End Namespace
