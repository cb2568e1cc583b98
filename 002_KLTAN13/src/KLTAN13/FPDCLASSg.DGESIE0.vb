Imports System.Data.SqlClient
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "集計ETC FUNCTION"

    '   (3)DBマスター参照
    Public Function DGESIE0() As Boolean

        ' 返り値
        DGESIE0 = False
        Try
            Dim WW_SQL As String = ""
            For i As Integer = 0 To GETUES.GetLength(0) - 1
                Dim WW_G0E003 As Integer = GETUES(i, 3)
                Dim WW_G0E052 As Long = GETUES(i, 53)
                Dim WW_G0E137 As Long = GETUES(i, 95)
                Dim WW_G0E054 As Long = GETUES(i, 54)
                Dim WW_G0E058 As Long = GETUES(i, 58)
                Dim WW_G0E138 As Long = GETUES(i, 96)
                Dim WW_G0E059 As Long = GETUES(i, 59)
                Dim WW_G0E063 As Long = GETUES(i, 63)
                Dim WW_G0E139 As Long = GETUES(i, 97)
                Dim WW_G0E064 As Long = GETUES(i, 64)
                If GETUES(i, 0) = "" Then
                    Exit For
                End If
                If (DateTime.Parse(GETUES(i, 1)).ToString("yyyyMMdd").ToString.Substring(4, 2) >= 4 And DateTime.Parse(GETUES(i, 0)).ToString("yyyy").ToString = DateTime.Parse(GETUES(i, 1)).ToString("yyyy").ToString) _
                    Or (DateTime.Parse(GETUES(i, 1)).ToString("yyyyMMdd").ToString.Substring(4, 2) < 6 And DateTime.Parse(GETUES(i, 0)).ToString("yyyy").ToString = DateTime.Parse(HIdukeWA(DateTime.Parse(GETUES(i, 1)), -1, "Y")).ToString("yyyy").ToString) Then
                Else
                    Continue For
                End If

                WW_SQL = ""
                WW_SQL += "UPDATE GETUE0"
                WW_SQL += "   SET "

                '--NENDO As NVARCHAR(4) 
                WW_SQL += "NENDO = " + If(GETUES(i, 0).Trim = "" Or GETUES(i, 0).Trim = "0", "null", "'" & GETUES(i, 0) & "'")
                '--TUKI As NVARCHAR(2) 
                WW_SQL += ",TUKI = " + If(GETUES(i, 1).Trim = "" Or GETUES(i, 1).Trim = "0", "null", "'" & GETUES(i, 1) & "'")
                '--TCD As NVARCHAR(6) 
                WW_SQL += ",TCD = '" & GETUES(i, 2) & "'"
                '--HCD As Integer 
                WW_SQL += ",HCD = " + GETUES(i, 3)
                '--DIV As NVARCHAR(1) 
                WW_SQL += ",DIV = '" & GETUES(i, 4) & "'"
                '--CHKKEY As NVARCHAR(13) 
                WW_SQL += ",CHKKEY =  '" & GETUES(i, 5) & "'"
                '--SEL As Integer
                WW_SQL += ",SEL = " + GETUES(i, 135)
                '--CDATE As NVARCHAR(17) 
                WW_SQL += ",CDATE = " + If(GETUES(i, 136).Trim = "" Or GETUES(i, 136).Trim = "0", "null", "'" & GETUES(i, 136) & "'")
                '--FDATE As NVARCHAR(17) 
                WW_SQL += ",FDATE = " + If(GETUES(i, 137).Trim = "" Or GETUES(i, 137).Trim = "0", "null", "'" & GETUES(i, 137) & "'")
                '--G0E001 As Integer 
                WW_SQL += ",G0E001 = " + GETUES(i, 6)
                '--G0E002 As Integer 
                WW_SQL += ",G0E002 = " + GETUES(i, 7)
                '--G0E003 As Integer 
                WW_SQL += ",G0E003 = " + GETUES(i, 8)
                '--G0E004 As Integer 
                WW_SQL += ",G0E004 = " + GETUES(i, 9)
                '--G0E005 As Integer 
                WW_SQL += ",G0E005 = " + GETUES(i, 10)
                '--G0E006 As Integer 
                WW_SQL += ",G0E006 = " + GETUES(i, 11)
                '--G0E007 As Integer 
                WW_SQL += ",G0E007 = " + GETUES(i, 12)
                '--G0E008 As Integer 
                WW_SQL += ",G0E008 = " + GETUES(i, 13)
                '--G0E009 As Integer 
                WW_SQL += ",G0E009 = " + GETUES(i, 14)
                '--G0E010 As Integer 
                WW_SQL += ",G0E010 = " + GETUES(i, 15)
                '--G0E011 As Integer 
                WW_SQL += ",G0E011 = " + GETUES(i, 16)
                '--G0E012 As Integer 
                WW_SQL += ",G0E012 = " + GETUES(i, 17)
                '--G0E013 As Integer 
                WW_SQL += ",G0E013 = " + GETUES(i, 18)
                '--G0E014 As Integer 
                WW_SQL += ",G0E014 = " + GETUES(i, 19)
                '--G0E015 As Integer 
                WW_SQL += ",G0E015 = " + GETUES(i, 20)
                '--G0E016 As Integer 
                WW_SQL += ",G0E016 = " + GETUES(i, 21)
                '--G0E017 As Integer 
                WW_SQL += ",G0E017 = " + GETUES(i, 22)
                '--G0E018 As Integer 
                WW_SQL += ",G0E018 = " + GETUES(i, 23)
                '--G0E019 As Integer 
                WW_SQL += ",G0E019 = " + GETUES(i, 24)
                '--G0E020 As Integer 
                WW_SQL += ",G0E020 = " + GETUES(i, 25)
                '--G0E021 As Integer 
                WW_SQL += ",G0E021 = " + GETUES(i, 26)
                '--G0E022 As Integer 
                WW_SQL += ",G0E022 = " + GETUES(i, 27)
                '--G0E023 As Integer 
                WW_SQL += ",G0E023 = " + GETUES(i, 28)
                '--G0E024 As Integer 
                WW_SQL += ",G0E024 = " + GETUES(i, 29)
                '--G0E025 As Integer 
                WW_SQL += ",G0E025 = " + GETUES(i, 30)
                '--G0E026 As Integer 
                WW_SQL += ",G0E026 = " + GETUES(i, 31)
                '--G0E027 As Integer 
                WW_SQL += ",G0E027 = " + GETUES(i, 32)
                '--G0E028 As Integer 
                WW_SQL += ",G0E028 = " + GETUES(i, 33)
                '--G0E029 As Integer 
                WW_SQL += ",G0E029 = " + GETUES(i, 34)
                '--G0E030 As Integer 
                WW_SQL += ",G0E030 = " + GETUES(i, 35)
                '--G0E031 As Integer 
                WW_SQL += ",G0E031 = " + GETUES(i, 36)
                '--G0E032 As Integer 
                WW_SQL += ",G0E032 = " + GETUES(i, 37)
                '--G0E033 As Integer 
                WW_SQL += ",G0E033 = " + GETUES(i, 38)
                '--G0E034 As Integer 
                WW_SQL += ",G0E034 = " + GETUES(i, 39)
                '--G0E035 As Integer 
                WW_SQL += ",G0E035 = " + GETUES(i, 40)
                '--G0E036 As Integer 
                WW_SQL += ",G0E036 = " + GETUES(i, 41)
                '--G0E037 As Integer 
                WW_SQL += ",G0E037 = " + GETUES(i, 42)
                '--G0E038 As Integer 
                WW_SQL += ",G0E038 = " + GETUES(i, 43)
                '--G0E039 As Integer 
                WW_SQL += ",G0E039 = " + GETUES(i, 44)
                '--G0E040 As Integer 
                WW_SQL += ",G0E040 = " + GETUES(i, 45)
                '--G0E041 As Integer 
                WW_SQL += ",G0E041 = " + GETUES(i, 46)
                '--G0E042 As Integer 
                WW_SQL += ",G0E042 = " + GETUES(i, 47)
                '--G0E043 As Integer 
                WW_SQL += ",G0E043 = " + GETUES(i, 48)
                '--G0E044 As Integer 
                WW_SQL += ",G0E044 = " + GETUES(i, 49)
                '--G0E045 As Integer 
                WW_SQL += ",G0E045 = " + GETUES(i, 50)
                '--G0E046 As Integer 
                WW_SQL += ",G0E046 = " + GETUES(i, 51)
                '--G0E047 As Integer 
                WW_SQL += ",G0E047 = " + GETUES(i, 52)
                '--G0E048 As Integer 
                WW_SQL += ",G0E048 = " + GETUES(i, 53)
                '--G0E049 As Integer 
                WW_SQL += ",G0E049 = " + GETUES(i, 54)
                '--G0E050 As Integer 
                WW_SQL += ",G0E050 = " + GETUES(i, 55)
                '--G0E051 As Integer 
                WW_SQL += ",G0E051 = " + GETUES(i, 56)
                '--G0E052 As Integer 
                WW_SQL += ",G0E052 = " + GETUES(i, 57)
                '--G0E054 As Integer 
                WW_SQL += ",G0E054 = " + GETUES(i, 58)
                '--G0E055 As Integer 
                WW_SQL += ",G0E055 = " + GETUES(i, 59)
                '--G0E056 As Integer 
                WW_SQL += ",G0E056 = " + GETUES(i, 60)
                '--G0E057 As Integer 
                WW_SQL += ",G0E057 = " + GETUES(i, 61)
                '--G0E058 As Integer 
                WW_SQL += ",G0E058 = " + GETUES(i, 62)
                '--G0E060 As Integer 
                WW_SQL += ",G0E060 = " + GETUES(i, 63)
                '--G0E061 As Integer 
                WW_SQL += ",G0E061 = " + GETUES(i, 64)
                '--G0E062 As Integer 
                WW_SQL += ",G0E062 = " + GETUES(i, 65)
                '--G0E063 As Integer 
                WW_SQL += ",G0E063 = " + GETUES(i, 66)
                '--G0E064 As Integer 
                WW_SQL += ",G0E064 = " + GETUES(i, 67)
                '--G0E066 As Integer 
                WW_SQL += ",G0E066 = " + GETUES(i, 68)
                '--G0E067 As Integer 
                WW_SQL += ",G0E067 = " + GETUES(i, 69)
                '--G0E068 As Integer 
                WW_SQL += ",G0E068 = " + GETUES(i, 70)
                '--G0E069 As Integer 
                WW_SQL += ",G0E069 = " + GETUES(i, 71)
                '--G0E070 As Integer 
                WW_SQL += ",G0E070 = " + GETUES(i, 72)
                '--G0E071 As Integer 
                WW_SQL += ",G0E071 = " + GETUES(i, 73)
                '--G0E072 As Integer 
                WW_SQL += ",G0E072 = " + GETUES(i, 74)
                '--G0E073 As Integer 
                WW_SQL += ",G0E073 = " + GETUES(i, 75)
                '--G0E074 As Integer 
                WW_SQL += ",G0E074 = " + GETUES(i, 76)
                '--G0E075 As Integer 
                WW_SQL += ",G0E075 = " + GETUES(i, 77)
                '--G0E076 As Integer 
                WW_SQL += ",G0E076 = " + GETUES(i, 78)
                '--G0E077 As Integer 
                WW_SQL += ",G0E077 = " + GETUES(i, 79)
                '--G0E078 As Integer 
                WW_SQL += ",G0E078 = " + GETUES(i, 80)
                '--G0E079 As Integer 
                WW_SQL += ",G0E079 = " + GETUES(i, 81)
                '--G0E080 As Integer 
                WW_SQL += ",G0E080 = " + GETUES(i, 82)
                '--G0E081 As Integer 
                WW_SQL += ",G0E081 = " + GETUES(i, 83)
                '--G0E082 As Integer 
                WW_SQL += ",G0E082 = " + GETUES(i, 84)
                '--G0E083 As Integer 
                WW_SQL += ",G0E083 = " + GETUES(i, 85)
                '--G0E084 As Integer 
                WW_SQL += ",G0E084 = " + GETUES(i, 86)
                '--G0E085 As Integer 
                WW_SQL += ",G0E085 = " + GETUES(i, 87)
                '--G0E086 As Integer 
                WW_SQL += ",G0E086 = " + GETUES(i, 88)
                '--G0E087 As Integer 
                WW_SQL += ",G0E087 = " + GETUES(i, 89)
                '--G0E088 As Integer 
                WW_SQL += ",G0E088 = " + GETUES(i, 90)
                '--G0E089 As Integer 
                WW_SQL += ",G0E089 = " + GETUES(i, 91)
                '--G0E090 As Integer 
                WW_SQL += ",G0E090 = " + GETUES(i, 92)
                '--G0E135 As Integer 
                WW_SQL += ",G0E135 = " + GETUES(i, 93)
                '--G0E136 As Integer 
                WW_SQL += ",G0E136 = " + GETUES(i, 94)
                '--G0E137 As Integer 
                WW_SQL += ",G0E137 = " + GETUES(i, 95)
                '--G0E138 As Integer 
                WW_SQL += ",G0E138 = " + GETUES(i, 96)
                '--G0E139 As Integer 
                WW_SQL += ",G0E139 = " + GETUES(i, 97)
                '--G0E140 As Integer 
                WW_SQL += ",G0E140 = " + GETUES(i, 98)
                '--G0E141 As Integer 
                WW_SQL += ",G0E141 = " + GETUES(i, 99)
                '--G0E142 As Integer 
                WW_SQL += ",G0E142 = " + GETUES(i, 100)
                '--G0E143 As Integer 
                WW_SQL += ",G0E143 = " + GETUES(i, 101)
                '--G0E144 As Integer 
                WW_SQL += ",G0E144 = " + GETUES(i, 102)
                '--G0E147 As Integer 
                WW_SQL += ",G0E147 = " + GETUES(i, 103)
                '--G0E148 As Integer 
                WW_SQL += ",G0E148 = " + GETUES(i, 104)
                '--G0E149 As Integer 
                WW_SQL += ",G0E149 = " + GETUES(i, 105)
                '--G0E150 As Integer 
                WW_SQL += ",G0E150 = " + GETUES(i, 106)
                '--G0E150_A As Integer 
                WW_SQL += ",G0E150_A = " + GETUES(i, 107)
                '--G0E151 As Integer 
                WW_SQL += ",G0E151 = " + GETUES(i, 108)
                '--G0E152 As Integer 
                WW_SQL += ",G0E152 = " + GETUES(i, 109)
                '--G0E153 As Integer 
                WW_SQL += ",G0E153 = " + GETUES(i, 110)
                '--G0E154 As Integer 
                WW_SQL += ",G0E154 = " + GETUES(i, 111)
                '--G0E155 As Integer 
                WW_SQL += ",G0E155 = " + GETUES(i, 112)
                '--G0E156 As Integer 
                WW_SQL += ",G0E156 = " + GETUES(i, 113)
                '--G0E157 As Integer 
                WW_SQL += ",G0E157 = " + GETUES(i, 114)
                '--G0E160 As Integer 
                WW_SQL += ",G0E160 = " + GETUES(i, 115)
                '--G0E161 As Integer 
                WW_SQL += ",G0E161 = " + GETUES(i, 116)
                '--G0E162 As Integer 
                WW_SQL += ",G0E162 = " + GETUES(i, 117)
                '--G0E163 As Integer 
                WW_SQL += ",G0E163 = " + GETUES(i, 118)
                '--G0E164 As Integer 
                WW_SQL += ",G0E164 = " + GETUES(i, 119)
                '--G0E165 As Integer 
                WW_SQL += ",G0E165 = " + GETUES(i, 120)
                '--G0E166 As Integer 
                WW_SQL += ",G0E166 = " + GETUES(i, 121)
                '--G0E167 As Integer 
                WW_SQL += ",G0E167 = " + GETUES(i, 122)
                '--G0E177 As Integer 
                WW_SQL += ",G0E177 = " + GETUES(i, 123)
                '--G0E178 As Integer 
                WW_SQL += ",G0E178 = " + GETUES(i, 124)
                '--G0E179 As Integer 
                WW_SQL += ",G0E179 = " + GETUES(i, 125)
                '--G0E180 As Integer 
                WW_SQL += ",G0E180 = " + GETUES(i, 126)
                '--G0E181 As Integer 
                WW_SQL += ",G0E181 = " + GETUES(i, 127)
                '--G0E182 As Integer 
                WW_SQL += ",G0E182 = " + GETUES(i, 128)
                '--G0E183 As Integer 
                If GETUES(i, 1).Trim >= "2018/04/01" Then
                    WW_SQL += ",G0E183 = " + GETUES(i, 138)
                End If
                '--G0E184 As Integer 
                If GETUES(i, 1).Trim >= "2018/04/01" Then
                    WW_SQL += ",G0E184 = " + GETUES(i, 139)
                End If

                '--RITU01
                WW_SQL = WW_SQL & ",RITU01 = " & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E052 - WW_G0E137 = 0, 0, IIf(Math.Abs(WW_G0E054 / (WW_G0E052 - WW_G0E137) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E054 / (WW_G0E052 - WW_G0E137) < 0, -999.99, 999.99), (WW_G0E054 / (WW_G0E052 - WW_G0E137) * 100).ToString("000000000000.00"))))
                '--RITU02
                WW_SQL = WW_SQL & ",RITU02 = " & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E058 - WW_G0E138 = 0, 0, IIf(Math.Abs(WW_G0E059 / (WW_G0E058 - WW_G0E138) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E059 / (WW_G0E058 - WW_G0E138) < 0, -999.99, 999.99), (WW_G0E059 / (WW_G0E058 - WW_G0E138) * 100).ToString("000000000000.00"))))
                '--RITU03
                WW_SQL = WW_SQL & ",RITU03 = " & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E063 - WW_G0E139 = 0, 0, IIf(Math.Abs(WW_G0E064 / (WW_G0E063 - WW_G0E139) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E064 / (WW_G0E063 - WW_G0E139) < 0, -999.99, 999.99), (WW_G0E064 / (WW_G0E063 - WW_G0E139) * 100).ToString("000000000000.00"))))

                WW_SQL += " WHERE "
                WW_SQL += "CHKKEY = '" & GETUES(i, 5) & "'"

                If CInt(db.ExecuteSql5(WW_SQL)) > 0 Then

                Else
                    WW_SQL = ""
                    WW_SQL += "Insert Into GETUE0"
                    WW_SQL += "  ("
                    WW_SQL += "NENDO"
                    WW_SQL += ",TUKI"
                    WW_SQL += ",TCD"
                    WW_SQL += ",HCD"
                    WW_SQL += ",DIV"
                    WW_SQL += ",CHKKEY"
                    WW_SQL += ",SEL"
                    WW_SQL += ",CDATE"
                    WW_SQL += ",FDATE"
                    WW_SQL += ",G0E001"
                    WW_SQL += ",G0E002"
                    WW_SQL += ",G0E003"
                    WW_SQL += ",G0E004"
                    WW_SQL += ",G0E005"
                    WW_SQL += ",G0E006"
                    WW_SQL += ",G0E007"
                    WW_SQL += ",G0E008"
                    WW_SQL += ",G0E009"
                    WW_SQL += ",G0E010"
                    WW_SQL += ",G0E011"
                    WW_SQL += ",G0E012"
                    WW_SQL += ",G0E013"
                    WW_SQL += ",G0E014"
                    WW_SQL += ",G0E015"
                    WW_SQL += ",G0E016"
                    WW_SQL += ",G0E017"
                    WW_SQL += ",G0E018"
                    WW_SQL += ",G0E019"
                    WW_SQL += ",G0E020"
                    WW_SQL += ",G0E021"
                    WW_SQL += ",G0E022"
                    WW_SQL += ",G0E023"
                    WW_SQL += ",G0E024"
                    WW_SQL += ",G0E025"
                    WW_SQL += ",G0E026"
                    WW_SQL += ",G0E027"
                    WW_SQL += ",G0E028"
                    WW_SQL += ",G0E029"
                    WW_SQL += ",G0E030"
                    WW_SQL += ",G0E031"
                    WW_SQL += ",G0E032"
                    WW_SQL += ",G0E033"
                    WW_SQL += ",G0E034"
                    WW_SQL += ",G0E035"
                    WW_SQL += ",G0E036"
                    WW_SQL += ",G0E037"
                    WW_SQL += ",G0E038"
                    WW_SQL += ",G0E039"
                    WW_SQL += ",G0E040"
                    WW_SQL += ",G0E041"
                    WW_SQL += ",G0E042"
                    WW_SQL += ",G0E043"
                    WW_SQL += ",G0E044"
                    WW_SQL += ",G0E045"
                    WW_SQL += ",G0E046"
                    WW_SQL += ",G0E047"
                    WW_SQL += ",G0E048"
                    WW_SQL += ",G0E049"
                    WW_SQL += ",G0E050"
                    WW_SQL += ",G0E051"
                    WW_SQL += ",G0E052"
                    WW_SQL += ",G0E054"
                    WW_SQL += ",G0E055"
                    WW_SQL += ",G0E056"
                    WW_SQL += ",G0E057"
                    WW_SQL += ",G0E058"
                    WW_SQL += ",G0E060"
                    WW_SQL += ",G0E061"
                    WW_SQL += ",G0E062"
                    WW_SQL += ",G0E063"
                    WW_SQL += ",G0E064"
                    WW_SQL += ",G0E066"
                    WW_SQL += ",G0E067"
                    WW_SQL += ",G0E068"
                    WW_SQL += ",G0E069"
                    WW_SQL += ",G0E070"
                    WW_SQL += ",G0E071"
                    WW_SQL += ",G0E072"
                    WW_SQL += ",G0E073"
                    WW_SQL += ",G0E074"
                    WW_SQL += ",G0E075"
                    WW_SQL += ",G0E076"
                    WW_SQL += ",G0E077"
                    WW_SQL += ",G0E078"
                    WW_SQL += ",G0E079"
                    WW_SQL += ",G0E080"
                    WW_SQL += ",G0E081"
                    WW_SQL += ",G0E082"
                    WW_SQL += ",G0E083"
                    WW_SQL += ",G0E084"
                    WW_SQL += ",G0E085"
                    WW_SQL += ",G0E086"
                    WW_SQL += ",G0E087"
                    WW_SQL += ",G0E088"
                    WW_SQL += ",G0E089"
                    WW_SQL += ",G0E090"
                    WW_SQL += ",G0E135"
                    WW_SQL += ",G0E136"
                    WW_SQL += ",G0E137"
                    WW_SQL += ",G0E138"
                    WW_SQL += ",G0E139"
                    WW_SQL += ",G0E140"
                    WW_SQL += ",G0E141"
                    WW_SQL += ",G0E142"
                    WW_SQL += ",G0E143"
                    WW_SQL += ",G0E144"
                    WW_SQL += ",G0E147"
                    WW_SQL += ",G0E148"
                    WW_SQL += ",G0E149"
                    WW_SQL += ",G0E150"
                    WW_SQL += ",G0E150_A"
                    WW_SQL += ",G0E151"
                    WW_SQL += ",G0E152"
                    WW_SQL += ",G0E153"
                    WW_SQL += ",G0E154"
                    WW_SQL += ",G0E155"
                    WW_SQL += ",G0E156"
                    WW_SQL += ",G0E157"
                    WW_SQL += ",G0E160"
                    WW_SQL += ",G0E161"
                    WW_SQL += ",G0E162"
                    WW_SQL += ",G0E163"
                    WW_SQL += ",G0E164"
                    WW_SQL += ",G0E165"
                    WW_SQL += ",G0E166"
                    WW_SQL += ",G0E167"
                    WW_SQL += ",G0E177"
                    WW_SQL += ",G0E178"
                    WW_SQL += ",G0E179"
                    WW_SQL += ",G0E180"
                    WW_SQL += ",G0E181"
                    WW_SQL += ",G0E182"
                    If GETUES(i, 1).Trim >= "2018/04/01" Then
                        WW_SQL += ",G0E183"
                    End If
                    If GETUES(i, 1).Trim >= "2018/04/01" Then
                        WW_SQL += ",G0E184"
                    End If
                    WW_SQL += ",RITU01"
                    WW_SQL += ",RITU02"
                    WW_SQL += ",RITU03"
                    WW_SQL += ") Values  ("

                    '--NENDO As NVARCHAR(4) 
                    WW_SQL += If(GETUES(i, 0).Trim = "" Or GETUES(i, 0).Trim = "0", "null", "'" & GETUES(i, 0) & "'")
                    '--TUKI As NVARCHAR(2) 
                    WW_SQL += "," & If(GETUES(i, 1).Trim = "" Or GETUES(i, 1).Trim = "0", "null", "'" & GETUES(i, 1) & "'")
                    '--TCD As NVARCHAR(6) 
                    WW_SQL += ",'" & GETUES(i, 2) & "'"
                    '--HCD As Integer 
                    WW_SQL += "," & GETUES(i, 3)
                    '--DIV As NVARCHAR(1) 
                    WW_SQL += ",'" & GETUES(i, 4) & "'"
                    '--CHKKEY As NVARCHAR(13) 
                    WW_SQL += ", '" & GETUES(i, 5) & "'"
                    '--SEL As Integer 
                    WW_SQL += "," & GETUES(i, 135)
                    '--CDATE As NVARCHAR(17) 
                    WW_SQL += "," & If(GETUES(i, 136).Trim = "" Or GETUES(i, 136).Trim = "0", "null", "'" & GETUES(i, 136) & "'")
                    '--FDATE As NVARCHAR(17) 
                    WW_SQL += "," & If(GETUES(i, 137).Trim = "" Or GETUES(i, 137).Trim = "0", "null", "'" & GETUES(i, 137) & "'")
                    '--G0E001 As Integer 
                    WW_SQL += "," & GETUES(i, 6)
                    '--G0E002 As Integer 
                    WW_SQL += "," & GETUES(i, 7)
                    '--G0E003 As Integer 
                    WW_SQL += "," & GETUES(i, 8)
                    '--G0E004 As Integer 
                    WW_SQL += "," & GETUES(i, 9)
                    '--G0E005 As Integer 
                    WW_SQL += "," & GETUES(i, 10)
                    '--G0E006 As Integer 
                    WW_SQL += "," & GETUES(i, 11)
                    '--G0E007 As Integer 
                    WW_SQL += "," & GETUES(i, 12)
                    '--G0E008 As Integer 
                    WW_SQL += "," & GETUES(i, 13)
                    '--G0E009 As Integer 
                    WW_SQL += "," & GETUES(i, 14)
                    '--G0E010 As Integer 
                    WW_SQL += "," & GETUES(i, 15)
                    '--G0E011 As Integer 
                    WW_SQL += "," & GETUES(i, 16)
                    '--G0E012 As Integer 
                    WW_SQL += "," & GETUES(i, 17)
                    '--G0E013 As Integer 
                    WW_SQL += "," & GETUES(i, 18)
                    '--G0E014 As Integer 
                    WW_SQL += "," & GETUES(i, 19)
                    '--G0E015 As Integer 
                    WW_SQL += "," & GETUES(i, 20)
                    '--G0E016 As Integer 
                    WW_SQL += "," & GETUES(i, 21)
                    '--G0E017 As Integer 
                    WW_SQL += "," & GETUES(i, 22)
                    '--G0E018 As Integer 
                    WW_SQL += "," & GETUES(i, 23)
                    '--G0E019 As Integer 
                    WW_SQL += "," & GETUES(i, 24)
                    '--G0E020 As Integer 
                    WW_SQL += "," & GETUES(i, 25)
                    '--G0E021 As Integer 
                    WW_SQL += "," & GETUES(i, 26)
                    '--G0E022 As Integer 
                    WW_SQL += "," & GETUES(i, 27)
                    '--G0E023 As Integer 
                    WW_SQL += "," & GETUES(i, 28)
                    '--G0E024 As Integer 
                    WW_SQL += "," & GETUES(i, 29)
                    '--G0E025 As Integer 
                    WW_SQL += "," & GETUES(i, 30)
                    '--G0E026 As Integer 
                    WW_SQL += "," & GETUES(i, 31)
                    '--G0E027 As Integer 
                    WW_SQL += "," & GETUES(i, 32)
                    '--G0E028 As Integer 
                    WW_SQL += "," & GETUES(i, 33)
                    '--G0E029 As Integer 
                    WW_SQL += "," & GETUES(i, 34)
                    '--G0E030 As Integer 
                    WW_SQL += "," & GETUES(i, 35)
                    '--G0E031 As Integer 
                    WW_SQL += "," & GETUES(i, 36)
                    '--G0E032 As Integer 
                    WW_SQL += "," & GETUES(i, 37)
                    '--G0E033 As Integer 
                    WW_SQL += "," & GETUES(i, 38)
                    '--G0E034 As Integer 
                    WW_SQL += "," & GETUES(i, 39)
                    '--G0E035 As Integer 
                    WW_SQL += "," & GETUES(i, 40)
                    '--G0E036 As Integer 
                    WW_SQL += "," & GETUES(i, 41)
                    '--G0E037 As Integer 
                    WW_SQL += "," & GETUES(i, 42)
                    '--G0E038 As Integer 
                    WW_SQL += "," & GETUES(i, 43)
                    '--G0E039 As Integer 
                    WW_SQL += "," & GETUES(i, 44)
                    '--G0E040 As Integer 
                    WW_SQL += "," & GETUES(i, 45)
                    '--G0E041 As Integer 
                    WW_SQL += "," & GETUES(i, 46)
                    '--G0E042 As Integer 
                    WW_SQL += "," & GETUES(i, 47)
                    '--G0E043 As Integer 
                    WW_SQL += "," & GETUES(i, 48)
                    '--G0E044 As Integer 
                    WW_SQL += "," & GETUES(i, 49)
                    '--G0E045 As Integer 
                    WW_SQL += "," & GETUES(i, 50)
                    '--G0E046 As Integer 
                    WW_SQL += "," & GETUES(i, 51)
                    '--G0E047 As Integer 
                    WW_SQL += "," & GETUES(i, 52)
                    '--G0E048 As Integer 
                    WW_SQL += "," & GETUES(i, 53)
                    '--G0E049 As Integer 
                    WW_SQL += "," & GETUES(i, 54)
                    '--G0E050 As Integer 
                    WW_SQL += "," & GETUES(i, 55)
                    '--G0E051 As Integer 
                    WW_SQL += "," & GETUES(i, 56)
                    '--G0E052 As Integer 
                    WW_SQL += "," & GETUES(i, 57)
                    '--G0E054 As Integer 
                    WW_SQL += "," & GETUES(i, 58)
                    '--G0E055 As Integer 
                    WW_SQL += "," & GETUES(i, 59)
                    '--G0E056 As Integer 
                    WW_SQL += "," & GETUES(i, 60)
                    '--G0E057 As Integer 
                    WW_SQL += "," & GETUES(i, 61)
                    '--G0E058 As Integer 
                    WW_SQL += "," & GETUES(i, 62)
                    '--G0E060 As Integer 
                    WW_SQL += "," & GETUES(i, 63)
                    '--G0E061 As Integer 
                    WW_SQL += "," & GETUES(i, 64)
                    '--G0E062 As Integer 
                    WW_SQL += "," & GETUES(i, 65)
                    '--G0E063 As Integer 
                    WW_SQL += "," & GETUES(i, 66)
                    '--G0E064 As Integer 
                    WW_SQL += "," & GETUES(i, 67)
                    '--G0E066 As Integer 
                    WW_SQL += "," & GETUES(i, 68)
                    '--G0E067 As Integer 
                    WW_SQL += "," & GETUES(i, 69)
                    '--G0E068 As Integer 
                    WW_SQL += "," & GETUES(i, 70)
                    '--G0E069 As Integer 
                    WW_SQL += "," & GETUES(i, 71)
                    '--G0E070 As Integer 
                    WW_SQL += "," & GETUES(i, 72)
                    '--G0E071 As Integer 
                    WW_SQL += "," & GETUES(i, 73)
                    '--G0E072 As Integer 
                    WW_SQL += "," & GETUES(i, 74)
                    '--G0E073 As Integer 
                    WW_SQL += "," & GETUES(i, 75)
                    '--G0E074 As Integer 
                    WW_SQL += "," & GETUES(i, 76)
                    '--G0E075 As Integer 
                    WW_SQL += "," & GETUES(i, 77)
                    '--G0E076 As Integer 
                    WW_SQL += "," & GETUES(i, 78)
                    '--G0E077 As Integer 
                    WW_SQL += "," & GETUES(i, 79)
                    '--G0E078 As Integer 
                    WW_SQL += "," & GETUES(i, 80)
                    '--G0E079 As Integer 
                    WW_SQL += "," & GETUES(i, 81)
                    '--G0E080 As Integer 
                    WW_SQL += "," & GETUES(i, 82)
                    '--G0E081 As Integer 
                    WW_SQL += "," & GETUES(i, 83)
                    '--G0E082 As Integer 
                    WW_SQL += "," & GETUES(i, 84)
                    '--G0E083 As Integer 
                    WW_SQL += "," & GETUES(i, 85)
                    '--G0E084 As Integer 
                    WW_SQL += "," & GETUES(i, 86)
                    '--G0E085 As Integer 
                    WW_SQL += "," & GETUES(i, 87)
                    '--G0E086 As Integer 
                    WW_SQL += "," & GETUES(i, 88)
                    '--G0E087 As Integer 
                    WW_SQL += "," & GETUES(i, 89)
                    '--G0E088 As Integer 
                    WW_SQL += "," & GETUES(i, 90)
                    '--G0E089 As Integer 
                    WW_SQL += "," & GETUES(i, 91)
                    '--G0E090 As Integer 
                    WW_SQL += "," & GETUES(i, 92)
                    '--G0E135 As Integer 
                    WW_SQL += "," & GETUES(i, 93)
                    '--G0E136 As Integer 
                    WW_SQL += "," & GETUES(i, 94)
                    '--G0E137 As Integer 
                    WW_SQL += "," & GETUES(i, 95)
                    '--G0E138 As Integer 
                    WW_SQL += "," & GETUES(i, 96)
                    '--G0E139 As Integer 
                    WW_SQL += "," & GETUES(i, 97)
                    '--G0E140 As Integer 
                    WW_SQL += "," & GETUES(i, 98)
                    '--G0E141 As Integer 
                    WW_SQL += "," & GETUES(i, 99)
                    '--G0E142 As Integer 
                    WW_SQL += "," & GETUES(i, 100)
                    '--G0E143 As Integer 
                    WW_SQL += "," & GETUES(i, 101)
                    '--G0E144 As Integer 
                    WW_SQL += "," & GETUES(i, 102)
                    '--G0E147 As Integer 
                    WW_SQL += "," & GETUES(i, 103)
                    '--G0E148 As Integer 
                    WW_SQL += "," & GETUES(i, 104)
                    '--G0E149 As Integer 
                    WW_SQL += "," & GETUES(i, 105)
                    '--G0E150 As Integer 
                    WW_SQL += "," & GETUES(i, 106)
                    '--G0E150_A As Integer 
                    WW_SQL += "," & GETUES(i, 107)
                    '--G0E151 As Integer 
                    WW_SQL += "," & GETUES(i, 108)
                    '--G0E152 As Integer 
                    WW_SQL += "," & GETUES(i, 109)
                    '--G0E153 As Integer 
                    WW_SQL += "," & GETUES(i, 110)
                    '--G0E154 As Integer 
                    WW_SQL += "," & GETUES(i, 111)
                    '--G0E155 As Integer 
                    WW_SQL += "," & GETUES(i, 112)
                    '--G0E156 As Integer 
                    WW_SQL += "," & GETUES(i, 113)
                    '--G0E157 As Integer 
                    WW_SQL += "," & GETUES(i, 114)
                    '--G0E160 As Integer 
                    WW_SQL += "," & GETUES(i, 115)
                    '--G0E161 As Integer 
                    WW_SQL += "," & GETUES(i, 116)
                    '--G0E162 As Integer 
                    WW_SQL += "," & GETUES(i, 117)
                    '--G0E163 As Integer 
                    WW_SQL += "," & GETUES(i, 118)
                    '--G0E164 As Integer 
                    WW_SQL += "," & GETUES(i, 119)
                    '--G0E165 As Integer 
                    WW_SQL += "," & GETUES(i, 120)
                    '--G0E166 As Integer 
                    WW_SQL += "," & GETUES(i, 121)
                    '--G0E167 As Integer 
                    WW_SQL += "," & GETUES(i, 122)
                    '--G0E177 As Integer 
                    WW_SQL += "," & GETUES(i, 123)
                    '--G0E178 As Integer 
                    WW_SQL += "," & GETUES(i, 124)
                    '--G0E179 As Integer 
                    WW_SQL += "," & GETUES(i, 125)
                    '--G0E180 As Integer 
                    WW_SQL += "," & GETUES(i, 126)
                    '--G0E181 As Integer 
                    WW_SQL += "," & GETUES(i, 127)
                    '--G0E182 As Integer 
                    WW_SQL += "," & GETUES(i, 128)
                    '--G0E183 As Integer 
                    If GETUES(i, 1).Trim >= "2018/04/01" Then
                        WW_SQL += "," & GETUES(i, 138)
                    End If
                    '--G0E184 As Integer 
                    If GETUES(i, 1).Trim >= "2018/04/01" Then
                        WW_SQL += "," & GETUES(i, 139)
                    End If
                    '--RITU01
                    WW_SQL = WW_SQL & "," & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E052 - WW_G0E137 = 0, 0, IIf(Math.Abs(WW_G0E054 / (WW_G0E052 - WW_G0E137) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E054 / (WW_G0E052 - WW_G0E137) < 0, -999.99, 999.99), (WW_G0E054 / (WW_G0E052 - WW_G0E137) * 100).ToString("000000000000.00"))))
                    '--RITU02
                    WW_SQL = WW_SQL & "," & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E058 - WW_G0E138 = 0, 0, IIf(Math.Abs(WW_G0E059 / (WW_G0E058 - WW_G0E138) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E059 / (WW_G0E058 - WW_G0E138) < 0, -999.99, 999.99), (WW_G0E059 / (WW_G0E058 - WW_G0E138) * 100).ToString("000000000000.00"))))
                    '--RITU03
                    WW_SQL = WW_SQL & "," & IIf(WW_G0E003 = 0 Or WW_G0E003 = 888 Or WW_G0E003 = 999, 0, IIf(WW_G0E063 - WW_G0E139 = 0, 0, IIf(Math.Abs(WW_G0E064 / (WW_G0E063 - WW_G0E139) * 100).ToString("000000000000.00").ToString > 999.99, IIf(WW_G0E064 / (WW_G0E063 - WW_G0E139) < 0, -999.99, 999.99), (WW_G0E064 / (WW_G0E063 - WW_G0E139) * 100).ToString("000000000000.00"))))

                    WW_SQL += ")"

                    db.ExecuteSql5(WW_SQL)
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGESIE0 " & ex.Message, ex)
        End Try
        DGESIE0 = True
    End Function


#End Region

End Class
End Namespace
