' Starts an external LOD viewer for one model file. Build, compared with 16826, chooses the
' executable, the argument layout and whether a registry step runs first. The object folder is
' objectdir when it holds the header file, and otherwise a default folder under FalconDir. For
' builds at or below 16826, CheckOglLodReg writes that folder to a per-user registry value before
' launch. The properties must be set before ViewModel is called.
Imports System.IO
Imports Microsoft.Win32

Public Class clsOglLod

    Private m_Build As Integer
    Private m_FalconDir As String
    Private m_ProgramPath As String
    Private m_objectdir As String

    Public Property Build() As Integer
        Get
            Return Me.m_Build
        End Get
        Set(ByVal value As Integer)
            Me.m_Build = value
        End Set
    End Property

    Public Property FalconDir() As String
        Get
            Return Me.m_FalconDir
        End Get
        Set(ByVal value As String)
            Me.m_FalconDir = value
        End Set
    End Property

    Public Property ProgramPath() As String
        Get
            Return Me.m_ProgramPath
        End Get
        Set(ByVal Value As String)
            Me.m_ProgramPath = Value
        End Set
    End Property

    Public Property objectdir() As String
        Get
            Return Me.m_objectdir
        End Get
        Set(ByVal Value As String)
            Me.m_objectdir = Value
        End Set
    End Property

    Public Sub ViewModel(ByVal Lod As String)
        Dim Cmdline As String
        Dim objsubdir As String
        ' Builds above 16826 use the viewer under FalconDir\Tools; other builds use the one in
        ' ProgramPath.
        If Me.Build > 16826 Then
            Cmdline = FalconDir & "\Tools\OpenGLLOD\OpenGLLOD.exe"
        Else
            Cmdline = ProgramPath & "\oglLod.exe"
        End If

        If File.Exists(Cmdline) = True Then

            ' objectdir is joined straight to the file name, so it must already end in a backslash
            ' for this check to find the file.
            If Not File.Exists(objectdir & "KoreaObj.hdr") Then
                objsubdir = FalconDir & "\data\terrdata\objects\"
            Else
                objsubdir = objectdir
            End If

            If Me.Build <= 16826 Then

                If Not CheckOglLodReg(objsubdir) Then Exit Sub

            End If
            ' The folder ends in a doubled backslash, which a closing quote reads as one.
            If Not Mid(objsubdir, objsubdir.Length - 1, 2) = "\\" Then objsubdir = objsubdir & "\"
            Dim param As String
            ' With Lod a.lod and folder C:\obj\\, older builds get "a.lod" "C:\obj\\" and newer
            ' builds get /basedir "C:\obj\\" "a.lod".
            If Me.Build <= 16826 Then
                param = """" & Lod & """ """ & objsubdir & """"
            Else
                objsubdir = """" & objsubdir & """" & " "
                param = "/basedir " & objsubdir & """" & Lod & """"
            End If
            Process.Start(New ProcessStartInfo With {.FileName = Cmdline, .Arguments = param, .UseShellExecute = True, .WindowStyle = ProcessWindowStyle.Normal})
        End If
    End Sub

    ''' <summary>
    ''' Returns True if either block completes, because each block swallows its own exceptions. If
    ''' the key is missing, it is created and first seeded with objectdir, and then the second block
    ''' overwrites the value with objPath.
    ''' </summary>
    Public Function CheckOglLodReg(ByVal objPath As String) As Boolean
        CheckOglLodReg = False

        'Get current registry value and check if is set.
        Dim cregkey As RegistryKey
        Dim GetCurrentSetting As String
        Try 'If there is no key found setkey with last known path.
            cregkey = Registry.CurrentUser.OpenSubKey("Software\BaldEagle\LODEditor\Paths\", True)

            If IsNothing(cregkey) Then 'Correct Key was not found Create it and set as objectpath
                ' Registry key names are case-insensitive, so the key created under SOFTWARE is
                ' found again by the Software path.
                cregkey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                cregkey.CreateSubKey("BaldEagle\LODEditor\Paths")
                cregkey = Registry.CurrentUser.OpenSubKey("Software\BaldEagle\LODEditor\Paths\", True)
                cregkey.SetValue("FalconObjects", objectdir)
            End If

            GetCurrentSetting = CStr(cregkey.GetValue("FalconObjects", ""))

            cregkey.Close()

            CheckOglLodReg = True

        Catch ex As Exception

        End Try

        'Set value to Objects Path.
        Try
            cregkey = Registry.CurrentUser.OpenSubKey("Software\BaldEagle\LODEditor\Paths\", True)
            cregkey.SetValue("FalconObjects", objPath)
            cregkey.Close()

            CheckOglLodReg = True
        Catch ex As Exception

        End Try

    End Function

End Class
