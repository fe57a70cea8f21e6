''' <summary>
''' Edits map drift and contrail altitudes; the properties hold the edited values once the dialog
''' closes.
''' </summary>
Public Class fclsBasics

    Private m_Map_Wind_Heading As Integer
    Private m_Map_Wind_Speed As Single
    Private m_Map_StratusZ_Fair As Integer
    Private m_Map_StratusZ_Incl As Integer
    ''' <summary>
    ''' Altitudes in feet: 0 sunny, 1 fair, 2 poor, 3 inclement. It must hold at least four entries
    ''' before Load. The caller hands in a copy and reads it back on OK, so Cancel keeps its own.
    ''' </summary>
    Private m_Map_ContrailLayer() As Integer

    Public Property Map_Wind_Heading() As Integer
        Get
            Return m_Map_Wind_Heading
        End Get
        Set(ByVal value As Integer)
            m_Map_Wind_Heading = value
        End Set
    End Property

    Public Property Map_Wind_Speed() As Single
        Get
            Return m_Map_Wind_Speed
        End Get
        Set(ByVal value As Single)
            m_Map_Wind_Speed = value
        End Set
    End Property

    Public Property Map_StratusZ_Fair() As Integer
        Get
            Return m_Map_StratusZ_Fair
        End Get
        Set(ByVal value As Integer)
            m_Map_StratusZ_Fair = value
        End Set
    End Property

    Public Property Map_StratusZ_Incl() As Integer
        Get
            Return m_Map_StratusZ_Incl
        End Get
        Set(ByVal value As Integer)
            m_Map_StratusZ_Incl = value
        End Set
    End Property

    Public Property Map_ContrailLayer() As Integer()
        Get
            Return m_Map_ContrailLayer
        End Get
        Set(ByVal value() As Integer)
            m_Map_ContrailLayer = value
        End Set
    End Property

#Region "Initialize"

    Private Sub fclsBasics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dial shows the opposite of the stored heading, wrapped into 0..359. For example, 90
        ' shows as 270 and 0 shows as 180.
        Dim m_Map_Wind_Heading_Show As Integer = m_Map_Wind_Heading - 180
        If m_Map_Wind_Heading_Show < 0 Then
            m_Map_Wind_Heading_Show = 360 + m_Map_Wind_Heading_Show
        End If

        dlcMoveDir.Level = m_Map_Wind_Heading_Show
        ' Speed must lie in 0..50 or the trackbar throws; CInt rounds any fraction.
        trbMoveSpd.Value = CInt(m_Map_Wind_Speed)
        setClayers()
    End Sub

    Private Sub fclsBasics_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Fits the form around the OK button, then centres it on the main window. A window 830 x
        ' 485 centred on a main window whose centre is (600, 500) lands at (185, 258).
        Me.Width = btnOK.Location.X + btnOK.Width + 40
        Me.Height = btnOK.Location.Y + btnOK.Height + 50

        Dim centreParent As New Point()
        centreParent.X = CInt(My.Forms.fclsMain.Location.X + My.Forms.fclsMain.Width / 2)
        centreParent.Y = CInt(My.Forms.fclsMain.Location.Y + My.Forms.fclsMain.Height / 2)

        Dim posForm As New Point()
        posForm.X = CInt(centreParent.X - Me.Width / 2)
        posForm.Y = CInt(centreParent.Y - Me.Height / 2)

        Me.Location = posForm
    End Sub

    Private Sub btnClayerDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClayerDefault.Click
        setClayerDefault()
    End Sub

#End Region
#Region "Movement scrolling"

    Private Sub trbMoveSpd_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbMoveSpd.ValueChanged
        m_Map_Wind_Speed = trbMoveSpd.Value
        lblMoveSpd.Text = CStr(m_Map_Wind_Speed) + " kts"
    End Sub

