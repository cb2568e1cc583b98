Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 配列 ARY_NM の行（0 列が空の行まで）を表 TBL_NM へ書く：CHKKEY の行を更新し、無ければ追加する。
    ''' 列名は WORK_SET の FDWFLD の並び（空の名前の列は書かない）。日付の列の空・"0" は NULL、
    ''' 金額の列の空は 0 とする。配列が作られていなければ（該当表なし）何もしない。
    ''' </summary>
    Private Function NEN_SI(ByVal PROC As String, ByVal ARY_NM As String, ByVal TBL_NM As String) As Boolean
        Dim KOMOKU() As String = Nothing
        Dim WK As Object = OBJ_SET(ARY_NM)
        Dim SQL As String = ""

        If WK Is Nothing Then
            Return True
        End If

        Try
            For ix As Integer = 0 To 40
                If FDWFLD(ix, 0) = ARY_NM Then
                    KOMOKU = FDWFLD(ix, 1).Split(",")
                    Exit For
                End If
            Next

            For I As Integer = 0 To WK.GetLength(0) - 1
                If WK(I, 0) = "" Then
                    Exit For
                End If

                Dim SETS As String = ""
                Dim COLS As String = ""
                Dim QS As String = ""
                Dim VALS As New List(Of Object)
                Dim CHKKEY As String = ""
                For J As Integer = 0 To KOMOKU.Length - 1
                    If KOMOKU(J) = "" Then
                        Continue For
                    End If
                    Dim V As Object = WK(I, J)
                    Select Case KOMOKU(J)
                        Case "NENDO", "TUKI", "CDATE", "FDATE"
                            If Trim(V & "") = "" Or Trim(V & "") = "0" Then V = Nothing
                        Case "CHKKEY"
                            CHKKEY = V
                        Case Else
                            If Trim(V & "") = "" Then V = "0"
                    End Select
                    SETS &= IIf(SETS = "", "", ",") & KOMOKU(J) & " = ?"
                    COLS &= IIf(COLS = "", "", ",") & KOMOKU(J)
                    QS &= IIf(QS = "", "?", ",?")
                    VALS.Add(V)
                Next

                SQL = "UPDATE " & TBL_NM & " SET " & SETS & " WHERE CHKKEY = ?"
                Dim UPD As New List(Of Object)(VALS)
                UPD.Add(CHKKEY)
                If db.ExecuteSql5(SQL, UPD.ToArray()) <= 0 Then
                    SQL = "INSERT INTO " & TBL_NM & " (" & COLS & ") VALUES (" & QS & ")"
                    db.ExecuteSql5(SQL, VALS.ToArray())
                End If
            Next
        Catch ex As Exception
            Throw New Exception(PROC & " " & ex.Message, ex)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' NENAS を NENA0 へ書く
    ''' </summary>
    Public Function DNASIA0() As Boolean
        Return NEN_SI("DNASIA0", "NENAS", "NENA0")
    End Function

    ''' <summary>
    ''' NENBS を NENB0 へ書く
    ''' </summary>
    Public Function DNBSIB0() As Boolean
        Return NEN_SI("DNBSIB0", "NENBS", "NENB0")
    End Function

    ''' <summary>
    ''' NENBS2 を NENB02 へ書く
    ''' </summary>
    Public Function DNBSIB02() As Boolean
        Return NEN_SI("DNBSIB02", "NENBS2", "NENB02")
    End Function

    ''' <summary>
    ''' NENBS県 を NENB県 へ書く
    ''' </summary>
    Public Function DNBSIB0K() As Boolean
        Return NEN_SI("DNBSIB0K", "NENBS県", "NENB県")
    End Function

    ''' <summary>
    ''' NENB2S を NENB2 へ書く
    ''' </summary>
    Public Function DNB2SIB2() As Boolean
        Return NEN_SI("DNB2SIB2", "NENB2S", "NENB2")
    End Function

    ''' <summary>
    ''' NENB3S を NENB3 へ書く
    ''' </summary>
    Public Function DNB3SIB3() As Boolean
        Return NEN_SI("DNB3SIB3", "NENB3S", "NENB3")
    End Function

    ''' <summary>
    ''' NENB4S を NENB4 へ書く
    ''' </summary>
    Public Function DNB4SIB3() As Boolean
        Return NEN_SI("DNB4SIB3", "NENB4S", "NENB4")
    End Function

    ''' <summary>
    ''' NENCS を NENC0 へ書く
    ''' </summary>
    Public Function DNCSIC0() As Boolean
        Return NEN_SI("DNCSIC0", "NENCS", "NENC0")
    End Function

    ''' <summary>
    ''' NENCS2 を NENC02 へ書く
    ''' </summary>
    Public Function DNCSIC2() As Boolean
        Return NEN_SI("DNCSIC2", "NENCS2", "NENC02")
    End Function

    ''' <summary>
    ''' NENCS3 を NENC03 へ書く
    ''' </summary>
    Public Function DNCSIC3() As Boolean
        Return NEN_SI("DNCSIC3", "NENCS3", "NENC03")
    End Function

    ''' <summary>
    ''' NENCS4 を NENC04 へ書く
    ''' </summary>
    Public Function DNCSIC4() As Boolean
        Return NEN_SI("DNCSIC4", "NENCS4", "NENC04")
    End Function

    ''' <summary>
    ''' NENCS5 を NENC05 へ書く
    ''' </summary>
    Public Function DNCSIC5() As Boolean
        Return NEN_SI("DNCSIC5", "NENCS5", "NENC05")
    End Function

    ''' <summary>
    ''' NENES を NENE0 へ書く
    ''' </summary>
    Public Function DNESIE0() As Boolean
        Return NEN_SI("DNESIE0", "NENES", "NENE0")
    End Function

    ''' <summary>
    ''' NENES県 を NENE県 へ書く
    ''' </summary>
    Public Function DNESIE0K() As Boolean
        Return NEN_SI("DNESIE0K", "NENES県", "NENE県")
    End Function

    ''' <summary>
    ''' NENE2S を NENE2 へ書く
    ''' </summary>
    Public Function DNE2SIE2() As Boolean
        Return NEN_SI("DNE2SIE2", "NENE2S", "NENE2")
    End Function

    ''' <summary>
    ''' NENE3S を NENE3 へ書く
    ''' </summary>
    Public Function DNE3SIE3() As Boolean
        Return NEN_SI("DNE3SIE3", "NENE3S", "NENE3")
    End Function

    ''' <summary>
    ''' NENFS を NENF0 へ書く
    ''' </summary>
    Public Function DNFSIF0() As Boolean
        Return NEN_SI("DNFSIF0", "NENFS", "NENF0")
    End Function

    ''' <summary>
    ''' NENFS2 を NENF02 へ書く
    ''' </summary>
    Public Function DNFSIF2() As Boolean
        Return NEN_SI("DNFSIF2", "NENFS2", "NENF02")
    End Function

    ''' <summary>
    ''' NENFS3 を NENF03 へ書く
    ''' </summary>
    Public Function DNFSIF3() As Boolean
        Return NEN_SI("DNFSIF3", "NENFS3", "NENF03")
    End Function

    ''' <summary>
    ''' NENFS4 を NENF04 へ書く
    ''' </summary>
    Public Function DNFSIF4() As Boolean
        Return NEN_SI("DNFSIF4", "NENFS4", "NENF04")
    End Function

    ''' <summary>
    ''' NENFS5 を NENF05 へ書く
    ''' </summary>
    Public Function DNFSIF5() As Boolean
        Return NEN_SI("DNFSIF5", "NENFS5", "NENF05")
    End Function

End Class
End Namespace
