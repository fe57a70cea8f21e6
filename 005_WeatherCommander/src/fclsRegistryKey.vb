''' <summary>
''' Dialog for editing a registry key, with a location string shown in a label, positioned over its
''' parent form. The caller sets RegKey, FalconLoc and the four Parent properties before showing it.
''' Load copies the two strings into the controls, Shown sizes the form from the OK button and
''' centres it on the parent rectangle, and Apply writes non-empty text back to RegKey for the
''' caller to read afterwards.
''' </summary>
Public Class fclsRegistryKey

    Private m_RegKey As String
    Private m_FalconLoc As String
    ''' <summary>
    ''' Parent rectangle in screen coordinates; if these are left at zero, the form centres on point
    ''' (0,0) and its top-left corner goes negative.
    ''' </summary>
    Private m_ParentX As Integer
    Private m_ParentY As Integer
    Private m_ParentWidth As Integer
    Private m_ParentHeight As Integer

    Public Property RegKey() As String
        Get
            Return m_RegKey
        End Get
        Set(ByVal Value As String)
            m_RegKey = Value
        End Set
    End Property

    Public Property FalconLoc() As String
        Get
            Return m_FalconLoc
        End Get
        Set(ByVal Value As String)
            m_FalconLoc = Value
        End Set
    End Property

    Public Property ParentX() As Integer
        Get
            Return m_ParentX
        End Get
        Set(ByVal Value As Integer)
            m_ParentX = Value
        End Set
    End Property

    Public Property ParentY() As Integer
        Get
            Return m_ParentY
        End Get
        Set(ByVal Value As Integer)
            m_ParentY = Value
        End Set
    End Property

    Public Property ParentWidth() As Integer
        Get
            Return m_ParentWidth
        End Get
        Set(ByVal Value As Integer)
            m_ParentWidth = Value
        End Set
    End Property

    Public Property ParentHeight() As Integer
        Get
            Return m_ParentHeight
        End Get
        Set(ByVal Value As Integer)
            m_ParentHeight = Value
        End Set
    End Property

    Private Sub fclsRegistryKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtKey.Text = m_RegKey
        lblFalconLoc.Text = m_FalconLoc
    End Sub

    Private Sub fclsRegistryKey_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'scale dimensions
        Me.Width = btnOk.Location.X + btnOk.Width + 35
        Me.Height = btnOk.Location.Y + btnOk.Height + 50

        'center of parent (relative to screen)
        Dim centreParent As Point
        ' Example: ParentX 100 and ParentWidth 800 give 100 + 400 = 500; the division is
        ' floating-point, so CInt rounds the half that an odd width leaves.
        centreParent.X = CInt(m_ParentX + (m_ParentWidth / 2))
        centreParent.Y = CInt(m_ParentY + (m_ParentHeight / 2))

        'form pos: parent form's center - 1/2 form width/length.
        Dim posForm As Point
        ' With a Width of 300 the left edge lands at 500 - 150 = 350, which puts the dialog's
        ' centre on the parent's centre.
        posForm.X = CInt(centreParent.X - (Me.Width / 2))
        posForm.Y = CInt(centreParent.Y - (Me.Height / 2))
        Me.Location = posForm

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Apply()
    End Sub

    Private Sub txtKey_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKey.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            Apply()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Apply()
        ' Clearing the box keeps the previous key rather than storing an empty one.
        If txtKey.Text <> "" Then m_RegKey = txtKey.Text
    End Sub
End Class
