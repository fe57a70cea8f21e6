''' <summary>
''' Sets the animation's movement: m_MoveDir in degrees (0 to 359) and m_MoveSpd in knots (0 to
''' 50). The caller reads them back only on OK.
''' </summary>
Public Class fclsMovement

    Public m_MoveDir As Integer
    Public m_MoveSpd As Integer

    Private Sub fclsMovement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Speed must lie in 0..50 or the trackbar throws.
        trbMoveSpd.Value = m_MoveSpd
        dlcMoveDir.Level = m_MoveDir
    End Sub

    Private Sub trbMoveSpd_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbMoveSpd.ValueChanged
        m_MoveSpd = trbMoveSpd.Value
        lblMoveSpd.Text = CStr(m_MoveSpd) + " kts"
    End Sub

    Private Sub dlcMoveDir_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dlcMoveDir.Changed
        m_MoveDir = dlcMoveDir.Level
        lblMoveDir.Text = CStr(m_MoveDir) + " deg"
    End Sub

End Class
