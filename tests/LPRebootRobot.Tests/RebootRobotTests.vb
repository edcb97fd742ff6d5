Imports System.Reflection
Imports System.Windows.Forms

Public Class RebootRobotTests

    ' The robot's timer looks for the program folders under C:\Program Files; on a machine without
    ' them it says so and closes its window.
    <Fact>
    Public Sub TimerTick_WithoutProgramFolder_SaysDirectoryNotFoundAndCloses()
        Dim frm As New LP_RebootRobot.frmMain()
        frm.Show()
        Dim lbl = CType(GetType(LP_RebootRobot.frmMain).GetProperty("lblRestartMsg", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), Label)
        Dim tick = GetType(LP_RebootRobot.frmMain).GetMethod("tmrRunLP_Tick_1", BindingFlags.Instance Or BindingFlags.NonPublic)
        tick.Invoke(frm, {frm, EventArgs.Empty})
        Assert.Equal("Directory not found", lbl.Text)
        Assert.True(frm.IsDisposed)
    End Sub

End Class
