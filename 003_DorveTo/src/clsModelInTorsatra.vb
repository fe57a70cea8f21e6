Imports System.IO


Public Class clsModelInTorsatra

    'Public Values
    Private m_FalconDir As String       'TORSATRA Install Dir
    Private m_Theater As String         'Current Theater
    Public Property FalconDir() As String
        Get
            Return m_FalconDir
        End Get
        Set(ByVal value As String)
            m_FalconDir = value
        End Set
    End Property

    Public Property Theater() As String
        Get
            Return m_Theater
        End Get
        Set(ByVal value As String)
            m_Theater = value
        End Set
    End Property

    Public Sub ViewModel(ByVal Parent As Integer, ByVal SkinSet As Short)
        ' Uses the editor under Bin\x64 of FalconDir. If it is missing, nothing happens.
        Dim strCmd As String = m_FalconDir & "\Bin\x64\Editor.exe"
        If File.Exists(strCmd) = True Then
            Dim param As String

            ' The theater is quoted so a name with spaces stays one argument. Example: Parent 12,
            ' SkinSet 0 gives -torsatraEditorParentIndex 12 -torsatraEditorSkinSet 0.
            param = "-theater """ & m_Theater & """ -torsatraEditorParentIndex " & Parent & " -torsatraEditorSkinSet " & CInt(SkinSet)

            Process.Start(New ProcessStartInfo With {.FileName = strCmd, .Arguments = param, .UseShellExecute = True, .WindowStyle = ProcessWindowStyle.Normal})
        End If

    End Sub


    'Constructors

    Public Sub New()

    End Sub
End Class
