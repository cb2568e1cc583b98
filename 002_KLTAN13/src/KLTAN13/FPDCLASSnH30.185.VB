Option Strict Off
Imports System.Data.SqlClient
Imports KLTAN13.CommonConst
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    Public Function FDNVIS052(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean


        Dim t As String = "05"
        Dim hyo As Integer = 0
        Dim SKEY() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNVIS052 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                Select Case SRTWK(i1, 4)
                    Case "V ", "V2", "V3", "V4", "V5"
                        If t = SRTWK(i1, 5) Then
                            If DSPFLG(SRTWK, i1) Then
                                If (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd")) Or _
                               (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                Else
                                    hyo = HYOU_SEARCH_FPD2("SRTWK", i1, "別表VS", SKEY)
                                    別表VS(hyo, 141) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")      'KB_BD_VH_01_01  
                                    別表VS(hyo, 142) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")      'KB_BD_VH_01_02  
                                    別表VS(hyo, 143) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")      'KB_BD_VH_01_03  
                                    別表VS(hyo, 144) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")      'KB_BD_VH_01_04  
                                    別表VS(hyo, 146) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")      'KB_BD_VH_01_09  
                                End If
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception

            Throw New Exception(" FDNVIS052 " + ex.Message, ex)
        End Try
        FDNVIS052 = True
    End Function
    Public Function FDNVIS073(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim t As String = "07"
        Dim hyo As Integer = 0
        Dim SKEY() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNVIS073 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                Select Case SRTWK(i1, 4)
                    Case "V ", "V2", "V3", "V4", "V5"
                        If t = SRTWK(i1, 5) Then
                            If DSPFLG(SRTWK, i1) Then
                                If (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd")) Or _
                                   (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                Else
                                    hyo = HYOU_SEARCH_FPD2("SRTWK", i1, "別表VS", SKEY)
                                    別表VS(hyo, 122) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")      'HD_CF_10_01
                                    別表VS(hyo, 123) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")      'HD_CF_10_02
                                    別表VS(hyo, 124) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")      'HD_CF_10_03
                                    別表VS(hyo, 125) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")      'HD_CF_10_04
                                    別表VS(hyo, 126) = If(CDbl(別表VS(hyo, 5)) = 0, Long.Parse(SRTWK(i1, 17)).ToString("000000000000"), 0)     'HD_CF_10_05
                                    別表VS(hyo, 127) = If(CDbl(別表VS(hyo, 5)) = 0, Long.Parse(SRTWK(i1, 18)).ToString("000000000000"), Long.Parse(SRTWK(i1, 17)).ToString("000000000000"))      'HD_CF_10_06
                                    別表VS(hyo, 129) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")      'HD_CF_10_08
                                    別表VS(hyo, 130) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")      'HD_CF_10_09
                                    別表VS(hyo, 155) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")      'HD_CF_10_0A
                                    別表VS(hyo, 11) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")      'KB_BD_01_01    
                                    別表VS(hyo, 22) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")      'KB_BD_02_01    
                                    別表VS(hyo, 34) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")      'KB_BD_03_01    
                                    別表VS(hyo, 46) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")      'KB_BD_04_01    
                                    別表VS(hyo, 58) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")      'KB_BD_05_01    
                                End If
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception
            Throw New Exception(" FDNVIS073 " + ex.Message, ex)
        End Try
        FDNVIS073 = True
    End Function

    Public Function FDNVIS083(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim t As String = "08"
        Dim hyo As Integer = 0
        Dim SKEY() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        FDNVIS083 = False
        Try

            For i1 As Integer = 0 To inBufCnt1
                Select Case SRTWK(i1, 4)
                    Case "V ", "V2", "V3", "V4", "V5"
                        If t = SRTWK(i1, 5) Then
                            If DSPFLG(SRTWK, i1) Then
                                If (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") < Date.Parse(g開始年度).ToString("yyyyMMdd")) Or _
                                       (Date.Parse(SRTWK(i1, 29)).ToString("yyyyMMdd") > Date.Parse(g終了年度).ToString("yyyyMMdd")) Then
                                Else
                                    hyo = HYOU_SEARCH_FPD2("SRTWK", i1, "別表VS", SKEY)
                                    別表VS(hyo, 152) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")      'HD_CF_20_01
                                    別表VS(hyo, 70) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")      'HD_CF_20_02
                                    別表VS(hyo, 81) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")      'HD_CF_20_03
                                    別表VS(hyo, 92) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")      'HD_CF_20_04
                                    別表VS(hyo, 103) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")      'HD_CF_20_05
                                    別表VS(hyo, 24) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")      'HD_CF_20_06
                                    別表VS(hyo, 36) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")      'HD_CF_20_07
                                    別表VS(hyo, 48) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")      'HD_CF_20_08
                                    別表VS(hyo, 60) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")      'HD_CF_20_09
                                    別表VS(hyo, 154) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")      'HD_CF_20_0A
                                    別表VS(hyo, 105) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")      'KB_BD_07_01    
                                    別表VS(hyo, 128) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")      'KB_BD_08_01    
                                    別表VS(hyo, 145) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")      'KB_BD_09_01    
                                End If
                            End If
                        End If
                End Select
            Next
        Catch ex As Exception
            Throw New Exception("FDNVIS083 " + ex.Message, ex)
        End Try
        FDNVIS083 = True
    End Function

End Class
End Namespace
