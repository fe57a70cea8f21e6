Option Explicit On
Option Strict On

Imports Microsoft.Win32

''' <summary>
''' Each public method stores its arguments in fields and replaces objRegistryKey, so an instance
''' carries state between calls. GetValueKind and the one- and three-argument GetValue overloads act
''' on whatever key the previous call opened, and throw if none was opened. Calls from several
''' threads on one instance would overwrite each other's fields.
''' </summary>
Public Class clsRegistryHelper
    Implements IDisposable

    ''' <summary>
    ''' The hive arguments in this class use this enum, not Microsoft.Win32.RegistryHive. Any other
    ''' value opens nothing.
    ''' </summary>
    Public Enum RegistryHive
        CurrentUser
        LocalMachine
    End Enum

    Private intIndex As Integer
    Private strCompanyName As String
    Private strApplicationName As String
    Private strKeyName As String
    Private strValidationMessage1 As String = "Company Name and Application Name are required input parameters."
    Private strValidationMessage2 As String = "Company Name, Application Name, and Key Name are required input parameters."
    Private objRegistryKey As Microsoft.Win32.RegistryKey

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closes only the key currently held. A second Dispose does nothing.
        If Not Me.disposedValue Then
            If Not IsNothing(objRegistryKey) Then
                objRegistryKey.Close()
                objRegistryKey = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Retrieves a string array containing the names of all of the subkeys that are directly
    ''' under the specified company.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <remarks></remarks>
    Public Function GetInstalls(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String) As String()

        ' The key is opened read-only. A missing key makes OpenSubKey return Nothing, and the
        ' resulting exception is caught, so this returns Nothing. It is the only lookup here that
        ' does not throw on failure.
        Dim strPath As String = "Software\" & companyName

        Dim objRKey As Microsoft.Win32.RegistryKey
        Try
            Select Case hive
                Case RegistryHive.CurrentUser
                    objRKey = My.Computer.Registry.CurrentUser.OpenSubKey(strPath)

                Case RegistryHive.LocalMachine
                    objRKey = My.Computer.Registry.LocalMachine.OpenSubKey(strPath)

            End Select

            Using objRKey
                Return objRKey.GetSubKeyNames()
            End Using

        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' Retrieves a string array containing the names of all of the subkeys that are directly
    ''' under the specified application.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key whose subkeys will be retrieved.  Set to "" to
    ''' get the subkeys of the application key.</param>
    ''' <remarks></remarks>
    Public Function GetKeyNames(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String) As String()
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            ' keyName may be empty here, which lists the subkeys of the application key itself.
            If Not Me.IsValidInput(False) Then
                Throw New System.Exception("RegistryHelper.GetKeyNames " & Me.strValidationMessage1)
            End If

            Me.OpenRegistryKey(hive, False)

            Return Me.objRegistryKey.GetSubKeyNames()

        Catch exception As System.Exception
            ' Every Catch in this class rethrows a plain System.Exception with the method name
            ' prefixed. The original exception type and stack are not kept, so callers can only
            ' catch System.Exception.
            Throw New System.Exception("RegistryHelper.GetKeyNames " & exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Creates or updates a key in the registry.  If the key exists, it is opened (and
    ''' updated in the registry if any changes are made).  If the key does not exist, it
    ''' is created in the registry.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key that will be created or updated.</param>
    ''' <remarks></remarks>
    Public Function CreateKey(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String) As Boolean
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.CreateKey " & Me.strValidationMessage2)
            End If

            ' CreateKey adds the "\" separator itself. OpenRegistryKey does not, so the other
            ' methods append keyName directly to the application name.
            If Not Me.strKeyName.StartsWith("\") Then
                Me.strKeyName = "\" & Me.strKeyName
            End If

            ' CreateSubKey will open the key if it exists, and create it if it doesn't.
            If Not IsNothing(Me.objRegistryKey) Then Me.objRegistryKey.Close()
            Select Case hive
                Case RegistryHive.CurrentUser
                    Me.objRegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Me.strCompanyName & "\" _
                        & Me.strApplicationName & Me.strKeyName)

                Case RegistryHive.LocalMachine
                    Me.objRegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\" & Me.strCompanyName & "\" _
                        & Me.strApplicationName & Me.strKeyName)

            End Select

            If IsNothing(Me.objRegistryKey) Then
                Throw New System.Exception("RegistryHelper.CreateKey Registry key not created.")
            End If

            Return True

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.CreateKey " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Deletes a key and all of its descendants from the registry
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key that will be deleted.</param>
    ''' <remarks></remarks>
    Public Function DeleteKey(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String) As Boolean
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.DeleteKey " & Me.strValidationMessage2)
            End If

            Dim tempKeyPath As String
            Dim tempKeyName As String

            ' Splits off the last segment: keyName "a\b\c" deletes "c" under the application's
            ' "a\b", with the subkeys below it.
            If Me.strKeyName.LastIndexOf("\") <> -1 Then
                tempKeyName = Me.strKeyName.Substring(Me.strKeyName.LastIndexOf("\") + 1)
                Me.strKeyName = Me.strKeyName.Substring(0, Me.strKeyName.LastIndexOf("\"))
            Else
                tempKeyName = Me.strKeyName
                Me.strKeyName = String.Empty
            End If

            Me.OpenRegistryKey(hive, True)
            Me.objRegistryKey.DeleteSubKeyTree(tempKeyName)

            ' Cleanup runs only for a single-segment key name. The application key is removed once
            ' it has no subkeys left, then the company key once it has none. Values on those keys
            ' are not checked and are deleted with them.
            If Me.strKeyName = String.Empty Then
                ' This overload takes a full path from the hive root and opens it writable, which
                ' DeleteSubKey needs.
                Me.OpenRegistryKey(hive, "Software\" & Me.strCompanyName & "\" & Me.strApplicationName)
                If Me.objRegistryKey.GetSubKeyNames().Length > 0 Then
                    Return True
                Else
                    Me.OpenRegistryKey(hive, "Software\" & Me.strCompanyName)
                    Me.objRegistryKey.DeleteSubKey(Me.strApplicationName)

                    If Me.objRegistryKey.GetSubKeyNames().Length = 0 Then
                        Me.OpenRegistryKey(hive, "Software")
                        Me.objRegistryKey.DeleteSubKey(Me.strCompanyName)
                    End If
                End If
            Else
                Return True
            End If
            Return True

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.DeleteKey " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Retrieves a string array containing the names of all of the values that are directly
    ''' associated with the specified key.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key whose value names will be retrieved.</param>
    ''' <remarks></remarks>
    Public Function GetValueNames(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String) As String()
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.GetValueNames " & Me.strValidationMessage2)
            End If

            Me.OpenRegistryKey(hive, False)

            Return Me.objRegistryKey.GetValueNames()

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.GetValueNames " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Retrieves the type of data for the specified name-value pair.
    ''' </summary>
    ''' <param name="name">Name of the value whose registry data type is to be retrieved.</param>
    ''' <returns>A member of the Microsoft.Win32.RegistryValueKind enumeration that specifies the
    ''' registry data type of the specified name-value pair.</returns>
    ''' <remarks></remarks>
    Public Function GetValueKind(ByVal name As String) As Microsoft.Win32.RegistryValueKind
        Try
            ' Reads from the key left open by the most recent call.
            Return Me.objRegistryKey.GetValueKind(name)

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.GetValueNames " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Retrieves the value associated with the specified name, in the specified key
    ''' of the specified application.  The value is read without expanding environment
    ''' variable names within it.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key containing the value.</param>
    ''' <param name="name">Name of the value to be retrieved.</param>
    ''' <remarks></remarks>
    Public Function GetValue(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String, ByVal name As String) As Object
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            ' A blank keyName is rejected, so a value stored directly on the application key
            ' cannot be read through this overload.
            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.GetValueNames " & Me.strValidationMessage2)
            End If

            Me.OpenRegistryKey(hive, False)

            ' A missing value returns String.Empty rather than Nothing, while a missing key throws
            ' from OpenRegistryKey. REG_EXPAND_SZ data comes back with %NAME% unexpanded, and
            ' binary data comes back as a Byte array.
            Return Me.objRegistryKey.GetValue(name, String.Empty, Microsoft.Win32.RegistryValueOptions.DoNotExpandEnvironmentNames)

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.GetValue " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Retrieves the value associated with the specified name.  This method does the
    ''' same thing as GetValue(name, null, RegistryValueOptions.None).
    ''' </summary>
    ''' <param name="name">Name of the value to be retrieved.</param>
    ''' <returns>null if the name/value pair does not exist in the registry, otherwise
    ''' the value associated with name.</returns>
    ''' <remarks></remarks>
    Public Function GetValue(ByVal name As String) As Object
        Try
            Return Me.objRegistryKey.GetValue(name)

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.GetValue " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Retrieves the value associated with the specified name.  If the name is not
    ''' found, returns the default value that has been provided using the defaultValue
    ''' parameter.
    ''' </summary>
    ''' <param name="name">Name of the value to be retrieved.</param>
    ''' <param name="defaultValue">Value to return if name is not found.</param>
    ''' <param name="options">RegistryValueOptions to wuse to expand environment names,
    ''' etc.</param>
    ''' <returns>null if the name/value pair does not exist in the registry, otherwise
    ''' the value associated with name.</returns>
    ''' <remarks></remarks>
    Public Function GetValue(ByVal name As String, ByVal defaultValue As String, ByVal options As Microsoft.Win32.RegistryValueOptions) As Object
        Try
            Return Me.objRegistryKey.GetValue(name, defaultValue, options)

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.GetValue " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Sets the specified name/value pair on the specified key in the specified application.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key in which name/value pair are to be stored.</param>
    ''' <param name="valueName">Name of the value to be stored.</param>
    ''' <param name="valueData">Value to be stored in the registry associated with valueName.</param>
    ''' <param name="valueType">Registry data type to be used to store valueData.  The
    ''' RegistryValueKind enumeration defines the data types that can be used.</param>
    ''' <remarks></remarks>
    Public Function SetValue(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String, ByVal valueName As String, ByVal valueData As Object, ByVal valueType As Microsoft.Win32.RegistryValueKind) As Boolean
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.SetValue " & Me.strValidationMessage2)
            End If

            ' An empty name would address the key's default value. This method rejects it.
            If valueName.Trim().Length = 0 Then
                Throw New System.Exception("RegistryHelper.SetValue Value Name is a required input parameter.")
            End If

            ' Nothing data is rejected before the key is opened for writing.
            If IsNothing(valueData) Then
                Throw New System.Exception("RegistryHelper.SetValue Value Data is a required input parameter.")
            End If

            Me.OpenRegistryKey(hive, True)

            Me.objRegistryKey.SetValue(valueName, valueData, valueType)
            Return True

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.SetValue " & exception.Message)

        End Try

    End Function

    ''' <summary>
    ''' Deletes the specified value from the specified application and key hive path.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="companyName">Name of the parent company.</param>
    ''' <param name="applicationName">Name of the application.</param>
    ''' <param name="keyName">Path of the key to be deleted.</param>
    ''' <param name="valueName">Name value to be deleted.</param>
    ''' <remarks></remarks>
    Public Function DeleteValue(ByVal hive As clsRegistryHelper.RegistryHive, ByVal companyName As String, ByVal applicationName As String, ByVal keyName As String, ByVal valueName As String) As Boolean
        Try
            Me.strCompanyName = companyName
            Me.strApplicationName = applicationName
            Me.strKeyName = keyName

            If Not Me.IsValidInput(True) Then
                Throw New System.Exception("RegistryHelper.SetValue " & Me.strValidationMessage2)
            End If

            If valueName.Trim().Length = 0 Then
                Throw New System.Exception("RegistryHelper.SetValue Value Name is a required input parameter.")
            End If

            Me.OpenRegistryKey(hive, True)
            ' DeleteValue throws if the value does not exist, and the error is rewrapped below.
            Me.objRegistryKey.DeleteValue(valueName)
            Return True

        Catch exception As System.Exception
            Throw New System.Exception("RegistryHelper.CreateKey " & exception.Message)

        End Try

    End Function

#Region " Private Methods "

    ''' <summary>
    ''' Validates the user inputs - in this case, verifies they were actually entered
    ''' </summary>
    ''' <param name="validateKeyName">Set to true if the calling method uses strKeyName,
    ''' or false if it does not.</param>
    ''' <returns>Returns true if all required inputs were provided,
    ''' otherwise returns false.</returns>
    ''' <remarks></remarks>
    Private Function IsValidInput(ByVal validateKeyName As Boolean) As Boolean

        ' A field left Nothing throws NullReferenceException here instead of returning False. The
        ' calling method's Catch then rewraps it.
        If Me.strCompanyName.Trim().Length = 0 Then
            Return False
        End If

        If Me.strApplicationName.Trim().Length = 0 Then
            Return False
        End If

        If validateKeyName Then
            If Me.strKeyName.Trim().Length = 0 Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Opens the specified key.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="writeable">Set to true to indicate read/write access to the key,
    ''' or set to false to read-only access.</param>
    ''' <remarks></remarks>
    Private Sub OpenRegistryKey(ByVal hive As clsRegistryHelper.RegistryHive, ByVal writeable As Boolean)
        ' The path is Software\company\application followed by strKeyName with no separator added.
        ' For example, an application name ending in a space plus key "4.37" opens
        ' "...\<application> 4.37". Callers that want a deeper key must start keyName with "\".
        If Not IsNothing(Me.objRegistryKey) Then Me.objRegistryKey.Close()
        Select Case hive
            Case clsRegistryHelper.RegistryHive.CurrentUser
                Me.objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Me.strCompanyName & "\" _
                    & Me.strApplicationName & Me.strKeyName, writeable)
            Case clsRegistryHelper.RegistryHive.LocalMachine
                Me.objRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\" & Me.strCompanyName & "\" _
                    & Me.strApplicationName & Me.strKeyName, writeable)
        End Select

        If IsNothing(Me.objRegistryKey) Then
            Throw New System.Exception("RegistryHelper.OpenRegistryKey Registry key not found.")
        End If

    End Sub

    ''' <summary>
    ''' Opens the specified key.
    ''' </summary>
    ''' <param name="hive">RegistryHive that will be searched.  The two valid choices are:
    ''' <li>Microsoft.Win32.RegistryHive.CurrentUser</li>
    ''' <li>Microsoft.Win32.RegistryHive.LocalMachine</li></param>
    ''' <param name="name">Path of the key to open.</param>
    ''' <remarks></remarks>
    Private Sub OpenRegistryKey(ByVal hive As clsRegistryHelper.RegistryHive, ByVal name As String)
        ' The name is a full path from the hive root and is always opened writable.
        If Not IsNothing(Me.objRegistryKey) Then Me.objRegistryKey.Close()
        Select Case hive
            Case clsRegistryHelper.RegistryHive.CurrentUser
                Me.objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(name, True)

            Case clsRegistryHelper.RegistryHive.LocalMachine
                Me.objRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(name, True)

        End Select

        If IsNothing(Me.objRegistryKey) Then
            Throw New System.Exception("RegistryHelper.OpenRegistryKey Registry key not found.")
        End If

    End Sub

#End Region

End Class
