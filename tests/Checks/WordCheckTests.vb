Imports System.Windows.Forms
Imports PatStoryCW

''' <summary>The one-shot check's 语句检查 tab: the claims' terms counted in the description.</summary>
Public Class WordCheckTests

    ''' <summary>
    ''' The one-shot check: a claim term the description never writes (底座) is listed red with count 0 under 全项目 (the
    ''' description); one it writes (杯体) has its count there and stays black.
    ''' </summary>
    <Fact>
    Public Sub ClaimTermMissingFromDescriptionMarkedRed()
        Using s As New AddInSession(ChecksTests.Doc("所述杯体（1）的底部设有底座（4），所述底座（4）为圆形。"))
            s.ClickAsync("cmdALLChk")
            Dim dlg = s.WaitForm(Of dlgCheckClaim_CW)()
            Dim lst = s.OnUI(Function() dlg.dgvWords.Rows.Cast(Of DataGridViewRow)().Select(
                                 Function(r) r.Cells(dlg.COL_WORD.Index).Value & "|" & r.Cells(dlg.COL_COUNT_WORD.Index).Value & "|" &
                                             (r.DefaultCellStyle.ForeColor = Drawing.Color.Red)).ToList())
            Assert.Contains("底座|0|True", lst)
            Assert.Contains("杯体|1|False", lst)
        End Using
    End Sub

End Class
