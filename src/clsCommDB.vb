Option Strict Off
Option Explicit On

''' <summary>
''' The common class behind gobjCommDB: the settings file, the database connection, the system
''' date, messages, sequence numbers and the log.
''' </summary>
Public Class clsCommDB

    ''' <summary>The settings file INI\初期設定.xml; XmlSerializer maps each field to an element.</summary>
    Public Structure XmlIni
        ''' <summary>
        ''' Every setting is a String, so any numeric or flag setting stays text here and its
        ''' readers convert it; an element missing from the file leaves its field Nothing after
        ''' deserialization.
        ''' </summary>
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim Xml端末Level As String
        Dim Xml担当Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Kept with backslashes; fnc初期設定_File swaps them for the platform's separator, so on a system
    ''' that uses '/' the file read is INI/初期設定.xml under mstrPATH.
    ''' </summary>
    Public Const C_初期設定_File As String = "INI\初期設定.xml"

    ''' <summary>
    ''' pfc共通開始 fills it and psb共通終了 writes it back; pfcDBOpen and psbログ出力 read it, so pfc共通開始 has
    ''' to return True before either is used.
    ''' </summary>
    Public Xml初期設定 As XmlIni
    ''' <summary>
    ''' Base folder for the settings file and the log folder; it has to be set before pfc共通開始, which
    ''' also copies it into mstrSYSTEM_DIR.
    ''' </summary>
    Public mstrPATH As String
    Public mstrSYSTEM_DIR As String
    ''' <summary>
    ''' pfcDBOpen opens it; fncScalar, and through it the date, message and sequence methods, runs
    ''' on it, so pfcDBOpen has to return True first.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection

    ''' <summary>
    ''' pfcGetSysdate sets both from one server timestamp; a time of 09:05:07 becomes 90507, because
    ''' the leading zero is lost in the Integer.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    ''' <summary>
    ''' Each holds the number last drawn by its pfcGet…SEQ_999 method, and each call draws a new
    ''' one.
    ''' </summary>
    Public mintUritzSEQ_999 As Integer
    Public mintSeikySEQ_999 As Integer
    Public mintPrintSEQ_999 As Integer

    ''' <summary>
    ''' One serializer handles both the read and the write, so the file layout is the same in both
    ''' directions.
    ''' </summary>
    Private ReadOnly mSerializer As New Xml.Serialization.XmlSerializer(GetType(XmlIni))

    Private Function fnc初期設定_File() As String
        Return IO.Path.Combine(mstrPATH, C_初期設定_File.Replace("\", IO.Path.DirectorySeparatorChar))
    End Function

    ''' <summary>Reads the settings file; False when it is missing or unreadable.</summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        ' Set before the read, so mstrSYSTEM_DIR is filled even when the method returns False.
        mstrSYSTEM_DIR = mstrPATH
        Try
            ' UTF-8, the same encoding that psb共通終了 writes.
            Using sr As New IO.StreamReader(fnc初期設定_File, Text.Encoding.UTF8)
                Xml初期設定 = CType(mSerializer.Deserialize(sr), XmlIni)
            End Using
        Catch ex As Exception
            ' A missing file or malformed XML returns False and leaves Xml初期設定 and gstrName as
            ' they were.
            Return False
        End Try
        gstrName = Xml初期設定.Xml名称
        Return True
    End Function

    ''' <summary>Writes the settings back into the settings file.</summary>
    Public Sub psb共通終了()
        ' Overwrites the whole file rather than appending; a failed write is not caught here and
        ' reaches the caller.
        Using sw As New IO.StreamWriter(fnc初期設定_File, False, Text.Encoding.UTF8)
            mSerializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>Opens PostgreSQL with the connection string of the setting Xmlオラクル.</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' The setting is used as a complete Npgsql connection string; a malformed string or an
            ' unreachable server ends in False.
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function fncScalar(ByVal strSQL As String, ByVal ParamArray args() As Object) As Object
        Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
            For intI As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("p" & intI, args(intI))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>The database's date (yyyymmdd) and time (hhmmss).</summary>
    Public Sub pfcGetSysdate()
        ' LOCALTIMESTAMP(0) is the server's local time rounded to whole seconds, so the date and
        ' time come from the database clock, not this machine's.
        Dim dtm As Date = CDate(fncScalar("SELECT LOCALTIMESTAMP(0)"))
        mintSYSDATE = CInt(Format(dtm, "yyyyMMdd"))
        mintSYSDATE_Time = CInt(Format(dtm, "HHmmss"))
    End Sub

    ''' <summary>Reads MSG1 of message intNo into mstrMsg_1.</summary>
    Public Function FncGET_MSG(ByVal intNo As Integer, ByVal intNo2 As Integer) As Boolean
        Try
            ' No matching row gives Nothing and a NULL MSG1 gives DBNull; both count as not found.
            Dim obj As Object = fncScalar("SELECT MSG1 FROM MSG WHERE NO = @p0", intNo)
            If obj Is Nothing OrElse IsDBNull(obj) Then
                mstrMsg_1 = ""
                Return False
            End If
            mstrMsg_1 = CStr(obj)
            Return True
        Catch ex As Exception
            mstrMsg_1 = ""
            Return False
        End Try
    End Function

    Public Sub pfcGetUriitzSEQ_999()
        ' nextval advances the sequence even when the number goes unused, so the numbers can have
        ' gaps.
        mintUritzSEQ_999 = CInt(fncScalar("SELECT nextval('URITZ_SEQ')"))
    End Sub

    Public Sub pfcGetSeikySEQ_999()
        mintSeikySEQ_999 = CInt(fncScalar("SELECT nextval('SEIKY_SEQ')"))
    End Sub

    Public Sub pfcGetPrintSEQ_999()
        mintPrintSEQ_999 = CInt(fncScalar("SELECT nextval('PRINT_SEQ')"))
    End Sub

    ''' <summary>Adds a dated line to the log file XmlLOG in the folder XmlLOG_PATH.</summary>
    Public Sub psbログ出力(ByVal strMsg As String)
        ' Relative to mstrPATH, with backslashes converted as in the settings path;
        ' CreateDirectory does nothing when the folder already exists.
        Dim strDir As String = IO.Path.Combine(mstrPATH, Xml初期設定.XmlLOG_PATH.Replace("\", IO.Path.DirectorySeparatorChar))
        IO.Directory.CreateDirectory(strDir)
        ' Stamped with this machine's clock (Now), not the server date of pfcGetSysdate; each call
        ' opens, appends to and closes the file.
        IO.File.AppendAllText(IO.Path.Combine(strDir, Xml初期設定.XmlLOG), Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strMsg & vbCrLf)
    End Sub

End Class
