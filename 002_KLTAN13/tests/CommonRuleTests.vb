Imports KLTAN13

''' <summary>ClsCommon の端数処理と文字列の規則（画面の登録値がこれを通ります）</summary>
Public Class CommonRuleTests
    Private ReadOnly cm As New ClsCommon

    <Fact>
    Public Sub RoundHalvesAwayFromZero()
        ' Halves round away from zero on both sides: 2.5 gives 3 and -2.5 gives -3.
        Assert.Equal(3D, cm.Round(2.5D, 0, 1))
        Assert.Equal(-3D, cm.Round(-2.5D, 0, 1))
        Assert.Equal(2D, cm.Round(2.4999D, 0, 1))
        ' A numeric string is accepted too: "3.5" gives 4.
        Assert.Equal(4D, cm.Round("3.5", 0, 1))
    End Sub

    <Fact>
    Public Sub TextIsCutAndQuotedForSql()
        ' A length of 0 returns the text whole, and Nothing gives "".
        Assert.Equal("東京都", cm.StrCut("東京都千代田区", 3))
        Assert.Equal("東京", cm.StrCut("東京", 0))
        Assert.Equal("", cm.StrCut(Nothing, 5))
        Assert.Equal("山田''太郎", cm.SanitizeSQL("山田'太郎"))
        Assert.Equal("", cm.SanitizeSQL(Nothing))
    End Sub
End Class
