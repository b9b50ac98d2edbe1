Imports Xunit

'--- frmH0302NS (仕入入力) の仕事を画面から動かす
Public Class MainFormTests

    <Fact>
    Public Sub NewSlip_F12SavesLinesAndClears()
        Call subSeed()
        Dim frm As frmH0302NS = fncOpenMain()
        Try
            Call subType(frm.txtSiire, "10")
            Assert.Equal("山田商事", frm.lblSiireNM.Text)
            frm.txtDenp.Text = "5001"
            Call subPress(frm.txtDenp, Keys.Enter)
            Call subTypeCell(frm.mrsMeisai, 0, "JAN", "4901234567894")
            Assert.Equal("りんごジュース", frm.mrsMeisai(0, "JAN_NM").Value)
            Call subTypeCell(frm.mrsMeisai, 0, "KOSU", "3")
            Call subKey(frm, 12)
            Assert.Empty(glstMsg)
            Assert.Equal(1D, fncDec("SELECT COUNT(*) FROM SITZT WHERE KAISYA = 1 AND DENP = 5001"))
            Assert.Equal(300D, fncDec("SELECT DKEIN FROM SITZM WHERE KAISYA = 1 AND DENP = 5001 AND JAN = 4901234567894"))
            Assert.Equal("", frm.txtDenp.Text)
        Finally
            frm.Close()
        End Try
    End Sub

End Class
