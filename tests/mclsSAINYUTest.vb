''' <summary>
''' What a caller does with mclsSAINYU, each through the class as a caller uses it, against the server
''' that SAINYU_CONNECTION names. Each test keeps to a company (KAISYA) of its own.
''' </summary>
Public Class mclsSAINYUTest

    ' Opens the connection and sets the key fields as a caller does, after deleting the company's
    ' rows and both logs.
    Private Function fncOpen(ByVal intKAISYA As Integer) As mclsSAINYU
        Dim sai As New mclsSAINYU
        sai.mcnnMate.ConnectionString = If(Environment.GetEnvironmentVariable("SAINYU_CONNECTION"),
                                           "Server=localhost;Database=SAINYU;User ID=sainyu;Password=sainyu")
        sai.mcnnMate.Open()
        sai.mintKAISYA = intKAISYA
        sai.mintMAKER = 12
        sai.mstrHINBAN = "H1"
        sai.mstrPGMID = "TEST"
        sai.mintTNMTNO = 7
        sai.mlngTANTO = 34
        Dim strSQL As String = ""
        ' Maker 0 to 99999 and item " " to "~~" build one delete meant to clear every row of this
        ' company, run directly so each test starts from no rows of its own.
        sai.subSAINYU_Delete_SQL(strSQL, 0, 99999, " ", "~~")
        subExec(sai, strSQL)
        ' Deleting both logs lets each test's Contains and count checks see only the lines it
        ' wrote.
        File.Delete(fncLogPath("LOG.txt"))
        File.Delete(fncLogPath("ERRLOG.txt"))
        Return sai
    End Function

    Private Sub subExec(ByVal sai As mclsSAINYU, ByVal strSQL As String)
        ' No Transaction is set: the statement runs in whatever transaction the connection has
        ' open, or in none.
        Dim cmd As New OracleCommand With {.Connection = sai.mcnnMate, .CommandText = strSQL}
        cmd.ExecuteNonQuery()
    End Sub

    Private Function fncLogPath(ByVal strFile As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile)
    End Function

    Private Function fncLog(ByVal strFile As String) As String
        ' A log never written reads as "", so checks still work when nothing was logged.
        Return If(File.Exists(fncLogPath(strFile)), File.ReadAllText(fncLogPath(strFile)), "")
    End Function

    ' Registers an entry under the given maker and item.
    Private Sub subAdd(ByVal sai As mclsSAINYU, ByVal intMAKER As Integer, ByVal strHINBAN As String, ByVal intKUBN As Integer)
        sai.mintMAKER = intMAKER
        sai.mstrHINBAN = strHINBAN
        ' Only entry 0 of mudtSAINYU is filled; the key comes from mintMAKER and mstrHINBAN.
        sai.mudtSAINYU(0).mintKUBN = intKUBN
        sai.mudtSAINYU(0).mstrNDATE = "202703"
        sai.mudtSAINYU(0).mstrMEMO = "memo " & strHINBAN
        ' Registering asserts success, so a key already stored fails the test at this line.
        Assert.True(sai.fncSAINYU_新規())
    End Sub

    Private Function fncRow(ByVal sai As mclsSAINYU, ByVal strSQL As String) As DataRow
        Dim tbl As New DataTable
        Assert.True(sai.FncSQL_DataTable1(strSQL, tbl))
        ' Single throws unless exactly one row came back, so this is also a row-count check.
        Return tbl.Rows.Cast(Of DataRow).Single()
    End Function

    Private Function fncKeys(ByVal tbl As DataTable) As String
        ' Maker and item are joined with no separator, so maker 12 and item H1 give 12H1; CInt
        ' turns the Decimal that NUMBER reads as into a plain integer.
        Return String.Join(" ", From r As DataRow In tbl.Rows Select CInt(r("MAKER")) & r("HINBAN").ToString())
    End Function

    <Fact>
    Sub Register_WritesRowAndChangeLog()
        Dim sai = fncOpen(901)
        subAdd(sai, 12, "H1", 2)
        Dim row = fncRow(sai, "SELECT * FROM SAINYU WHERE KAISYA = 901")
        ' Dates are stored as yyyyMMdd numbers read back as Decimal; HENDATE is 0 after a
        ' register.
        Dim decToday = CDec(Format(Today, "yyyyMMdd"))
        Assert.Equal({2D, "202703", "memo H1", decToday, 0D, decToday, 7D, "TEST"},
                     {row("KUBN"), row("NDATE"), row("MEMO"), row("SETDATE"), row("HENDATE"), row("KOSDATE"), row("TNMTNO"), row("PGMID")})
        Assert.False(IsDBNull(row("KOSTIME")))
        ' Maker is shown as five digits (00012) and the person in charge as five (00034).
        Assert.Contains(",clsSAINYU,メーカー :00012,品番 :H1,を再入荷予定ファイルに新規登録しました。,担当者:00034", fncLog("LOG.txt"))
    End Sub

    <Fact>
    Sub Register_SameKeyOrEmptyItem_FailsRollsBackAndLogsSQL()
        Dim sai = fncOpen(911)
        subAdd(sai, 12, "H1", 0)
        ' The same key a second time must fail.
        Assert.False(sai.fncSAINYU_新規())
        sai.mstrHINBAN = ""
        ' An empty item must fail as well; the statement logged for it carries ''.
        Assert.False(sai.fncSAINYU_新規())
        Dim strErr = fncLog("ERRLOG.txt")
        Assert.Contains(",clsSAINYU,INSERT INTO SAINYU(", strErr)
        ' The error log holds the whole failed INSERT, so the company and key values can be
        ' matched in it.
        Assert.Contains("VALUES( 911,12,'H1',", strErr)
        Assert.Contains("VALUES( 911,12,'',", strErr)
        ' Rolled back: the connection takes a new transaction, and only the first entry stands.
        subAdd(sai, 12, "H2", 0)
        Dim tbl As New DataTable
        Assert.True(sai.FncSAINYU_To_DataTable_Get(tbl, 0, 99999, "", "~~"))
        Assert.Equal("12H1 12H2", fncKeys(tbl))
        ' Only H1 and H2 made change-log lines; the two failed calls wrote none.
        Assert.Equal(2, Split(fncLog("LOG.txt"), "新規登録").Length - 1)
    End Sub

    <Fact>
    Sub Check_StoredKeyIgnoringTrailingSpaces()
        Dim sai = fncOpen(902)
        Assert.False(sai.FncSAINYU_Check())
        subAdd(sai, 12, "H1", 0)
        ' Trailing spaces on the item still find the stored H1.
        sai.mstrHINBAN = "H1   "
        Assert.True(sai.FncSAINYU_Check())
        ' A query that throws (here on a connection never opened) gives False.
        Assert.False(New mclsSAINYU With {.mstrHINBAN = "H1"}.FncSAINYU_Check())
    End Sub

    <Fact>
    Sub Get_ReadsEntry_MissingKeyFalse_NullsReadAsZero()
        Dim sai = fncOpen(903)
        subAdd(sai, 12, "H1", 3)
        sai.subSAINYU_Clear_All()
        Assert.True(sai.FncSAINYU_Get())
        Assert.Equal(3, sai.mudtSAINYU(0).mintKUBN)
        Assert.Equal("202703", sai.mudtSAINYU(0).mstrNDATE)
        Assert.Equal("memo H1", sai.mudtSAINYU(0).mstrMEMO)
        sai.mstrHINBAN = "NONE"
        Assert.False(sai.FncSAINYU_Get())
        ' An object whose connection was never opened gives False here rather than throwing.
        Assert.False(New mclsSAINYU With {.mstrHINBAN = "H1"}.FncSAINYU_Get())
        ' A cleared entry stores NDATE and MEMO as null, which read back as "0".
        sai.mstrHINBAN = "H2"
        sai.subSAINYU_Clear_All()
        Assert.True(sai.fncSAINYU_新規())
        Assert.True(sai.FncSAINYU_Get())
        Assert.Equal("0", sai.mudtSAINYU(0).mstrNDATE)
        Assert.Equal("0", sai.mudtSAINYU(0).mstrMEMO)
    End Sub

    <Fact>
    Sub Change_WritesFlaggedColumnsOnly()
        Dim sai = fncOpen(904)
        subAdd(sai, 12, "H1", 1)
        ' KUBN changes in memory but is not flagged, so the row keeps 1; flags 5 and 6 carry NDATE
        ' and MEMO.
        sai.mudtSAINYU(0).mintKUBN = 5
        sai.mudtSAINYU(0).mstrNDATE = "202712"
        sai.mudtSAINYU(0).mstrMEMO = "new"
        sai.mbln有効(5) = True
        sai.mbln有効(6) = True
        ' Terminal and program ID change too, with no flag, as the row check shows.
        sai.mintTNMTNO = 8
        sai.mstrPGMID = "TEST2"
        Assert.True(sai.fncSAINYU_変更())
        Dim row = fncRow(sai, "SELECT * FROM SAINYU WHERE KAISYA = 904")
        Dim decToday = CDec(Format(Today, "yyyyMMdd"))
        Assert.Equal({1D, "202712", "new", decToday, decToday, 8D, "TEST2"},
                     {row("KUBN"), row("NDATE"), row("MEMO"), row("HENDATE"), row("KOSDATE"), row("TNMTNO"), row("PGMID")})
        ' In this message the person in charge has six digits, 000034, against five on register
        ' and delete.
        Assert.Contains(",clsSAINYU,メーカー :00012,品番 :H1,を再入荷予定ファイルを変更しました。,担当者:000034", fncLog("LOG.txt"))
    End Sub

    <Fact>
    Sub Delete_RemovesRow()
        Dim sai = fncOpen(905)
        subAdd(sai, 12, "H1", 0)
        Assert.True(sai.fncSAINYU_削除())
        Assert.False(sai.FncSAINYU_Check())
        Assert.Contains(",clsSAINYU,メーカー :00012,品番 :H1,を再入荷予定ファイルから削除しました。,担当者:00034", fncLog("LOG.txt"))
    End Sub

    <Fact>
    Sub ListByMakerAndItem_FromEmptyBoundInOrder()
        Dim sai = fncOpen(906)
        subAdd(sai, 2, "B", 0)
        subAdd(sai, 1, "C", 0)
        subAdd(sai, 1, "A", 0)
        subAdd(sai, 3, "A", 0)
        Dim tbl As New DataTable
        ' Maker 1 to 2 and item "" to "C", both ends inclusive: 3A falls out, and rows come sorted
        ' by maker then item, not in insert order.
        Assert.True(sai.FncSAINYU_To_DataTable_Get(tbl, 1, 2, "", "C"))
        Assert.Equal("1A 1C 2B", fncKeys(tbl))
        Assert.Equal("memo A", tbl.Rows(0)("MEMOE"))
    End Sub

    <Fact>
    Sub ListByKubnMakerAndItem()
        Dim sai = fncOpen(907)
        subAdd(sai, 1, "A", 1)
        subAdd(sai, 2, "A", 2)
        subAdd(sai, 1, "B", 2)
        subAdd(sai, 1, "C", 2)
        Dim tbl As New DataTable
        ' KUBN 2 to 3, maker 1 to 2, item "" to "B": 1A fails on KUBN and 1C on item, leaving 1B
        ' and 2A.
        Assert.True(sai.FncDataTable_Get1(tbl, 2, 3, 1, 2, "", "B"))
        Assert.Equal("1B 2A", fncKeys(tbl))
        Assert.Equal(2D, tbl.Rows(0)("KUBN"))
    End Sub

    <Fact>
    Sub ListWithNames_MissingItemOrDepartmentNamedBlank()
        Dim sai = fncOpen(908)
        subExec(sai, "DELETE FROM HINBAN WHERE KAISYA = 908")
        subExec(sai, "DELETE FROM BUMON WHERE KAISYA = 908")
        ' Item A points to department 5, which BUMON holds; item B points to 6, which it does not.
        subExec(sai, "INSERT INTO HINBAN VALUES (908, 1, 'A', 'ITEM A', 5)")
        subExec(sai, "INSERT INTO HINBAN VALUES (908, 1, 'B', 'ITEM B', 6)")
        subExec(sai, "INSERT INTO BUMON VALUES (908, 5, 'DEPT 5')")
        subAdd(sai, 1, "C", 1)
        subAdd(sai, 1, "B", 1)
        subAdd(sai, 1, "A", 1)
        subAdd(sai, 2, "A", 9)
        Dim tbl As New DataTable
        ' Of the four entries, only 2A, the one with KUBN 9, is left out.
        Assert.True(sai.FncDataTable_Get_F7002HT(tbl, 0, 5, 0, 9))
        ' A missing item row and a missing department row each give a one-space name, as "1C: : "
        ' and "1B:ITEM B: " show.
        Assert.Equal("1A:ITEM A:DEPT 5 1B:ITEM B:  1C: : ",
                     String.Join(" ", From r As DataRow In tbl.Rows Select CInt(r("MAKER")) & r("HINBAN") & ":" & r("HNAME") & ":" & r("BNAME")))
        Assert.Equal("memo A", tbl.Rows(0)("MEMO"))
    End Sub

    <Fact>
    Sub CallerTransaction_CommitsEveryStatement()
        Dim sai = fncOpen(909)
        subAdd(sai, 1, "A", 0)
        subAdd(sai, 1, "B", 0)
        subAdd(sai, 2, "C", 0)
        Dim strSQL(3) As String
        sai.mintMAKER = 1
        sai.mstrHINBAN = "D"
        sai.subSAINYU_Insert_SQL(strSQL(0))
        sai.mstrHINBAN = "A"
        sai.mudtSAINYU(0).mstrMEMO = "changed"
        sai.mbln有効(6) = True
        ' Only flag 6 is set, so the update writes MEMO alone; each statement takes the key fields
        ' as they stand when it is built.
        sai.subSAINYU_UpDate_SQL(strSQL(1))
        sai.mstrHINBAN = "B"
        sai.subSAINYU_Delete_SQL(strSQL(2))
        ' Maker 2 to 2 with item "" to "Z" removes only 2C.
        sai.subSAINYU_Delete_SQL(strSQL(3), 2, 2, "", "Z")
        ' Once the caller's transaction is in mtrnOracle, the four statements commit together at
        ' 603.
        sai.mtrnOracle = sai.mcnnMate.BeginTransaction()
        For Each strOne In strSQL
            Assert.True(sai.FncSQL_write_Exec_No(strOne))
        Next
        sai.mtrnOracle.Commit()
        Dim tbl As New DataTable
        Assert.True(sai.FncSAINYU_To_DataTable_Get(tbl, 0, 9, "", "Z"))
        Assert.Equal("1A 1D", fncKeys(tbl))
        Assert.Equal("changed", tbl.Rows(0)("MEMOE"))
    End Sub

    <Fact>
    Sub CallerTransaction_FailureRollsBackAll_AutoRunLogsOnlyToFile()
        Dim sai = fncOpen(919)
        subAdd(sai, 12, "H1", 0)
        Dim strDelete As String = "", strInsert As String = ""
        sai.subSAINYU_Delete_SQL(strDelete)
        sai.mudtSAINYU(0).mstrMEMO = "new"
        sai.subSAINYU_Insert_SQL(strInsert)
        ' Standard error is swapped for a StringWriter on each pass and put back in Finally, so
        ' later tests write to the real one.
        Dim errScreen As TextWriter = Console.Error
        Try
            For Each blnAutoRun In {True, False}
                Dim screen As New StringWriter
                Console.SetError(screen)
                sai.gblnAutoRun = blnAutoRun
                sai.mtrnOracle = sai.mcnnMate.BeginTransaction()
                Assert.True(sai.FncSQL_write_Exec_No(strDelete))
                Assert.True(sai.FncSQL_write_Exec_No(strInsert))
                ' The repeated insert fails, and the Get then still finds the original memo, so
                ' the delete and insert before it were undone as well.
                Assert.False(sai.FncSQL_write_Exec_No(strInsert))
                Assert.True(sai.FncSAINYU_Get())
                Assert.Equal("memo H1", sai.mudtSAINYU(0).mstrMEMO)
                ' Only with gblnAutoRun False does the failed statement reach standard error; the
                ' error log gets it on both passes, as counted at 635.
                Assert.Equal(Not blnAutoRun, screen.ToString().Contains(",TEST," & strInsert))
            Next
        Finally
            Console.SetError(errScreen)
        End Try
        Assert.Equal(2, Split(fncLog("ERRLOG.txt"), ",TEST," & strInsert).Length - 1)
    End Sub

    <Fact>
    Sub AnyQuery_FillsTable_BadSQLFalse()
        Dim sai = fncOpen(910)
        subAdd(sai, 12, "H1", 0)
        Assert.True(sai.FncSQL_DataTable_EXEC("SELECT HINBAN FROM SAINYU WHERE KAISYA = 910"))
        Assert.Equal("H1", sai.mDBTable.Rows.Cast(Of DataRow).Single()("HINBAN"))
        Assert.Equal("H1", fncRow(sai, "SELECT HINBAN FROM SAINYU WHERE KAISYA = 910")("HINBAN"))
        ' A bad query gives False from both table calls, and each logs the SQL once after the
        ' program ID.
        Assert.False(sai.FncSQL_DataTable_EXEC("SELECT NOPE FROM SAINYU"))
        Assert.False(sai.FncSQL_DataTable1("SELECT NOPE FROM SAINYU", New DataTable))
        Assert.Equal(2, Split(fncLog("ERRLOG.txt"), ",TEST,SELECT NOPE FROM SAINYU").Length - 1)
    End Sub

    <Fact>
    Sub NewAndClearAll_OneClearedEntry()
        Dim sai As New mclsSAINYU
        ' A new object holds one entry whose strings are "", not Nothing.
        Assert.Equal(New mclsSAINYU.Data With {.mstrNDATE = "", .mstrMEMO = ""}, sai.mudtSAINYU.Single())
        sai.mudtSAINYU(0).mintKUBN = 4
        ReDim Preserve sai.mudtSAINYU(2)
        ' Clear_All cuts the array back to one cleared entry, dropping the two added above and the
        ' KUBN of 4.
        sai.subSAINYU_Clear_All()
        Assert.Equal(New mclsSAINYU.Data With {.mstrNDATE = "", .mstrMEMO = ""}, sai.mudtSAINYU.Single())
    End Sub

End Class
