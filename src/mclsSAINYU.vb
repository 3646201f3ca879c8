' Reads and writes rows of the SAINYU table over one shared Oracle connection, keyed by the public
' fields mintKAISYA, mintMAKER and mstrHINBAN. For a write, callers fill mudtSAINYU(0), the mbln有効
' flags, mintTNMTNO and mstrPGMID, then call the insert, update or delete function; each builds
' SQL text by concatenation, passing string values through FncSQL_Text, and hands it to
' FncSQL_write_Exec, which runs it in its own transaction and logs the action. Single-row reads go
' through FncSQL_Read_Exec, which leaves its reader in drdMate for the caller to read and close.
' List queries load a caller's DataTable through FncSQL_DataTable1. No code here opens mcnnMate,
' so it must be open before any call.
Option Strict On
Option Explicit On 


Imports Oracle.DataAccess.Client
Imports clsCommDB

Public Class mclsSAINYU
    '----- プロパティ変数  -----
    Public mintKAISYA As Integer                    'カンパニーコード
    ''' <summary>
    ''' The maker and HINBAN keys, with mintKAISYA, form the WHERE clause of every single-row read,
    ''' insert, update and delete.
    ''' </summary>
    Public mintMAKER As Integer                     'メーカーコード
    Public mstrHINBAN As String                     '品番
    Public mintKUBN As Integer                      '区分
    Public mstrNDATE As String                      '入荷予定月
    Public mstrMEMO As String                       'メモ
    ''' <summary>
    ''' Used only in the log lines of FncSQL_write_Exec, formatted with five digits for insert and
    ''' delete and six for change.
    ''' </summary>
    Public mlngTANTO As Long                        '担当者
    Public mintTNMTNO As Integer                    '端末Ｎｏ
    Public mstrPGMID As String                      'PGMID
    ''' <summary>
    ''' Every command in the class runs on this connection.
    ''' </summary>
    Public mcnnMate As OracleConnection = New OracleConnection  'OracleClass
    ''' <summary>
    ''' Set by each FncSQL_write_Exec call; FncSQL_write_Exec_No runs in whatever transaction this
    ''' holds and rolls it back on failure.
    ''' </summary>
    Public mtrnOracle As OracleTransaction          'Oracle転送用
    Public mobjcommDB As mclsCommDB = New mclsCommDB
    ''' <summary>
    ''' One command object is reused by every helper, so CommandText and Connection are overwritten
    ''' each call, and a Transaction set by a write stays on it for later calls.
    ''' </summary>
    Dim mcmdMate As OracleCommand = New OracleCommand
    ''' <summary>
    ''' Filled by FncSQL_Read_Exec and closed by FncSAINYU_Check and FncSAINYU_Get after they read
    ''' it.
    ''' </summary>
    Dim drdMate As OracleDataReader
    'プロパティ変数  -----

    Structure Data
        ''' <summary>
        ''' Row values for insert and update; only element 0 of mudtSAINYU is used.
        ''' </summary>
        Dim mintKUBN As Integer          '(0固定)
        Dim mstrNDATE As String
        Dim mstrMEMO As String
    End Structure

    '定数 -----
    Const C_PGMID As String = "clsSAINYU"

    ''' <summary>
    ''' Passed to FncSQL_write_Exec only to pick the log message; any other value logs nothing.
    ''' </summary>
    Const C_新規 As Integer = 1
    Const C_変更 As Integer = 2
    Const C_削除 As Integer = 3

    'SQL文字列リテラル用（' を '' に置換）
    Private Function FncSQL_Text(ByVal strValue As String) As String

        ' Doubling each quote keeps a value as one SQL literal, e.g. O'B becomes O''B inside
        ' '...'.
        Return Replace(strValue, "'", "''")

    End Function

    Private Function FncSQL_Read_Exec(ByVal strSQL As String) As Boolean

        ' True unless the query returns no rows or throws.
        FncSQL_Read_Exec = True
        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            drdMate = mcmdMate.ExecuteReader
            ' On an empty result the reader is still left open in drdMate, so callers close it
            ' whatever the result.
            If drdMate.HasRows = False Then
                FncSQL_Read_Exec = False
                Exit Function
            End If

        Catch ex As Exception
            ' Logs the SQL text that failed and reports False.
            mobjcommDB.psbログ出力ERR(C_PGMID, strSQL)
            Return False
        End Try

    End Function

    Private Function FncSQL_write_Exec(ByVal int処理 As Integer, ByVal strSQL As String) As Boolean

        ' The transaction is begun outside the Try, so a failure here reaches the caller instead
        ' of being logged.
        mtrnOracle = mcnnMate.BeginTransaction()

        Try
            With mcmdMate
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            mcmdMate.Transaction = mtrnOracle
            mcmdMate.ExecuteNonQuery()
            mtrnOracle.Commit()
            ' Logs only after the commit succeeds, naming maker, HINBAN and person code.
            If int処理 = C_新規 Then
                mobjcommDB.psbログ出力("clsSAINYU," & "メーカー :" & Format(mintMAKER, "00000") & _
                                    ",品番 :" & mstrHINBAN & _
                                    ",を再入荷予定ファイルに新規登録しました。" & _
                                    ",担当者:" & Format(mlngTANTO, "00000"))

            ElseIf int処理 = C_変更 Then
                mobjcommDB.psbログ出力("clsSAINYU," & "メーカー :" & Format(mintMAKER, "00000") & _
                                        ",品番 :" & mstrHINBAN & _
                                        ",を再入荷予定ファイルを変更しました。" & _
                                        ",担当者:" & Format(mlngTANTO, "000000"))

            ElseIf int処理 = C_削除 Then
                mobjcommDB.psbログ出力("clsSAINYU," & "メーカー :" & Format(mintMAKER, "00000") & _
                                        ",品番 :" & mstrHINBAN & _
                                        ",を再入荷予定ファイルから削除しました。" & _
                                        ",担当者:" & Format(mlngTANTO, "00000"))

            End If
            Return True
        Catch ex As Exception
            ' Rolls back this call's transaction, then logs the failing SQL.
            mtrnOracle.Rollback()
            mobjcommDB.psbログ出力ERR(C_PGMID, strSQL)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs a statement inside the transaction already held in mtrnOracle without committing, so
    ''' the caller must begin that transaction first and commit it afterwards.
    ''' </summary>
    Function FncSQL_write_Exec_No(ByVal strSQL As String) As Boolean


        FncSQL_write_Exec_No = True
        Try
            With mcmdMate
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            mcmdMate.Transaction = mtrnOracle
            mcmdMate.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            mtrnOracle.Rollback()
            ' gblnAutoRun chooses between the two log routines of mclsCommDB.
            If gblnAutoRun = False Then
                mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL)
            Else
                mobjcommDB.psbログ出力ERR_LOG(mstrPGMID, strSQL)
            End If
            Return False
        End Try
    End Function

    Function FncSQL_DataTable_EXEC(ByVal strSQL As String) As Boolean

        Dim drdMate As OracleDataReader
        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            drdMate = mcmdMate.ExecuteReader
            ' mDBTable is emptied first, so its contents are replaced, not appended to.
            mDBTable.Clear()
            mDBTable.Load(drdMate, LoadOption.OverwriteChanges)

            Return True
        Catch ex As Exception
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Read only by FncSQL_write_Exec_No to choose its log routine.
    ''' </summary>
    Public gblnAutoRun As Boolean = False
    '自動処理用
    Function FncSQL_DataTable1(ByVal strSQL As String, ByRef DBTable As DataTable) As Boolean

        Dim drdMate As OracleDataReader

        ' True unless an exception occurs; an empty result still returns True with an empty table.
        FncSQL_DataTable1 = True

        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            drdMate = mcmdMate.ExecuteReader
            ' The caller's table is cleared before loading, so stale rows do not remain.
            DBTable.Clear()
            DBTable.Load(drdMate, LoadOption.OverwriteChanges)

        Catch ex As Exception
            mobjcommDB.psbログ出力ERR(mstrPGMID, strSQL)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lists rows whose maker and HINBAN fall in the given inclusive ranges, ordered by maker then
    ''' HINBAN.
    ''' </summary>
    Function FncSAINYU_To_DataTable_Get(ByRef DBTable As DataTable, ByVal intMaker_S As Integer, ByVal intMaker_E As Integer, _
                                   ByVal strHINBAN_S As String, ByVal strHINBAN_E As String) As Boolean

        FncSAINYU_To_DataTable_Get = True

        Dim strSelect As String = ""
        ' In Oracle an empty literal is null, so BETWEEN '' would match nothing; a space lower
        ' bound also reaches rows whose null HINBAN is read as ' '. With bounds "" and "Z" the
        ' filter becomes BETWEEN ' ' AND 'Z'.
        If strHINBAN_S = "" Then strHINBAN_S = " "

        strSelect = strSelect & " SELECT "
        strSelect = strSelect & "   NVL(A.MAKER ,0   ) AS MAKER "
        strSelect = strSelect & "  ,NVL(A.HINBAN,' ' ) AS HINBAN "
        strSelect = strSelect & "  ,NVL(A.KUBN  ,0   ) AS KUBN "
        strSelect = strSelect & "  ,NVL(A.NDATE ,' ' ) AS NDATE "
        ' The memo column is aliased MEMOE here, so readers of this table must use that name.
        strSelect = strSelect & "  ,NVL(A.MEMO  ,' ' ) AS MEMOE "
        strSelect = strSelect & "   FROM SAINYU A "

        strSelect = strSelect & "  WHERE A.KAISYA  = " & mintKAISYA
        strSelect = strSelect & "    AND A.MAKER  BETWEEN " & intMaker_S & " AND " & intMaker_E
        strSelect = strSelect & "    AND NVL(A.HINBAN,' ') BETWEEN '" & FncSQL_Text(strHINBAN_S) & "' AND '" & FncSQL_Text(strHINBAN_E) & "'"
        ' Ordinals 1 and 2 are the MAKER and HINBAN columns.
        strSelect = strSelect & " ORDER BY 1 , 2  "

        ' FncSQL_DataTable1 clears the table again before loading.
        DBTable.Clear()
        Return FncSQL_DataTable1(strSelect, DBTable)


    End Function


    ''' <summary>
    ''' Same list as FncSAINYU_To_DataTable_Get with one more inclusive filter on KUBN, whose bounds
    ''' come from intTENPO_S and intTENPO_E.
    ''' </summary>
    Function FncDataTable_Get1(ByRef DBTable As DataTable, ByVal intTENPO_S As Integer, ByVal intTENPO_E As Integer, _
                                        ByVal intMAKER_S As Integer, ByVal intMAKER_E As Integer, _
                                        ByVal strHINBAN_S As String, ByVal strHINBAN_E As String) As Boolean

        FncDataTable_Get1 = True

        Dim strSelect As String = ""
        If strHINBAN_S = "" Then strHINBAN_S = " "

        strSelect = strSelect & " SELECT "
        strSelect = strSelect & "   NVL(A.MAKER ,0   ) AS MAKER "
        strSelect = strSelect & "  ,NVL(A.HINBAN,' ' ) AS HINBAN "
        strSelect = strSelect & "  ,NVL(A.KUBN  ,0   ) AS KUBN "
        strSelect = strSelect & "  ,NVL(A.NDATE ,' ' ) AS NDATE "
        strSelect = strSelect & "  ,NVL(A.MEMO  ,' ' ) AS MEMOE "
        strSelect = strSelect & "   FROM SAINYU A "

        strSelect = strSelect & "  WHERE A.KAISYA  = " & mintKAISYA
        strSelect = strSelect & "    AND A.KUBN   BETWEEN " & intTENPO_S & " AND " & intTENPO_E
        strSelect = strSelect & "    AND A.MAKER  BETWEEN " & intMAKER_S & " AND " & intMAKER_E
        strSelect = strSelect & "    AND NVL(A.HINBAN,' ') BETWEEN '" & FncSQL_Text(strHINBAN_S) & "' AND '" & FncSQL_Text(strHINBAN_E) & "'"
        strSelect = strSelect & " ORDER BY 1 , 2  "

        DBTable.Clear()
        Return FncSQL_DataTable1(strSelect, DBTable)

    End Function

    ''' <summary>
    ''' Lists rows by KUBN and maker ranges, adding the name from HINBAN and the name from BUMON;
    ''' there is no HINBAN filter, and the memo is aliased MEMO.
    ''' </summary>
    Function FncDataTable_Get_F7002HT(ByRef DBTable As DataTable, ByVal intTENPO_S As Integer, ByVal intTENPO_E As Integer, _
                                            ByVal intMAKER_S As Integer, ByVal intMAKER_E As Integer) As Boolean

        FncDataTable_Get_F7002HT = True

        Dim strSelect As String = ""

        strSelect = strSelect & " SELECT "
        strSelect = strSelect & "   NVL(A.MAKER ,0   ) AS MAKER "
        strSelect = strSelect & "  ,NVL(A.HINBAN,' ' ) AS HINBAN "
        strSelect = strSelect & "  ,NVL(A.KUBN  ,0   ) AS KUBN "
        strSelect = strSelect & "  ,NVL(A.NDATE ,' ' ) AS NDATE "
        strSelect = strSelect & "  ,NVL(A.MEMO  ,' ' ) AS MEMO "
        strSelect = strSelect & "  ,NVL(B.NM    ,' ' ) AS HNAME "
        strSelect = strSelect & "  ,NVL(C.NM    ,' ' ) AS BNAME "

        strSelect = strSelect & "   FROM SAINYU A , HINBAN B , BUMON C "

        strSelect = strSelect & "  WHERE A.KAISYA  = " & mintKAISYA
        strSelect = strSelect & "    AND A.KUBN   BETWEEN " & intTENPO_S & " AND " & intTENPO_E
        strSelect = strSelect & "    AND A.MAKER  BETWEEN " & intMAKER_S & " AND " & intMAKER_E

        ' Outer joins keep every SAINYU row; with no HINBAN match HNAME becomes ' '.
        strSelect = strSelect & "    AND A.KAISYA  = B.KAISYA(+) "
        strSelect = strSelect & "    AND A.MAKER   = B.MAKER(+) "
        strSelect = strSelect & "    AND A.HINBAN  = B.HINBAN(+) "

        ' BUMON is reached only through B.ITEM, so a row with no HINBAN match also gets BNAME ' '.
        strSelect = strSelect & "    AND B.KAISYA  = C.KAISYA(+) "
        strSelect = strSelect & "    AND B.ITEM    = C.CD(+) "

        strSelect = strSelect & " ORDER BY 1 , 2  "

        DBTable.Clear()
        Return FncSQL_DataTable1(strSelect, DBTable)

    End Function

    ''' <summary>
    ''' Deletes the one row keyed by mintKAISYA, mintMAKER and mstrHINBAN, committed in its own
    ''' transaction.
    ''' </summary>
    Function fncSAINYU_削除() As Boolean
        'SAINYUテーブル削除
        Dim strSQL As String = ""

        Dim dtmNow As Date = mobjcommDB.pfcGetSysdate

        subSAINYU_Delete_SQL(strSQL)

        Return FncSQL_write_Exec(C_削除, strSQL)

    End Function

    'SAINYUテーブル DeleteSQL分
    Sub subSAINYU_Delete_SQL(ByRef strSQL As String)

        ' Appends to strSQL, so the caller must pass an empty string.
        strSQL = strSQL & " DELETE FROM SAINYU "
        strSQL = strSQL & "  WHERE KAISYA = " & mintKAISYA
        strSQL = strSQL & "    AND MAKER  = " & mintMAKER
        strSQL = strSQL & "    AND HINBAN = '" & FncSQL_Text(mstrHINBAN) & "'"

    End Sub

    'SAINYUテーブル DeleteSQL分
    Sub subSAINYU_Delete_SQL(ByRef strSQL As String, ByVal intMaker_S As Integer, ByVal intMaker_E As Integer, _
                                   ByVal strHINBAN_S As String, ByVal strHINBAN_E As String)

        ' Covers every row in the maker and HINBAN ranges, with a null HINBAN taken as ' '. An
        ' empty lower bound is replaced by a space, as in the list queries. This only builds the
        ' SQL and runs nothing.
        If strHINBAN_S = "" Then strHINBAN_S = " "
        strSQL = strSQL & " DELETE FROM SAINYU A "
        strSQL = strSQL & "  WHERE KAISYA = " & mintKAISYA
        strSQL = strSQL & "    AND A.MAKER  BETWEEN " & intMaker_S & " AND " & intMaker_E
        strSQL = strSQL & "    AND NVL(A.HINBAN,' ') BETWEEN '" & FncSQL_Text(strHINBAN_S) & "' AND '" & FncSQL_Text(strHINBAN_E) & "'"

    End Sub


    ''' <summary>
    ''' Inserts one row from the key fields and mudtSAINYU(0), committed in its own transaction.
    ''' </summary>
    Function fncSAINYU_新規() As Boolean
        'SAINYUテーブル新規
        Dim strSQL As String = ""

        Dim dtmNow As Date = mobjcommDB.pfcGetSysdate

        subSAINYU_Insert_SQL(strSQL)

        Return FncSQL_write_Exec(C_新規, strSQL)

    End Function

    'SAINYUテーブル  InsertSQL分
    Sub subSAINYU_Insert_SQL(ByRef strSQL As String)

        ' Starts with an assignment, so any text already in strSQL is discarded.
        strSQL = "INSERT INTO SAINYU( "
        strSQL = strSQL & "  KAISYA "
        strSQL = strSQL & " ,MAKER "
        strSQL = strSQL & " ,HINBAN "
        strSQL = strSQL & " ,KUBN "
        strSQL = strSQL & " ,NDATE "
        strSQL = strSQL & " ,MEMO "
        strSQL = strSQL & " ,SETDATE"
        strSQL = strSQL & " ,HENDATE"
        strSQL = strSQL & " ,KOSDATE"
        strSQL = strSQL & " ,KOSTIME"
        strSQL = strSQL & " ,TNMTNO"
        strSQL = strSQL & " ,PGMID"

        strSQL = strSQL & " ) VALUES( "
        strSQL = strSQL & mintKAISYA
        strSQL = strSQL & "," & mintMAKER
        strSQL = strSQL & ",'" & FncSQL_Text(mstrHINBAN) & "'"
        ' Values come from mudtSAINYU(0), which must be filled before the call; New and
        ' subSAINYU_Clear_All make sure element 0 exists.
        strSQL = strSQL & "," & mudtSAINYU(0).mintKUBN
        strSQL = strSQL & ",'" & FncSQL_Text(mudtSAINYU(0).mstrNDATE) & "'"
        strSQL = strSQL & ",'" & FncSQL_Text(mudtSAINYU(0).mstrMEMO) & "'"
        ' Dates are written as eight-digit numbers from the client clock; a time of 13:05:09 gives
        ' KOSTIME 130509.
        strSQL = strSQL & "," & Format(Now, "yyyyMMdd")
        ' HENDATE starts at 0 and is set only by the update.
        strSQL = strSQL & ",0"
        strSQL = strSQL & "," & Format(Now, "yyyyMMdd")
        strSQL = strSQL & "," & Format(Now, "HHmmss")
        strSQL = strSQL & "," & mintTNMTNO
        ' Trim needs mstrPGMID to be set; a Nothing value throws before any SQL runs.
        strSQL = strSQL & ",'" & FncSQL_Text(mstrPGMID.Trim) & "'"

        strSQL = strSQL & " )"

    End Sub

    ''' <summary>
    ''' Returns True when a row exists for the current keys; the row read is not copied anywhere.
    ''' </summary>
    Function FncSAINYU_Check() As Boolean

        FncSAINYU_Check = True

        Dim strSELECT As String = ""

        strSELECT = " SELECT "
        strSELECT = strSELECT & "  NVL(NDATE, ' ')  AS NDATE "
        strSELECT = strSELECT & " FROM SAINYU "
        strSELECT = strSELECT & " WHERE "
        strSELECT = strSELECT & "       KAISYA = " & mintKAISYA
        strSELECT = strSELECT & "   AND MAKER  = " & mintMAKER
        ' Trailing blanks are removed from the HINBAN before matching.
        strSELECT = strSELECT & "   AND HINBAN = '" & FncSQL_Text(mstrHINBAN.TrimEnd) & "'"

        FncSAINYU_Check = FncSQL_Read_Exec(strSELECT)

        If FncSAINYU_Check = True Then
            With drdMate
                .Read()

            End With
        End If
        ' Closing here frees the shared reader for the next read.
        If Not drdMate Is Nothing Then drdMate.Close()

    End Function


    ''' <summary>
    ''' Copies KUBN, NDATE and MEMO of the keyed row into mudtSAINYU(0) and returns False when no
    ''' row exists.
    ''' </summary>
    Function FncSAINYU_Get() As Boolean
        '対象テーブル：SAINYUテーブル呼び出し

        Dim strSELECT As String = ""

        FncSAINYU_Get = True

        strSELECT = " SELECT "
        strSELECT = strSELECT & "  NVL(KUBN      ,0   ) AS KUBN "
        strSELECT = strSELECT & " ,NVL(NDATE     ,0   ) AS NDATE "
        strSELECT = strSELECT & " ,NVL(MEMO      ,0   ) AS MEMO "
        strSELECT = strSELECT & " FROM SAINYU "
        strSELECT = strSELECT & " WHERE "
        strSELECT = strSELECT & "       KAISYA  = " & mintKAISYA
        strSELECT = strSELECT & "   AND MAKER   = " & mintMAKER
        strSELECT = strSELECT & "   AND HINBAN  = '" & FncSQL_Text(mstrHINBAN.TrimEnd) & "'"

        FncSAINYU_Get = FncSQL_Read_Exec(strSELECT)
        If FncSAINYU_Get = True Then
            With drdMate

                ' A False Read means no row, so the result turns False and mudtSAINYU(0) keeps its
                ' old values.
                If .Read() Then

                    'SAINYUテーブル項目転送
                    mudtSAINYU(0).mintKUBN = CInt(.Item("KUBN"))
                    ' CStr and CInt raise an error if a column value cannot be converted; the NVL
                    ' defaults keep nulls from reaching them.
                    mudtSAINYU(0).mstrNDATE = CStr(.Item("NDATE"))

                    mudtSAINYU(0).mstrMEMO = CStr(.Item("MEMO"))

                Else
                    FncSAINYU_Get = False
                End If
            End With
        End If
        If Not drdMate Is Nothing Then drdMate.Close()

    End Function

    ''' <summary>
    ''' Updates the keyed row, committed in its own transaction.
    ''' </summary>
    Function fncSAINYU_変更() As Boolean
        'SAINYUテーブル変更
        Dim strSQL As String = ""

        Dim dtmNow As Date = mobjcommDB.pfcGetSysdate

        subSAINYU_UpDate_SQL(strSQL)

        Return FncSQL_write_Exec(C_変更, strSQL)

    End Function

    'SAINYUテーブル UpdateSQL分
    Sub subSAINYU_UpDate_SQL(ByRef strSQL As String)

        ' Resets strSQL, so any passed text is discarded.
        strSQL = ""

        strSQL = strSQL & " UPDATE SAINYU SET "
        strSQL = strSQL & "  HENDATE = " & Format(Now, "yyyyMMdd")
        strSQL = strSQL & " ,KOSDATE = " & Format(Now, "yyyyMMdd")
        strSQL = strSQL & " ,KOSTIME = " & Format(Now, "HHmmss")

        ' Flags 4, 5 and 6 choose which of KUBN, NDATE and MEMO are written; e.g. only mbln有効(5)
        ' True changes NDATE, while the stamps, TNMTNO and PGMID are always written.
        If mbln有効(4) = True Then
            strSQL = strSQL & " ,KUBN      = " & mudtSAINYU(0).mintKUBN
        End If
        If mbln有効(5) = True Then
            strSQL = strSQL & " ,NDATE     = '" & FncSQL_Text(mudtSAINYU(0).mstrNDATE) & "'"
        End If
        If mbln有効(6) = True Then
            strSQL = strSQL & " ,MEMO      = '" & FncSQL_Text(mudtSAINYU(0).mstrMEMO) & "'"
        End If

        strSQL = strSQL & " ,TNMTNO = " & mintTNMTNO
        strSQL = strSQL & " ,PGMID  = '" & FncSQL_Text(mstrPGMID.Trim) & "'"

        strSQL = strSQL & "  WHERE "
        strSQL = strSQL & "        KAISYA = " & mintKAISYA
        strSQL = strSQL & "    AND MAKER  = " & mintMAKER
        strSQL = strSQL & "    AND HINBAN = '" & FncSQL_Text(mstrHINBAN) & "'"

    End Sub


    ''' <summary>
    ''' Leaves mudtSAINYU with exactly one element holding zero and empty strings.
    ''' </summary>
    Sub subSAINYU_Clear_All()

        ReDim mudtSAINYU(0)

        With mudtSAINYU(0)
            .mintKUBN = 0
            .mstrNDATE = ""
            .mstrMEMO = ""
        End With

    End Sub

    ''' <summary>
    ''' Creating the array here means mudtSAINYU(0) exists before any insert, update or get.
    ''' </summary>
    Public Sub New()
        'mclsClassの初期化

        Call subSAINYU_Clear_All()

    End Sub

    ''' <summary>
    ''' Filled only by FncSQL_DataTable_EXEC.
    ''' </summary>
    Public mDBTable As New DataTable

    '各テーブルのデータ項目
    Public mudtSAINYU As Data()                     'SAINYUファイルデータ項目用
    ''' <summary>
    ''' Indexes 0 to 80, all False at first; only 4, 5 and 6 are read, by the update.
    ''' </summary>
    Public mbln有効() As Boolean = New Boolean(80) {}


End Class
