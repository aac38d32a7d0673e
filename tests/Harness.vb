Imports System.Text
Imports Npgsql

''' <summary>
''' Runs the main form in this process as the program does: the shipped settings and definition are
''' put in the program folder's INI (the test host's folder), the definition's files point at a
''' temporary folder, and modal dialogs are answered in order from a timer.
''' </summary>
Public Module Harness
    ''' <summary>
    ''' ResetFiles deletes this whole folder and recreates it, so nothing in it survives a reset.
    ''' </summary>
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "qm1272test")
    Public ReadOnly Conn As String = "Host=localhost;Username=qm1272;Password=qm1272;Database=qm1272"
    ''' <summary>
    ''' These are the texts of message boxes that the timer has closed, in the order they appeared.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' This queue holds answers for modal forms other than message boxes, used first in first out.
    ''' </summary>
    Private ReadOnly mAnswers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' These forms have already been handled, so a form that is still closing is not answered
    ''' twice.
    ''' </summary>
    Private ReadOnly mAnswered As New List(Of Form)
    Private WithEvents mTimer As Timer

    Public ReadOnly Property IniDir As String
        Get
            Return Path.Combine(Application.StartupPath, "INI")
        End Get
    End Property

    Public ReadOnly Property DefFile As String
        Get
            Return Path.Combine(IniDir, "QM1272_商品取込Z215QMAX.xml")
        End Get
    End Property

    '定義ファイルを読み替えて書く（Shift_JIS）
    Public Sub EditDefinition(ByVal edit As Func(Of String, String))
        ' The file is read and written as Shift_JIS so that the definition keeps its encoding.
        Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
        File.WriteAllText(DefFile, edit(File.ReadAllText(DefFile, sjis)), sjis)
    End Sub

    Public Sub ResetFiles()
        If Directory.Exists(WorkDir) Then Directory.Delete(WorkDir, True)
        For Each d As String In {"DATA", "BACK", "ERR", "LOG", "CSV", "PDF"}
            Directory.CreateDirectory(Path.Combine(WorkDir, d))
        Next
        Directory.CreateDirectory(IniDir)
        ' Overwriting restores the shipped files, which undoes any EditDefinition from an earlier
        ' test.
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI"))
            File.Copy(f, Path.Combine(IniDir, Path.GetFileName(f)), True)
        Next
        ' Both the definition and the settings file have their /tmp/QM1272 paths pointed at
        ' WorkDir.
        EditDefinition(Function(s) s.Replace("/tmp/QM1272", WorkDir))
        Dim sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim ini As String = Path.Combine(IniDir, "初期設定.xml")
        File.WriteAllText(ini, File.ReadAllText(ini, sjis).Replace("/tmp/QM1272", WorkDir), sjis)
    End Sub

    Public Sub Sql(ByVal text As String)
        Using cn As New NpgsqlConnection(Conn)
            cn.Open()
            Using cmd As New NpgsqlCommand(text, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Query(ByVal text As String) As DataTable
        Dim dt As New DataTable
        Using da As New NpgsqlDataAdapter(text, Conn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    '共通のオブジェクトを起動時の状態に戻す
    Public Sub ResetGlobals()
        ' Fresh objects replace any global state left by an earlier form. mcnnMate becomes a new,
        ' unopened connection.
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjBumon = New clsBUMON.mclsBUMON
        gobjTanto = New clsTANTO.mclsTANTO
        gobjSiire = New clsSIIRE.mclsSIIRE
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjMaker = New clsMAKER.mclsMAKER
        gobjClass = New clsCLASS.mclsCLASS
        gobjHinban = New clsHINBAN.mclsHINBAN
        gobjSname = New clsSNAME.mclsSNAME
        gobjSyohn = New clsSYOHN.mclsSYOHN
        gobjTaxMF = New clsTAXMF.mclsTAXMF
        gobjJan = New clsJAN.mclsJAN
        gobjPassWord = New frmPassWord.mfrmPassWord
        gFrm店舗選択 = New frm店舗選択.mfrm店舗選択
        gdtbTenpo = New DataTable : gdtbBumon = New DataTable : gdtbMaker = New DataTable : gdtbClass = New DataTable
        gdtbSiire = New DataTable : gdtbHinban = New DataTable : gdtbTanto = New DataTable : gdtbSname = New DataTable
        mcnnMate = New NpgsqlConnection
        gblnAutoRun = False
        Messages.Clear()
        mAnswers.Clear()
        mAnswered.Clear()
        ' The timer is created once and runs for the whole test process. Its Tick fires only while
        ' messages are pumped, either in Pump or inside a modal dialog's loop.
        If mTimer Is Nothing Then
            mTimer = New Timer With {.Interval = 100}
            mTimer.Start()
        End If
    End Sub

    Public Function StartForm() As ProductImportForm
        ResetGlobals()
        Dim frm As New ProductImportForm
        frm.Show()
        ' Pumping lets the form's load and first display events run before the test uses it.
        Pump()
        Return frm
    End Function

    '画面を閉じ、読込ファイルの保持を解く（プロセスの終了の代わり）
    Public Sub CloseForm(ByVal frm As Form)
        frm.Close()
        Pump()
        ' File streams that the program leaves open are closed so that the next ResetFiles can
        ' delete WorkDir.
        If gblnRead_File_Lock Then Fs_READ.Close()
        If gblnOK_File_Lock Then Fs_OK.Close()
        If gblnNG_File_Lock Then Fs_NG.Close()
        gblnRead_File_Lock = False : gblnOK_File_Lock = False : gblnNG_File_Lock = False
    End Sub

    Public Sub Pump()
        ' Twenty rounds of events and 10 ms sleeps take at least 200 ms, long enough for the 100
        ' ms timer to tick.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    'Ｆキーを押す（シフトは 13～24）
    Public Sub PressKey(ByVal frm As ProductImportForm, ByVal intKey As Integer)
        Dim pnl As cntFkeyPanel.cntFkeyPanel = frm.CntFP
        ' Keys 13 to 24 switch the panel to page 2 and press key minus 12, so 14 presses key 2
        ' there. The panel is then put back on page 1.
        If intKey > 12 Then pnl.cntsubFP_Disp(2)
        pnl.cntFkey_Down_Chk(If(intKey > 12, intKey - 12, intKey))
        pnl.cntsubFP_Disp(1)
        Pump()
    End Sub

    '次に開くモーダル画面への応答を登録する
    Public Sub Answer(ByVal act As Action(Of Form))
        mAnswers.Enqueue(act)
    End Sub

    '開いているモーダル画面（メッセージボックスを含む）に順に答える
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        ' Forms that have become hidden are forgotten.
        mAnswered.RemoveAll(Function(f) Not f.Visible)
        ' The search runs from the last opened form backwards and handles at most one form per
        ' tick.
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim f As Form = Application.OpenForms(i)
            If f.Modal AndAlso f.Visible AndAlso Not mAnswered.Contains(f) Then
                If f.GetType().Name = "MessageBoxForm" Then
                    Messages.Add(MessageText(f))
                    mAnswered.Add(f)
                    f.Close()
                ElseIf mAnswers.Count > 0 Then
                    mAnswered.Add(f)
                    mAnswers.Dequeue()(f)
                End If
                Exit For
            End If
        Next
    End Sub

    Private Function MessageText(ByVal f As Form) As String
        Dim fld As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' If the form has no such field, the window title is recorded instead.
        Return If(fld Is Nothing, f.Text, CStr(fld.GetValue(f)))
    End Function

    Public Function Control(Of T As System.Windows.Forms.Control)(ByVal f As Form, ByVal name As String) As T
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        ' Friend WithEvents fields appear as properties in VB, so the property is tried first and
        ' a plain field second.
        Dim prop As Reflection.PropertyInfo = f.GetType().GetProperty(name, flags)
        If prop IsNot Nothing Then Return CType(prop.GetValue(f), T)
        Return CType(f.GetType().GetField(name, flags).GetValue(f), T)
    End Function
End Module
