<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test harness: a fresh PostgreSQL database per test (MT0910_TEST_PG names the server), the
''' settings file beside the runner (the program's gstrAPL_PATH), and a driver that starts the
''' program through its Main while a timer plays the user's steps one per tick. A message box that
''' opens is recorded in Messages and answered OK.
''' </summary>
Public Class Harness
    Public Shared ReadOnly PgBase As String = If(Environment.GetEnvironmentVariable("MT0910_TEST_PG"), "Host=127.0.0.1;Port=5432;Username=postgres")
    Public Shared ConnStr As String
    Public Shared ReadOnly Messages As New List(Of String)
    Private Shared mintDb As Integer
    Private Shared mSteps As List(Of Stp)
    Private Shared mintNext As Integer
    Private Shared mError As Exception
    Private Shared mWatch As Stopwatch
    Private Shared mInvoker As Control
    Private Shared mForms As List(Of Form)
    Private Shared ReadOnly mBoxes As New List(Of Form)
    Private Shared ReadOnly mSeen As New List(Of Form)

    Public Class Stp
        Public Cond As Func(Of Boolean)
        Public Act As Action
        Public Text As String
    End Class

    Public Shared ReadOnly Property AppDir As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Shared Function IniFile(ByVal strName As String) As String
        Return IO.Path.Combine(AppDir, "INI", strName)
    End Function

    Public Shared ReadOnly Property LayoutFile As String
        Get
            Return IniFile("MT0910_売掛請求.xml")
        End Get
    End Property

    ''' <summary>A new database with the schema and a system master; settings point at it; no layout file.</summary>
    Public Shared Sub NewDatabase()
        Dim strDb As String = "mt0910_t" & Process.GetCurrentProcess().Id & "_" & mintDb
        mintDb += 1
        Using cnn As New NpgsqlConnection(PgBase & ";Database=postgres;Pooling=false")
            cnn.Open()
            For Each strSQL In {"DROP DATABASE IF EXISTS " & strDb, "CREATE DATABASE " & strDb}
                Using cmd As New NpgsqlCommand(strSQL, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        ConnStr = PgBase & ";Database=" & strDb
        Dim strDir As String = AppDir
        Do Until IO.File.Exists(IO.Path.Combine(strDir, "src", "sql", "schema.sql"))
            strDir = IO.Path.GetDirectoryName(strDir)
        Loop
        Exec(IO.File.ReadAllText(IO.Path.Combine(strDir, "src", "sql", "schema.sql")))
        Exec("INSERT INTO SYSTM VALUES (1, '株式会社テスト', '100-0001', '東京都千代田区', '1-1', '03-0000-0000', '03-0000-0001', 4, 99)")
        WriteSettings("00001")
        If IO.File.Exists(LayoutFile) Then IO.File.Delete(LayoutFile)
        For Each strFile In IO.Directory.GetFiles(IO.Path.Combine(AppDir, "INI"), "自社Image.*")
            IO.File.Delete(strFile)
        Next
    End Sub

    Public Shared Sub WriteSettings(ByVal strTanto As String)
        Dim xml As New clsCommDB.XmlIni With {.Xml会社 = "1", .Xml店舗 = "1", .Xml名称 = "テスト店", .Xml端末 = "7", .Xml端末名称 = "端末",
            .Xml担当者 = strTanto, .Xmlオラクル = ConnStr, .XmlLOG_PATH = "LOG", .XmlLOG = "MT0910.log", .Xml処理店舗 = "99999",
            .Xml複数起動 = "0", .XmlCSV_READ_Last = "0", .XmlCSV_WRITE_Last = "0", .Xml端末Level = "9", .Xml担当Level = "9",
            .XmlメンテMode = "0", .Xml実行チェック = "0", .XmlSuperPassWord = "0", .XmlPrintNo = "0", .Xml検索 = "0",
            .Xml週開始曜日 = "0", .XmlTotalPage = "0", .XmlCSV_WRITE_PATHLast = ""}
        IO.Directory.CreateDirectory(IO.Path.Combine(AppDir, "INI"))
        Using sw As New IO.StreamWriter(IniFile("初期設定.xml"), False, Text.Encoding.UTF8)
            Dim ser As New Xml.Serialization.XmlSerializer(GetType(clsCommDB.XmlIni))
            ser.Serialize(sw, xml)
        End Using
    End Sub

    Public Shared Sub Exec(ByVal strSQL As String, ByVal ParamArray args() As Object)
        Scalar(strSQL, args)
    End Sub

    Public Shared Function Scalar(ByVal strSQL As String, ByVal ParamArray args() As Object) As Object
        Using cnn As New NpgsqlConnection(ConnStr)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                For intI As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("p" & intI, args(intI))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>The program's globals as a new process has them (FormClosed sets the objects to Nothing).</summary>
    Public Shared Sub ResetGlobals()
        gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjBumon = New clsBumon : gobjKMF = New clsKMF
        gobjSyohn = New clsSyohn : gobjSname = New clsSname : gobjTaxMF = New clsTaxMF : gobjURTZ = New clsURTZ
        gobjSystm = New clsSystm : gobj日付管理 = New cls日付管理 : gFrmMs_Get = New mFrmMs_Get
        gFrm買掛売掛明細 = New Frm買掛売掛明細.mFrm買掛売掛明細 : gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gFrm売掛繰越 = New mFrm売掛繰越 : mcnnMate = New NpgsqlConnection
        mForms = New List(Of Form) From {gFrm売掛繰越, gFrm買掛売掛明細, gFrmプリント範囲, gFrmMs_Get}
        dtbKYAKU = New DataTable : gdtbMain = New DataTable : gdtbTotal = New DataTable : gdtbTenpo = New DataTable
        ReDim gudtCommandData(5) : ReDim gudt項目Data(16) : ReDim gudtチェックボックス項目Data(2)
        ReDim gudtラジオボックス項目Data(3) : ReDim gudt帳票ヘッダー項目Data(4)
        gKYAKU_Max = -1 : gTenpo_Max = -1
    End Sub

    '----- steps -----
    Public Shared Function Act(ByVal a As Action, Optional ByVal strText As String = "act") As Stp
        Return New Stp With {.Act = a, .Text = strText}
    End Function

    Public Shared Function WaitFor(ByVal c As Func(Of Boolean), Optional ByVal strText As String = "wait") As Stp
        Return New Stp With {.Cond = c, .Text = strText}
    End Function

    ''' <summary>Waits for the form of that type to be shown.</summary>
    Public Shared Function Shown(Of T As Form)() As Stp
        Return WaitFor(Function() OpenForm(Of T)() IsNot Nothing, "shown " & GetType(T).Name)
    End Function

    Public Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.Cast(Of Form).OfType(Of T).LastOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>Presses function key n (13–24: Shift) on the panel of the form that is shown last.</summary>
    Public Shared Function Key(Of T As Form)(ByVal intKey As Integer) As Stp
        Return Act(Sub() CType(OpenForm(Of T)().Controls.Find("btnF" & intKey, True)(0), Button).PerformClick(), GetType(T).Name & " key " & intKey)
    End Function

    ''' <summary>Types a value into a box and leaves it, as the user's Tab does.</summary>
    Public Shared Function Type(ByVal getBox As Func(Of Control), ByVal strValue As String) As Stp
        Return Act(Sub()
                       Dim txt As Control = getBox()
                       txt.Focus()
                       txt.Text = strValue
                       txt.FindForm().SelectNextControl(txt, True, True, True, True)
                   End Sub, "type " & strValue)
    End Function

    ''' <summary>Runs the program through its Main while the steps play; fails on a step's error or a timeout.</summary>
    Public Shared Sub Run(ByVal ParamArray steps() As Stp)
        ResetGlobals()
        Messages.Clear()
        mSteps = steps.ToList
        mSeen.Clear()
        mintNext = 0
        mError = Nothing
        mWatch = Stopwatch.StartNew()
        mInvoker = New Control
        mInvoker.CreateControl()
        Using tmr As New Timer With {.Interval = 40}
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
            AddHandler Application.ThreadException, AddressOf OnThreadException
            Try
                mFrmMT0910.Main()
            Finally
                RemoveHandler Application.ThreadException, AddressOf OnThreadException
                tmr.Stop()
                ' Disposed here, owned before owner, not by the finalizer, which would take the process
                ' down under Mono once the owner is gone.
                mForms.InsertRange(0, mSeen.AsEnumerable.Reverse)
                mForms.ForEach(Sub(f) f.Dispose())
                mInvoker.Dispose()
            End Try
        End Using
        If mError IsNot Nothing Then Throw New Exception("program run failed", mError)
        If mintNext < mSteps.Count Then Throw New Exception("the program ended before step " & mintNext & ": " & mSteps(mintNext).Text)
    End Sub

    Private Shared Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Fail(e.Exception)
    End Sub

    Private Shared Sub Fail(ByVal ex As Exception)
        If mError Is Nothing Then mError = ex
    End Sub

    ''' <summary>Ends the window shown last, a modal one through its DialogResult: Mono drops the Close() of a
    ''' modal window while another modal window is the active one.</summary>
    Private Shared Sub EndWindows()
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
        If frm Is Nothing Then Return
        If frm.Modal Then frm.DialogResult = DialogResult.Cancel Else frm.Close()
    End Sub

    Private Shared Sub Try_(ByVal st As Stp, ByVal a As Action)
        Try
            a()
        Catch ex As Exception
            Fail(New Exception("step " & st.Text & " failed", ex))
        End Try
    End Sub

    Private Shared Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        mSeen.AddRange(Application.OpenForms.Cast(Of Form).Except(mSeen).ToList)
        ' A closed box is disposed while its owner lives: Mono's finalizer would lay out a disposed owner.
        mBoxes.Where(Function(f) Not f.Visible).ToList.ForEach(Sub(f)
                                                                   f.Dispose()
                                                                   mBoxes.Remove(f)
                                                               End Sub)
        ' A box is recorded once: it may stay visible for a tick after its answer.
        Dim frmBox As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.Visible AndAlso Not mBoxes.Contains(f))
        If frmBox IsNot Nothing Then
            mBoxes.Add(frmBox)
            Messages.Add(String.Join(" ", frmBox.GetType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(frmBox))).Where(Function(s) s <> "")))
            frmBox.DialogResult = DialogResult.OK
            Return
        End If
        ' With every window closed the loop should have ended; a lost quit would hang the run.
        If Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible) AndAlso (mError IsNot Nothing OrElse mintNext >= mSteps.Count) Then
            If mError Is Nothing Then mError = New Exception("no window is open, but the program's loop goes on")
            Application.ExitThread()
        End If
        ' After a failure the windows end one a tick, the last shown first.
        If mError IsNot Nothing Then
            EndWindows()
            Return
        End If
        If mWatch.Elapsed.TotalSeconds > 90 Then
            Fail(New TimeoutException("timeout at step " & mintNext & If(mintNext < mSteps.Count, ": " & mSteps(mintNext).Text, "")))
            Return
        End If
        If mintNext >= mSteps.Count Then Return
        Dim st As Stp = mSteps(mintNext)
        ' Mono fires no tick while one runs, so an action that opens a modal window runs posted.
        If st.Act IsNot Nothing Then
            mintNext += 1
            mInvoker.BeginInvoke(Sub() Try_(st, st.Act))
        Else
            Try_(st, Sub() If st.Cond() Then mintNext += 1)
        End If
    End Sub
End Class
