Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Writes the leading rows of GETUCS5 into table GETUC05 as an upsert. For each row it first
    ''' runs an UPDATE matched on CHKKEY. When that call returns zero or less, it runs an INSERT
    ''' with the same values. Rows are taken top to bottom and stop at the first row whose column 0
    ''' is an empty string. Each row needs at least 115 columns (indexes 0 to 114). The function
    ''' either returns True after the loop or throws, so a caller never receives False.
    ''' </summary>
    Public Function DGCSIC5() As Boolean
        DGCSIC5 = False
        Try
            ' SqlWork is reset before each statement, so no text from an earlier row or from the
            ' UPDATE carries into the INSERT.
            Dim SqlWork As String = ""
            ' Only the first dimension of GETUCS5 is walked; the second dimension must already be
            ' wide enough for index 114.
            For zz = 0 To GETUCS5.GetLength(0) - 1
                ' An exactly empty column 0 marks the end of the filled rows, and later rows are
                ' never read even if they hold data. A column 0 made of spaces does not stop the
                ' loop; it reaches Date.Parse below, which throws.
                If GETUCS5(zz, 0) = "" Then
                    Exit For
                End If
                ' Row filter. The month is the two characters at offset 4 of column 1 formatted as
                ' yyyyMMdd, compared with 6 as a number. For months 6 to 12, column 0 must fall in
                ' the same calendar year as column 1. For months 1 to 5, column 0's year must
                ' equal the year of the date HIdukeWA returns for column 1 with -1 and "Y".
                ' Example: column 1 of 2023/07/15 gives "07", and 7 >= 6, so column 0 must be in
                ' 2023. And and Or do not short-circuit, so every parse and the HIdukeWA call run
                ' for each row. Rows that fail the filter are skipped without any statement.
                If (Date.Parse(GETUCS5(zz, 1)).ToString("yyyyMMdd").ToString.Substring(4, 2) >= 6 And
                      Date.Parse(GETUCS5(zz, 0)).ToString("yyyy").ToString = Date.Parse(GETUCS5(zz, 1)).ToString("yyyy").ToString) Or
                   (Date.Parse(GETUCS5(zz, 1)).ToString("yyyyMMdd").ToString.Substring(4, 2) < 6 And
                      Date.Parse(GETUCS5(zz, 0)).ToString("yyyy").ToString = Date.Parse(HIdukeWA(Date.Parse(GETUCS5(zz, 1)), -1, "Y")).ToString("yyyy").ToString) Then
                    ' Every column of the row is rewritten, including CHKKEY with the same value
                    ' it is matched on, so an existing row keeps its key.
                    SqlWork = ""
                    SqlWork = SqlWork & "UPDATE GETUC05"
                    SqlWork = SqlWork & "   SET "
                    ' Only columns 0, 1, 113 and 114 can become SQL null. Blank after trimming, or
                    ' the text "0", gives null; anything else is wrapped in single quotes
                    ' untrimmed.
                    SqlWork = SqlWork & "NENDO = " & If(GETUCS5(zz, 0).Trim = "" Or GETUCS5(zz, 0).Trim = "0", "null", "'" & GETUCS5(zz, 0) & "'")
                    SqlWork = SqlWork & ",TUKI = " & If(GETUCS5(zz, 1).Trim = "" Or GETUCS5(zz, 1).Trim = "0", "null", "'" & GETUCS5(zz, 1) & "'")
                    ' Columns 2, 3, 4, SEL and the 106 G0C values go into the statement without
                    ' quotes, so each must already be a valid SQL literal. An empty entry leaves
                    ' nothing after the equals sign, which is not valid SQL.
                    SqlWork = SqlWork & ",TCD = " & GETUCS5(zz, 2)
                    SqlWork = SqlWork & ",HCD = " & GETUCS5(zz, 3)
                    SqlWork = SqlWork & ",DIV = " & GETUCS5(zz, 4)
                    ' CHKKEY is always quoted and never turned into null, unlike columns 0, 1, 113
                    ' and 114.
                    SqlWork = SqlWork & ",CHKKEY =  '" & GETUCS5(zz, 5) & "'"
                    ' SEL, CDATE and FDATE come from the end of the row (indexes 112 to 114) but
                    ' are written before the G0C columns, so array order and column order differ
                    ' here.
                    SqlWork = SqlWork & ",SEL = " & GETUCS5(zz, 112)
                    SqlWork = SqlWork & ",CDATE = " & If(GETUCS5(zz, 113).Trim = "" Or GETUCS5(zz, 113).Trim = "0", "null", "'" & GETUCS5(zz, 113) & "'")
                    SqlWork = SqlWork & ",FDATE = " & If(GETUCS5(zz, 114).Trim = "" Or GETUCS5(zz, 114).Trim = "0", "null", "'" & GETUCS5(zz, 114) & "'")
                    ' Array columns 6 to 76 map in order to G0C510 to G0C580 with an offset of
                    ' 504: column 6 is G0C510 and column 76 is G0C580.
                    SqlWork = SqlWork & ",G0C510 = " & GETUCS5(zz, 6)
                    SqlWork = SqlWork & ",G0C511 = " & GETUCS5(zz, 7)
                    SqlWork = SqlWork & ",G0C512 = " & GETUCS5(zz, 8)
                    SqlWork = SqlWork & ",G0C513 = " & GETUCS5(zz, 9)
                    SqlWork = SqlWork & ",G0C514 = " & GETUCS5(zz, 10)
                    SqlWork = SqlWork & ",G0C515 = " & GETUCS5(zz, 11)
                    SqlWork = SqlWork & ",G0C516 = " & GETUCS5(zz, 12)
                    SqlWork = SqlWork & ",G0C517 = " & GETUCS5(zz, 13)
                    SqlWork = SqlWork & ",G0C518 = " & GETUCS5(zz, 14)
                    SqlWork = SqlWork & ",G0C519 = " & GETUCS5(zz, 15)
                    SqlWork = SqlWork & ",G0C520 = " & GETUCS5(zz, 16)
                    SqlWork = SqlWork & ",G0C521 = " & GETUCS5(zz, 17)
                    SqlWork = SqlWork & ",G0C522 = " & GETUCS5(zz, 18)
                    SqlWork = SqlWork & ",G0C523 = " & GETUCS5(zz, 19)
                    SqlWork = SqlWork & ",G0C524 = " & GETUCS5(zz, 20)
                    SqlWork = SqlWork & ",G0C525 = " & GETUCS5(zz, 21)
                    SqlWork = SqlWork & ",G0C526 = " & GETUCS5(zz, 22)
                    SqlWork = SqlWork & ",G0C527 = " & GETUCS5(zz, 23)
                    SqlWork = SqlWork & ",G0C528 = " & GETUCS5(zz, 24)
                    SqlWork = SqlWork & ",G0C529 = " & GETUCS5(zz, 25)
                    SqlWork = SqlWork & ",G0C530 = " & GETUCS5(zz, 26)
                    SqlWork = SqlWork & ",G0C531 = " & GETUCS5(zz, 27)
                    SqlWork = SqlWork & ",G0C532 = " & GETUCS5(zz, 28)
                    SqlWork = SqlWork & ",G0C533 = " & GETUCS5(zz, 29)
                    SqlWork = SqlWork & ",G0C534 = " & GETUCS5(zz, 30)
                    SqlWork = SqlWork & ",G0C535 = " & GETUCS5(zz, 31)
                    SqlWork = SqlWork & ",G0C536 = " & GETUCS5(zz, 32)
                    SqlWork = SqlWork & ",G0C537 = " & GETUCS5(zz, 33)
                    SqlWork = SqlWork & ",G0C538 = " & GETUCS5(zz, 34)
                    SqlWork = SqlWork & ",G0C539 = " & GETUCS5(zz, 35)
                    SqlWork = SqlWork & ",G0C540 = " & GETUCS5(zz, 36)
                    SqlWork = SqlWork & ",G0C541 = " & GETUCS5(zz, 37)
                    SqlWork = SqlWork & ",G0C542 = " & GETUCS5(zz, 38)
                    SqlWork = SqlWork & ",G0C543 = " & GETUCS5(zz, 39)
                    SqlWork = SqlWork & ",G0C544 = " & GETUCS5(zz, 40)
                    SqlWork = SqlWork & ",G0C545 = " & GETUCS5(zz, 41)
                    SqlWork = SqlWork & ",G0C546 = " & GETUCS5(zz, 42)
                    SqlWork = SqlWork & ",G0C547 = " & GETUCS5(zz, 43)
                    SqlWork = SqlWork & ",G0C548 = " & GETUCS5(zz, 44)
                    SqlWork = SqlWork & ",G0C549 = " & GETUCS5(zz, 45)
                    SqlWork = SqlWork & ",G0C550 = " & GETUCS5(zz, 46)
                    SqlWork = SqlWork & ",G0C551 = " & GETUCS5(zz, 47)
                    SqlWork = SqlWork & ",G0C552 = " & GETUCS5(zz, 48)
                    SqlWork = SqlWork & ",G0C553 = " & GETUCS5(zz, 49)
                    SqlWork = SqlWork & ",G0C554 = " & GETUCS5(zz, 50)
                    SqlWork = SqlWork & ",G0C555 = " & GETUCS5(zz, 51)
                    SqlWork = SqlWork & ",G0C556 = " & GETUCS5(zz, 52)
                    SqlWork = SqlWork & ",G0C557 = " & GETUCS5(zz, 53)
                    SqlWork = SqlWork & ",G0C558 = " & GETUCS5(zz, 54)
                    SqlWork = SqlWork & ",G0C559 = " & GETUCS5(zz, 55)
                    SqlWork = SqlWork & ",G0C560 = " & GETUCS5(zz, 56)
                    SqlWork = SqlWork & ",G0C561 = " & GETUCS5(zz, 57)
                    SqlWork = SqlWork & ",G0C562 = " & GETUCS5(zz, 58)
                    SqlWork = SqlWork & ",G0C563 = " & GETUCS5(zz, 59)
                    SqlWork = SqlWork & ",G0C564 = " & GETUCS5(zz, 60)
                    SqlWork = SqlWork & ",G0C565 = " & GETUCS5(zz, 61)
                    SqlWork = SqlWork & ",G0C566 = " & GETUCS5(zz, 62)
                    SqlWork = SqlWork & ",G0C567 = " & GETUCS5(zz, 63)
                    SqlWork = SqlWork & ",G0C568 = " & GETUCS5(zz, 64)
                    SqlWork = SqlWork & ",G0C569 = " & GETUCS5(zz, 65)
                    SqlWork = SqlWork & ",G0C570 = " & GETUCS5(zz, 66)
                    SqlWork = SqlWork & ",G0C571 = " & GETUCS5(zz, 67)
                    SqlWork = SqlWork & ",G0C572 = " & GETUCS5(zz, 68)
                    SqlWork = SqlWork & ",G0C573 = " & GETUCS5(zz, 69)
                    SqlWork = SqlWork & ",G0C574 = " & GETUCS5(zz, 70)
                    SqlWork = SqlWork & ",G0C575 = " & GETUCS5(zz, 71)
                    SqlWork = SqlWork & ",G0C576 = " & GETUCS5(zz, 72)
                    SqlWork = SqlWork & ",G0C577 = " & GETUCS5(zz, 73)
                    SqlWork = SqlWork & ",G0C578 = " & GETUCS5(zz, 74)
                    SqlWork = SqlWork & ",G0C579 = " & GETUCS5(zz, 75)
                    SqlWork = SqlWork & ",G0C580 = " & GETUCS5(zz, 76)
                    ' The numbering jumps here. Array columns 77 to 111 map to G0C597 to G0C631
                    ' with an offset of 520, so this method never writes G0C581 to G0C596.
                    SqlWork = SqlWork & ",G0C597 = " & GETUCS5(zz, 77)
                    SqlWork = SqlWork & ",G0C598 = " & GETUCS5(zz, 78)
                    SqlWork = SqlWork & ",G0C599 = " & GETUCS5(zz, 79)
                    SqlWork = SqlWork & ",G0C600 = " & GETUCS5(zz, 80)
                    SqlWork = SqlWork & ",G0C601 = " & GETUCS5(zz, 81)
                    SqlWork = SqlWork & ",G0C602 = " & GETUCS5(zz, 82)
                    SqlWork = SqlWork & ",G0C603 = " & GETUCS5(zz, 83)
                    SqlWork = SqlWork & ",G0C604 = " & GETUCS5(zz, 84)
                    SqlWork = SqlWork & ",G0C605 = " & GETUCS5(zz, 85)
                    SqlWork = SqlWork & ",G0C606 = " & GETUCS5(zz, 86)
                    SqlWork = SqlWork & ",G0C607 = " & GETUCS5(zz, 87)
                    SqlWork = SqlWork & ",G0C608 = " & GETUCS5(zz, 88)
                    SqlWork = SqlWork & ",G0C609 = " & GETUCS5(zz, 89)
                    SqlWork = SqlWork & ",G0C610 = " & GETUCS5(zz, 90)
                    SqlWork = SqlWork & ",G0C611 = " & GETUCS5(zz, 91)
                    SqlWork = SqlWork & ",G0C612 = " & GETUCS5(zz, 92)
                    SqlWork = SqlWork & ",G0C613 = " & GETUCS5(zz, 93)
                    SqlWork = SqlWork & ",G0C614 = " & GETUCS5(zz, 94)
                    SqlWork = SqlWork & ",G0C615 = " & GETUCS5(zz, 95)
                    SqlWork = SqlWork & ",G0C616 = " & GETUCS5(zz, 96)
                    SqlWork = SqlWork & ",G0C617 = " & GETUCS5(zz, 97)
                    SqlWork = SqlWork & ",G0C618 = " & GETUCS5(zz, 98)
                    SqlWork = SqlWork & ",G0C619 = " & GETUCS5(zz, 99)
                    SqlWork = SqlWork & ",G0C620 = " & GETUCS5(zz, 100)
                    SqlWork = SqlWork & ",G0C621 = " & GETUCS5(zz, 101)
                    SqlWork = SqlWork & ",G0C622 = " & GETUCS5(zz, 102)
                    SqlWork = SqlWork & ",G0C623 = " & GETUCS5(zz, 103)
                    SqlWork = SqlWork & ",G0C624 = " & GETUCS5(zz, 104)
                    SqlWork = SqlWork & ",G0C625 = " & GETUCS5(zz, 105)
                    SqlWork = SqlWork & ",G0C626 = " & GETUCS5(zz, 106)
                    SqlWork = SqlWork & ",G0C627 = " & GETUCS5(zz, 107)
                    SqlWork = SqlWork & ",G0C628 = " & GETUCS5(zz, 108)
                    SqlWork = SqlWork & ",G0C629 = " & GETUCS5(zz, 109)
                    SqlWork = SqlWork & ",G0C630 = " & GETUCS5(zz, 110)
                    SqlWork = SqlWork & ",G0C631 = " & GETUCS5(zz, 111)
                    ' The WHERE clause matches on CHKKEY alone, so column 5 must single out the
                    ' intended table row; every row sharing that key receives the same values.
                    SqlWork = SqlWork & " WHERE "
                    SqlWork = SqlWork & "CHKKEY = '" & GETUCS5(zz, 5) & "'"
                    ' The UPDATE result is converted with CInt. Zero or below sends the row to the
                    ' INSERT branch, and a positive result skips it.
                    If CInt(db.ExecuteSql5(SqlWork)) <= 0 Then
                        SqlWork = ""
                        ' The INSERT column list follows the SET list: the nine leading columns,
                        ' then G0C510 to G0C580, then G0C597 to G0C631. Adding or moving a column
                        ' means changing the SET list, this column list and the value list
                        ' together, or values land in the wrong columns.
                        SqlWork = SqlWork & "Insert Into GETUC05"
                        SqlWork = SqlWork & "  ("
                        SqlWork = SqlWork & "NENDO"
                        SqlWork = SqlWork & ",TUKI"
                        SqlWork = SqlWork & ",TCD"
                        SqlWork = SqlWork & ",HCD"
                        SqlWork = SqlWork & ",DIV"
                        SqlWork = SqlWork & ",CHKKEY"
                        SqlWork = SqlWork & ",SEL"
                        SqlWork = SqlWork & ",CDATE"
                        SqlWork = SqlWork & ",FDATE"
                        SqlWork = SqlWork & ",G0C510"
                        SqlWork = SqlWork & ",G0C511"
                        SqlWork = SqlWork & ",G0C512"
                        SqlWork = SqlWork & ",G0C513"
                        SqlWork = SqlWork & ",G0C514"
                        SqlWork = SqlWork & ",G0C515"
                        SqlWork = SqlWork & ",G0C516"
                        SqlWork = SqlWork & ",G0C517"
                        SqlWork = SqlWork & ",G0C518"
                        SqlWork = SqlWork & ",G0C519"
                        SqlWork = SqlWork & ",G0C520"
                        SqlWork = SqlWork & ",G0C521"
                        SqlWork = SqlWork & ",G0C522"
                        SqlWork = SqlWork & ",G0C523"
                        SqlWork = SqlWork & ",G0C524"
                        SqlWork = SqlWork & ",G0C525"
                        SqlWork = SqlWork & ",G0C526"
                        SqlWork = SqlWork & ",G0C527"
                        SqlWork = SqlWork & ",G0C528"
                        SqlWork = SqlWork & ",G0C529"
                        SqlWork = SqlWork & ",G0C530"
                        SqlWork = SqlWork & ",G0C531"
                        SqlWork = SqlWork & ",G0C532"
                        SqlWork = SqlWork & ",G0C533"
                        SqlWork = SqlWork & ",G0C534"
                        SqlWork = SqlWork & ",G0C535"
                        SqlWork = SqlWork & ",G0C536"
                        SqlWork = SqlWork & ",G0C537"
                        SqlWork = SqlWork & ",G0C538"
                        SqlWork = SqlWork & ",G0C539"
                        SqlWork = SqlWork & ",G0C540"
                        SqlWork = SqlWork & ",G0C541"
                        SqlWork = SqlWork & ",G0C542"
                        SqlWork = SqlWork & ",G0C543"
                        SqlWork = SqlWork & ",G0C544"
                        SqlWork = SqlWork & ",G0C545"
                        SqlWork = SqlWork & ",G0C546"
                        SqlWork = SqlWork & ",G0C547"
                        SqlWork = SqlWork & ",G0C548"
                        SqlWork = SqlWork & ",G0C549"
                        SqlWork = SqlWork & ",G0C550"
                        SqlWork = SqlWork & ",G0C551"
                        SqlWork = SqlWork & ",G0C552"
                        SqlWork = SqlWork & ",G0C553"
                        SqlWork = SqlWork & ",G0C554"
                        SqlWork = SqlWork & ",G0C555"
                        SqlWork = SqlWork & ",G0C556"
                        SqlWork = SqlWork & ",G0C557"
                        SqlWork = SqlWork & ",G0C558"
                        SqlWork = SqlWork & ",G0C559"
                        SqlWork = SqlWork & ",G0C560"
                        SqlWork = SqlWork & ",G0C561"
                        SqlWork = SqlWork & ",G0C562"
                        SqlWork = SqlWork & ",G0C563"
                        SqlWork = SqlWork & ",G0C564"
                        SqlWork = SqlWork & ",G0C565"
                        SqlWork = SqlWork & ",G0C566"
                        SqlWork = SqlWork & ",G0C567"
                        SqlWork = SqlWork & ",G0C568"
                        SqlWork = SqlWork & ",G0C569"
                        SqlWork = SqlWork & ",G0C570"
                        SqlWork = SqlWork & ",G0C571"
                        SqlWork = SqlWork & ",G0C572"
                        SqlWork = SqlWork & ",G0C573"
                        SqlWork = SqlWork & ",G0C574"
                        SqlWork = SqlWork & ",G0C575"
                        SqlWork = SqlWork & ",G0C576"
                        SqlWork = SqlWork & ",G0C577"
                        SqlWork = SqlWork & ",G0C578"
                        SqlWork = SqlWork & ",G0C579"
                        SqlWork = SqlWork & ",G0C580"
                        SqlWork = SqlWork & ",G0C597"
                        SqlWork = SqlWork & ",G0C598"
                        SqlWork = SqlWork & ",G0C599"
                        SqlWork = SqlWork & ",G0C600"
                        SqlWork = SqlWork & ",G0C601"
                        SqlWork = SqlWork & ",G0C602"
                        SqlWork = SqlWork & ",G0C603"
                        SqlWork = SqlWork & ",G0C604"
                        SqlWork = SqlWork & ",G0C605"
                        SqlWork = SqlWork & ",G0C606"
                        SqlWork = SqlWork & ",G0C607"
                        SqlWork = SqlWork & ",G0C608"
                        SqlWork = SqlWork & ",G0C609"
                        SqlWork = SqlWork & ",G0C610"
                        SqlWork = SqlWork & ",G0C611"
                        SqlWork = SqlWork & ",G0C612"
                        SqlWork = SqlWork & ",G0C613"
                        SqlWork = SqlWork & ",G0C614"
                        SqlWork = SqlWork & ",G0C615"
                        SqlWork = SqlWork & ",G0C616"
                        SqlWork = SqlWork & ",G0C617"
                        SqlWork = SqlWork & ",G0C618"
                        SqlWork = SqlWork & ",G0C619"
                        SqlWork = SqlWork & ",G0C620"
                        SqlWork = SqlWork & ",G0C621"
                        SqlWork = SqlWork & ",G0C622"
                        SqlWork = SqlWork & ",G0C623"
                        SqlWork = SqlWork & ",G0C624"
                        SqlWork = SqlWork & ",G0C625"
                        SqlWork = SqlWork & ",G0C626"
                        SqlWork = SqlWork & ",G0C627"
                        SqlWork = SqlWork & ",G0C628"
                        SqlWork = SqlWork & ",G0C629"
                        SqlWork = SqlWork & ",G0C630"
                        SqlWork = SqlWork & ",G0C631"
                        SqlWork = SqlWork & ") Values  ("
                        ' The values repeat the UPDATE's conversions: null for blank or "0" in
                        ' columns 0, 1, 113 and 114, quotes around those and column 5, and raw
                        ' text for the rest. Index order 0 to 5, then 112 to 114, then 6 to 111
                        ' mirrors the column list.
                        SqlWork = SqlWork & If(GETUCS5(zz, 0).Trim = "" Or GETUCS5(zz, 0).Trim = "0", "null", "'" & GETUCS5(zz, 0) & "'")
                        SqlWork = SqlWork & "," & If(GETUCS5(zz, 1).Trim = "" Or GETUCS5(zz, 1).Trim = "0", "null", "'" & GETUCS5(zz, 1) & "'")
                        SqlWork = SqlWork & "," & GETUCS5(zz, 2)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 3)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 4)
                        SqlWork = SqlWork & ", '" & GETUCS5(zz, 5) & "'"
                        ' Index 112 fills SEL, the seventh listed column, and 113 and 114 follow
                        ' as CDATE and FDATE before the G0C values resume at index 6.
                        SqlWork = SqlWork & "," & GETUCS5(zz, 112)
                        SqlWork = SqlWork & "," & If(GETUCS5(zz, 113).Trim = "" Or GETUCS5(zz, 113).Trim = "0", "null", "'" & GETUCS5(zz, 113) & "'")
                        SqlWork = SqlWork & "," & If(GETUCS5(zz, 114).Trim = "" Or GETUCS5(zz, 114).Trim = "0", "null", "'" & GETUCS5(zz, 114) & "'")
                        SqlWork = SqlWork & "," & GETUCS5(zz, 6)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 7)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 8)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 9)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 10)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 11)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 12)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 13)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 14)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 15)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 16)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 17)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 18)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 19)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 20)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 21)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 22)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 23)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 24)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 25)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 26)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 27)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 28)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 29)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 30)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 31)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 32)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 33)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 34)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 35)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 36)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 37)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 38)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 39)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 40)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 41)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 42)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 43)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 44)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 45)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 46)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 47)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 48)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 49)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 50)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 51)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 52)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 53)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 54)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 55)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 56)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 57)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 58)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 59)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 60)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 61)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 62)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 63)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 64)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 65)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 66)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 67)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 68)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 69)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 70)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 71)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 72)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 73)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 74)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 75)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 76)
                        ' Index 77 is the first value for G0C597, matching the jump in the column
                        ' list.
                        SqlWork = SqlWork & "," & GETUCS5(zz, 77)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 78)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 79)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 80)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 81)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 82)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 83)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 84)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 85)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 86)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 87)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 88)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 89)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 90)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 91)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 92)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 93)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 94)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 95)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 96)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 97)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 98)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 99)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 100)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 101)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 102)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 103)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 104)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 105)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 106)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 107)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 108)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 109)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 110)
                        SqlWork = SqlWork & "," & GETUCS5(zz, 111)
                        SqlWork = SqlWork & ")"
                        ' The INSERT's result is not checked; only an exception stops the loop.
                        db.ExecuteSql5(SqlWork)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner one. Rows written earlier in the loop are not undone here, so a failure
            ' partway can leave GETUC05 holding only the first rows of the array.
            Throw New Exception("DGCSIC5 " & ex.Message, ex)
        End Try
        ' Reached only when every row up to the stop marker went through without an exception.
        DGCSIC5 = True
    End Function

    ''' <summary>
    ''' Copies selected rows of SRTWK into GETUES, packed from row 0. A row is kept when column 4
    ''' equals "E " (with a trailing space), column 5 equals "01", DSPFLG accepts it, and column 30
    ''' lies from g開始年月 to g終了年月 inclusive. Each output row gets dates, zero-padded codes, a
    ''' composite key, fixed markers, today's date and fifteen 12-digit amount fields. The function
    ''' returns True or throws, never False.
    ''' </summary>
    Public Function DGEIS01(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' gCode and sCode are compared with SRTWK columns 4 and 5 by plain equality, so the data
        ' must carry the same trailing space in "E ".
        Dim gCode As String = "E "
        Dim sCode As String = "01"
        ' pageLine is the next GETUES row to fill. It advances only for kept rows, so output rows
        ' have no gaps while source indexes may skip.
        Dim pageLine As Integer = 0

        ' ReDim without Preserve discards what GETUES held and resizes it to inBufCnt1 + 1 rows of
        ' 261 columns. Output rows can never outnumber the SRTWK rows read, so pageLine stays in
        ' range.
        ReDim GETUES(inBufCnt1, 260)

        DGEIS01 = False
        Try

            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If

            ' The upper bound is inclusive, so SRTWK must have at least inBufCnt1 + 1 rows.
            For ix = 0 To inBufCnt1
                If gCode = SRTWK(ix, 4) Then
                    If sCode = SRTWK(ix, 5) Then
                        If DSPFLG(SRTWK, ix) Then
                            ' Column 30 is compared with both bounds as text, not as dates. It and
                            ' the two arguments must share one format whose text order matches
                            ' time order, and a value equal to either bound is kept.
                            If Not (SRTWK(ix, 30) < g開始年月 Or SRTWK(ix, 30) > g終了年月) Then

                                ' Columns 29 and 30 are converted to Date implicitly; text that
                                ' does not convert throws and ends the whole run through the
                                ' Catch.
                                Dim wkDateF As Date = SRTWK(ix, 29)
                                Dim wkDateT As Date = SRTWK(ix, 30)

                                '内訳書Ｆに残す年月取得

                                GETUES(pageLine, 0) = SRTWK(ix, 29)
                                ' Columns 0 and 1 keep the source text of SRTWK columns 29 and 30
                                ' unchanged; only the key in column 5 uses their converted Date
                                ' values.
                                GETUES(pageLine, 1) = SRTWK(ix, 30)
                                ' Codes are padded to fixed widths: "5" becomes "05" and "12"
                                ' becomes "012". Non-numeric text makes Integer.Parse throw.
                                GETUES(pageLine, 2) = Integer.Parse(SRTWK(ix, 2)).ToString("00").ToString
                                GETUES(pageLine, 3) = Integer.Parse(SRTWK(ix, 3)).ToString("000").ToString
                                ' The key joins the year of column 29, the year and month of
                                ' column 30, the raw unpadded SRTWK columns 2 and 3, and "00".
                                ' Example: 2023/04/01, 2024/03/31, "5" and "12" give "2023" &
                                ' "202403" & "5" & "12" & "00" = "202320240351200". Because
                                ' columns 2 and 3 are not padded here, source values "05" and "5"
                                ' give different keys even though GETUES column 2 is "05" for
                                ' both.
                                GETUES(pageLine, 5) = wkDateF.ToString("yyyy").ToString & wkDateT.ToString("yyyyMM").ToString & SRTWK(ix, 2) & SRTWK(ix, 3) & "00"
                                ' Column 4 is fixed at "00" and column 135 at "0" for every row
                                ' this method writes.
                                GETUES(pageLine, 4) = "00"
                                GETUES(pageLine, 135) = "0"
                                ' Column 136 takes today's date, so runs on different days produce
                                ' different rows from the same input.
                                GETUES(pageLine, 136) = Date.Today
                                ' When trimmed SRTWK column 7 is not blank, it is prefixed with
                                ' "20", so "23" becomes "2023"; a blank value gives an empty
                                ' string.
                                GETUES(pageLine, 137) = IIf(SRTWK(ix, 7).Trim <> "", "20" & SRTWK(ix, 7).Trim, "")
                                ' Each amount is parsed as Long and padded to at least 12 digits,
                                ' so 1234 becomes "000000001234". A negative value keeps its sign
                                ' in front, so -5 becomes "-000000000005", one character longer.
                                ' Empty or non-numeric text throws.
                                GETUES(pageLine, 6) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString '売上金額（売掛）
                                GETUES(pageLine, 7) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString '輸出金額
                                GETUES(pageLine, 8) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString '外貨建輸出
                                GETUES(pageLine, 9) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString '内国消費税
                                GETUES(pageLine, 10) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString '仮受消費税
                                GETUES(pageLine, 11) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString '非課税等金額
                                GETUES(pageLine, 12) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString '免税等金額
                                GETUES(pageLine, 13) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString '課税部分金額
                                GETUES(pageLine, 14) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString '返品等の対価金額
                                GETUES(pageLine, 15) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString '内国消費税額
                                GETUES(pageLine, 16) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString '返品等の対価に係る消費税
                                GETUES(pageLine, 17) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString '返品に係る消費税
                                GETUES(pageLine, 18) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString '貸倒れに係る消費税
                                GETUES(pageLine, 19) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString '課税仕入（原価）-消費無
                                GETUES(pageLine, 20) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString '課税対象額に対する消費税額
                                ' pageLine advances only after the whole row is written, so a
                                ' throw midway leaves a partly filled row at that index.
                                pageLine += 1

                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The message is wrapped the same way as in DGCSIC5. GETUES rows filled before the
            ' failure, including any partly filled one, remain in the array.
            Throw New Exception("DGEIS01 " & ex.Message, ex)
        End Try
        ' Reached only when every SRTWK row up to inBufCnt1 was examined without an exception.
        DGEIS01 = True
    End Function
End Class
End Namespace