#End Region
#Region "Contrial Layer scrolling"

    Private Sub trbSunny_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbSunny.Scroll
        setSunnyScroll()
    End Sub

    Private Sub trbFair_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbFair.Scroll
        setFairScroll()
    End Sub

    Private Sub trbPoor_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbPoor.Scroll
        setPoorScroll()
    End Sub

    Private Sub trbIncl_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbIncl.Scroll
        setInclScroll()
    End Sub

    Private Sub setClayers()
        ' Trackbars work in hundreds of feet, so 34000 becomes 340.
        Dim m_Sunny As Integer = CInt(m_Map_ContrailLayer(0) / 100)
        Dim m_Fair As Integer = CInt(m_Map_ContrailLayer(1) / 100)
        Dim m_Poor As Integer = CInt(m_Map_ContrailLayer(2) / 100)
        Dim m_Incl As Integer = CInt(m_Map_ContrailLayer(3) / 100)

        ' Zero means unset and takes this type's default. Other values are clamped to the trackbar
        ' range 200..400, since a value outside it would throw.
        If m_Sunny = 0 Then
            m_Sunny = 340
        ElseIf m_Sunny > 0 And m_Sunny < 200 Then
            m_Sunny = 200
        ElseIf m_Sunny > 400 Then
            m_Sunny = 400
        End If

        If m_Fair = 0 Then
            m_Fair = 280
        ElseIf m_Fair > 0 And m_Fair < 200 Then
            m_Fair = 200
        ElseIf m_Fair > 400 Then
            m_Fair = 400
        End If

        If m_Poor = 0 Then
            m_Poor = 250
        ElseIf m_Poor > 0 And m_Poor < 200 Then
            m_Poor = 200
        ElseIf m_Poor > 400 Then
            m_Poor = 400
        End If

        If m_Incl = 0 Then
            m_Incl = 200
        ElseIf m_Incl > 0 And m_Incl < 200 Then
            m_Incl = 200
        ElseIf m_Incl > 400 Then
            m_Incl = 400
        End If

        trbSunny.Value = m_Sunny
        trbFair.Value = m_Fair
        trbPoor.Value = m_Poor
        trbIncl.Value = m_Incl

        ' Setting Value does not raise Scroll, so labels and the array are refreshed here.
        setSunnyScroll()
        setFairScroll()
        setPoorScroll()
        setInclScroll()
    End Sub

    Private Sub setClayerDefault()
        ' Defaults are in feet; setClayers converts them and pushes them to the trackbars.
        m_Map_ContrailLayer(0) = 34000
        m_Map_ContrailLayer(1) = 28000
        m_Map_ContrailLayer(2) = 25000
        m_Map_ContrailLayer(3) = 20000

        setClayers()
    End Sub

#End Region
#Region "Dircetion"

    Private Sub dlcMoveDir_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dlcMoveDir.Changed
        ' Inverse of the Load conversion: a dial level of 270 stores heading 90.
        Dim m_Map_Wind_Heading_Show As Single = dlcMoveDir.Level - 180
        If m_Map_Wind_Heading_Show < 0 Then
            m_Map_Wind_Heading_Show = m_Map_Wind_Heading_Show + 360
        End If

        m_Map_Wind_Heading = CInt(m_Map_Wind_Heading_Show)
        lblMoveDir.Text = CStr(m_Map_Wind_Heading)
    End Sub

#End Region
#Region "Scrolling stuff"

    Private Sub setSunnyScroll()
        ' Splits hundreds of feet into thousands and hundreds, so 345 shows as "34.500".
        Dim m_Sunny As Integer = CInt(Math.Floor(trbSunny.Value / 10))
        Dim m_Sunny_KOMA As Integer = trbSunny.Value - m_Sunny * 10

        lblSunnyFull.Text = CStr(m_Sunny) + "." + CStr(m_Sunny_KOMA) + "00"
        m_Map_ContrailLayer(0) = trbSunny.Value * 100
    End Sub

    Private Sub setFairScroll()
        Dim m_Fair As Integer = CInt(Math.Floor(trbFair.Value / 10))
        Dim m_Fair_KOMA As Integer = trbFair.Value - m_Fair * 10

        lblFairFull.Text = CStr(m_Fair) + "." + CStr(m_Fair_KOMA) + "00"
        m_Map_ContrailLayer(1) = trbFair.Value * 100
    End Sub

    Private Sub setPoorScroll()
        Dim m_Poor As Integer = CInt(Math.Floor(trbPoor.Value / 10))
        Dim m_Poor_KOMA As Integer = trbPoor.Value - m_Poor * 10

        lblPoorFull.Text = CStr(m_Poor) + "." + CStr(m_Poor_KOMA) + "00"
        m_Map_ContrailLayer(2) = trbPoor.Value * 100
    End Sub

    Private Sub setInclScroll()

        Dim m_Incl As Integer = CInt(Math.Floor(trbIncl.Value / 10))
        Dim m_Incl_KOMA As Integer = trbIncl.Value - m_Incl * 10

        lblInclFull.Text = CStr(m_Incl) + "." + CStr(m_Incl_KOMA) + "00"
        m_Map_ContrailLayer(3) = trbIncl.Value * 100
    End Sub

#End Region
End Class
