''' <summary>
''' A settings dialog edits a wind heading, a wind speed and four contrail-layer altitudes, all held
''' in private fields behind public properties. The caller sets the properties before the form
''' loads. Load pushes those values into a direction dial and track bars, and each control's handler
''' writes the edited value straight back to its field. Altitudes are stored in feet but edited in
''' hundreds of feet, clamped to 200–400. Shown sizes the form around the OK button and centres it
''' over the main form.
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

    ''' <summary>
    ''' Get returns the field's array reference itself, so edits the form makes while open are
    ''' visible to anyone holding that array.
    ''' </summary>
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
        ' The dial shows the heading turned by 180 degrees. For example, heading 90 gives -90,
        ' which wraps to 270, and heading 270 gives 90. dlcMoveDir_Changed applies the same
        ' rotation to turn a dial level back into a heading.
        Dim DialLevel As Integer = m_Map_Wind_Heading - 180
        If DialLevel < 0 Then
            DialLevel = 360 + DialLevel
        End If

        dlcMoveDir.Level = DialLevel
        ' CInt rounds the Single to the nearest whole knot. A TrackBar throws if the value lies
        ' outside its Minimum..Maximum.
        trbMoveSpd.Value = CInt(m_Map_Wind_Speed)
        ' setClayers clamps the altitudes and writes them back to the array, so loading alone can
        ' change the caller's values.
        setClayers()
    End Sub

    Private Sub fclsBasics_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The form ends 40 pixels right of the OK button and 50 pixels below it.
        Me.Width = btnOK.Location.X + btnOK.Width + 40
        Me.Height = btnOK.Location.Y + btnOK.Height + 50

        Dim centreParent As New Point()
        ' The centre comes from the main form's default instance. The / operator yields a Double,
        ' which CInt rounds to a pixel.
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
#Region "Contrail Layer scrolling"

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
        ' Feet are turned into hundreds of feet and rounded. For example, 28,049 gives 280.49,
        ' which rounds to 280.
        Dim Sunny As Integer = CInt(m_Map_ContrailLayer(0) / 100)
        Dim Fair As Integer = CInt(m_Map_ContrailLayer(1) / 100)
        Dim Poor As Integer = CInt(m_Map_ContrailLayer(2) / 100)
        Dim Incl As Integer = CInt(m_Map_ContrailLayer(3) / 100)

        ' A zero altitude counts as unset and gets this layer's default (34,000, 28,000, 25,000 or
        ' 20,000 ft, the same as setClayerDefault). Positive values below 200 or above 400 are
        ' pulled to the nearest bound.
        If Sunny = 0 Then
            Sunny = 340
        ElseIf Sunny > 0 And Sunny < 200 Then
            Sunny = 200
        ElseIf Sunny > 400 Then
            Sunny = 400
        End If

        If Fair = 0 Then
            Fair = 280
        ElseIf Fair > 0 And Fair < 200 Then
            Fair = 200
        ElseIf Fair > 400 Then
            Fair = 400
        End If

        If Poor = 0 Then
            Poor = 250
        ElseIf Poor > 0 And Poor < 200 Then
            Poor = 200
        ElseIf Poor > 400 Then
            Poor = 400
        End If

        If Incl = 0 Then
            Incl = 200
        ElseIf Incl > 0 And Incl < 200 Then
            Incl = 200
        ElseIf Incl > 400 Then
            Incl = 400
        End If

        trbSunny.Value = Sunny
        trbFair.Value = Fair
        trbPoor.Value = Poor
        trbIncl.Value = Incl

        ' Scroll fires only when the user moves a slider, not when Value is set in code. These
        ' calls refresh the labels and store the clamped values.
        setSunnyScroll()
        setFairScroll()
        setPoorScroll()
        setInclScroll()
    End Sub

    Private Sub setClayerDefault()
        ' Resetting goes through setClayers so the track bars and labels follow the new values.
        m_Map_ContrailLayer(0) = 34000
        m_Map_ContrailLayer(1) = 28000
        m_Map_ContrailLayer(2) = 25000
        m_Map_ContrailLayer(3) = 20000

        setClayers()
    End Sub

#End Region
#Region "Direction"

    Private Sub dlcMoveDir_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles dlcMoveDir.Changed
        ' A dial level of 0 gives -180, which wraps to a heading of 180.
        Dim Heading As Single = dlcMoveDir.Level - 180
        If Heading < 0 Then
            Heading = Heading + 360
        End If

        m_Map_Wind_Heading = CInt(Heading)
        lblMoveDir.Text = CStr(m_Map_Wind_Heading)
    End Sub

#End Region
#Region "Scrolling stuff"

    Private Sub setSunnyScroll()
        ' The slider value is in hundreds of feet and is split for display. For example, 285 gives
        ' 28 and 5, shown as "28.500", with a period grouping the thousands.
        Dim Thousands As Integer = CInt(Math.Floor(trbSunny.Value / 10))
        Dim Hundreds As Integer = trbSunny.Value - Thousands * 10

        lblSunnyFull.Text = CStr(Thousands) + "." + CStr(Hundreds) + "00"
        ' The value is stored back in feet, so 285 becomes 28,500.
        m_Map_ContrailLayer(0) = trbSunny.Value * 100
    End Sub

    Private Sub setFairScroll()
        Dim Thousands As Integer = CInt(Math.Floor(trbFair.Value / 10))
        Dim Hundreds As Integer = trbFair.Value - Thousands * 10

        lblFairFull.Text = CStr(Thousands) + "." + CStr(Hundreds) + "00"
        m_Map_ContrailLayer(1) = trbFair.Value * 100
    End Sub

    Private Sub setPoorScroll()
        Dim Thousands As Integer = CInt(Math.Floor(trbPoor.Value / 10))
        Dim Hundreds As Integer = trbPoor.Value - Thousands * 10

        lblPoorFull.Text = CStr(Thousands) + "." + CStr(Hundreds) + "00"
        m_Map_ContrailLayer(2) = trbPoor.Value * 100
    End Sub

    Private Sub setInclScroll()

        ' Same split and write-back as setSunnyScroll, applied to the inclement layer in array
        ' index 3.
        Dim Thousands As Integer = CInt(Math.Floor(trbIncl.Value / 10))
        Dim Hundreds As Integer = trbIncl.Value - Thousands * 10

        lblInclFull.Text = CStr(Thousands) + "." + CStr(Hundreds) + "00"
        m_Map_ContrailLayer(3) = trbIncl.Value * 100
    End Sub

#End Region
End Class
