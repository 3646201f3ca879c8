''' <summary>
''' What a caller of clsSAINYU does: registers two entries for one maker, lists them, changes one,
''' reads it back and deletes the other, printing each result. SAINYU_CONNECTION names the server.
''' </summary>
Module Program

    Sub Main()
        Dim sai As New mclsSAINYU
        ' When SAINYU_CONNECTION is set it replaces the local default, and the connection string
        ' must be set before Open.
        sai.mcnnMate.ConnectionString = If(Environment.GetEnvironmentVariable("SAINYU_CONNECTION"),
                                           "Server=localhost;Database=SAINYU;User ID=sainyu;Password=sainyu")
        sai.mcnnMate.Open()
        ' Company, maker, program ID, terminal and person in charge are set once here, and only
        ' the item key changes per entry below.
        sai.mintKAISYA = 1
        sai.mintMAKER = 12
        sai.mstrPGMID = "EXAMPLE"
        sai.mintTNMTNO = 1
        sai.mlngTANTO = 1

        For Each strHINBAN In {"A-100", "A-200"}
            sai.mstrHINBAN = strHINBAN
            sai.mudtSAINYU(0).mstrNDATE = "202703"
            sai.mudtSAINYU(0).mstrMEMO = "restock " & strHINBAN
            ' An entry already stored is reported and left alone, so a second run prints "already
            ' there" for both items.
            If sai.FncSAINYU_Check() Then
                Console.WriteLine("register " & strHINBAN & ": already there")
            Else
                Console.WriteLine("register " & strHINBAN & ": " & sai.fncSAINYU_新規())
            End If
        Next

        Dim tbl As New DataTable
        ' Maker 12 to 12 and items from "" to "ZZZZZ" take in both entries, and the memo comes
        ' back in a column named MEMOE.
        Console.WriteLine("list maker 12: " & sai.FncSAINYU_To_DataTable_Get(tbl, 12, 12, "", "ZZZZZ"))
        For Each row As DataRow In tbl.Rows
            Console.WriteLine("  " & row("HINBAN").ToString() & " " & row("NDATE").ToString() & " " & row("MEMOE").ToString())
        Next

        sai.mstrHINBAN = "A-100"
        sai.mudtSAINYU(0).mstrNDATE = "202706"
        ' Only NDATE is flagged for the change, so MEMO keeps what was registered.
        sai.mbln有効(5) = True
        Console.WriteLine("change A-100: " & sai.fncSAINYU_変更())
        ' Clearing first means the values printed next can only come from the row read back.
        sai.subSAINYU_Clear_All()
        Console.WriteLine("get A-100: " & sai.FncSAINYU_Get() & ", " & sai.mudtSAINYU(0).mstrNDATE & " " & sai.mudtSAINYU(0).mstrMEMO)

        sai.mstrHINBAN = "A-200"
        Console.WriteLine("delete A-200: " & sai.fncSAINYU_削除())
        sai.mcnnMate.Close()
    End Sub

End Module
