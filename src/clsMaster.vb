Imports Npgsql

Namespace clsCommDB

    ''' <summary>
    ''' What every master class shares: the connection, the common class, the company and the fill
    ''' of the keyed DataTable with the company's rows.
    ''' </summary>
    Public Class mclsMaster
        ''' <summary>
        ''' The constructor stores only the SQL. The caller must set mcnnMate, which fncRow_Get
        ''' uses, and mobjcommDB, which the keyed fill uses, before either is called.
        ''' </summary>
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As mclsCommDB
        Public mintKAISYA As Integer

        Private mstrSQL As String

        Public Sub New(Optional ByVal strSQL As String = Nothing)
            mstrSQL = strSQL
        End Sub

        Public Function fncSQL_DataTable_Index_Get(ByVal dt As DataTable) As Boolean
            ' The call delegates to fncDataTable_Fill, so the Clear-then-Fill, the error logging
            ' and the False result all come from there.
            Return mobjcommDB.fncDataTable_Fill(mstrSQL, dt, mintKAISYA)
        End Function

        '１行を読む（パラメータは名前と値の組）
        Protected Function fncRow_Get(ByVal strSQL As String, ByVal ParamArray objParam() As Object) As DataRow
            ' The arguments alternate between name and value. For example, ("kaisya", 1, "cd", 5)
            ' binds @kaisya=1 and @cd=5, so the count must be even.
            Dim dt As New DataTable
            Using da As New NpgsqlDataAdapter(strSQL, mcnnMate)
                For i As Integer = 0 To objParam.Length - 1 Step 2
                    da.SelectCommand.Parameters.AddWithValue(CStr(objParam(i)), objParam(i + 1))
                Next
                ' There is no Try here, so a DB error reaches the caller of the lookup method.
                da.Fill(dt)
            End Using
            ' Only the first row is returned, and any further rows are ignored. Zero rows give
            ' Nothing.
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function
    End Class

End Namespace

Namespace clsTENPO
    Public Class mclsTENPO
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            ' The aliases are quoted so the DataTable columns keep the uppercase names "CD" and
            ' "NAME". Unquoted, PostgreSQL would fold them to lowercase.
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM tenpo_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsMAKER
    Public Class mclsMAKER
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM maker_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsCLASS
    Public Class mclsCLASS
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM class_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsSIIRE
    Public Class mclsSIIRE
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM siire_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsHINBAN
    Public Class mclsHINBAN
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            ' Unlike the other masters, this list has no cd column. Its rows are identified by
            ' MAKER and HINBAN.
            MyBase.New("SELECT maker AS ""MAKER"", hinban AS ""HINBAN"" FROM hinban_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Inherits clsCommDB.mclsMaster
        Public Sub New()
            ' The quoted aliases give the mixed-case column names "Main" and "Sub" in the
            ' DataTable.
            MyBase.New("SELECT main AS ""Main"", sub AS ""Sub"", name AS ""NAME"" FROM sname_mst WHERE kaisya = @kaisya")
        End Sub
    End Class
End Namespace

Namespace clsBUMON
    Public Structure typBUMON
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintTAXNO As Integer
        Public mintURITAX As Integer
    End Structure

    Public Class mclsBUMON
        Inherits clsCommDB.mclsMaster

        ''' <summary>
        ''' This is a one-element array, and element (0) is the working record that fnc部門_get both
        ''' reads and fills.
        ''' </summary>
        Public mudtBUMON(0) As typBUMON

        Public Sub New()
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM bumon_mst WHERE kaisya = @kaisya")
        End Sub

        Public Sub sub部門_Clear_All()
            ' This resets every field, including the company and code keys, to 0.
            mudtBUMON(0) = New typBUMON
        End Sub

        'mudtBUMON(0) の会社・部門を読む
        Public Function fnc部門_get() As Boolean
            ' The caller must set mudtBUMON(0).mintKAISYA and mintCD first. The inherited
            ' mintKAISYA is not used here.
            Dim row As DataRow = fncRow_Get("SELECT taxno, uritax FROM bumon_mst WHERE kaisya = @kaisya AND cd = @cd", _
                                            "kaisya", mudtBUMON(0).mintKAISYA, "cd", mudtBUMON(0).mintCD)
            If row Is Nothing Then Return False
            ' Each column must convert to Integer. On a miss, TAXNO and URITAX keep their previous
            ' values.
            mudtBUMON(0).mintTAXNO = CInt(row("taxno"))
            mudtBUMON(0).mintURITAX = CInt(row("uritax"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsTANTO
    Public Class mclsTANTO
        Inherits clsCommDB.mclsMaster

        ''' <summary>
        ''' mlngCD and the inherited mintKAISYA are the inputs. The name, password and level are
        ''' outputs, overwritten only when a row is found.
        ''' </summary>
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintPassWord As Integer
        Public mintLevel As Integer

        Public Sub New()
            MyBase.New("SELECT cd AS ""CD"", name AS ""NAME"" FROM tanto_mst WHERE kaisya = @kaisya")
        End Sub

        Public Function fncTANTO_Check() As Boolean
            Dim row As DataRow = fncRow_Get("SELECT name, password, level FROM tanto_mst WHERE kaisya = @kaisya AND cd = @cd", _
                                            "kaisya", mintKAISYA, "cd", mlngCD)
            If row Is Nothing Then Return False
            mstrTANTO_Name = CStr(row("name"))
            mintPassWord = CInt(row("password"))
            mintLevel = CInt(row("level"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Structure typSYSTM
        Public mintKAISYA As Integer
        Public mintHASU As Integer
    End Structure

    Public Class mclsSYSTM
        Inherits clsCommDB.mclsMaster

        ''' <summary>
        ''' Element (0) is the working record. Its mintKAISYA must be set before fncシステム_get.
        ''' </summary>
        Public mudtSYSTM(0) As typSYSTM

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New typSYSTM
        End Sub

        Public Function fncシステム_get() As Boolean
            ' Only the company filters this query, and only the first row's hasu is used.
            Dim row As DataRow = fncRow_Get("SELECT hasu FROM system_mst WHERE kaisya = @kaisya", "kaisya", mudtSYSTM(0).mintKAISYA)
            If row Is Nothing Then Return False
            mudtSYSTM(0).mintHASU = CInt(row("hasu"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsTAXMF
    Public Class mclsTAXMF
        Inherits clsCommDB.mclsMaster

        Public mintCD As Integer
        Public mintZDATE As Integer
        Public mdecRITU1 As Decimal
        Public mdecRITU2 As Decimal

        '税番号から切替日と前後の税率(%)を読む
        Public Function fncTAXMF_Check() As Boolean
            ' The code and the inherited company select the row. On a miss, mintZDATE and both
            ' rates keep their previous values.
            Dim row As DataRow = fncRow_Get("SELECT zdate, ritu1, ritu2 FROM tax_mst WHERE kaisya = @kaisya AND cd = @cd", _
                                            "kaisya", mintKAISYA, "cd", mintCD)
            If row Is Nothing Then Return False
            mintZDATE = CInt(row("zdate"))
            mdecRITU1 = CDec(row("ritu1"))
            mdecRITU2 = CDec(row("ritu2"))
            Return True
        End Function
    End Class
End Namespace
